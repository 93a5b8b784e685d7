''' <summary>
''' Calibrates the printer for one stock size. While it is open frmMain's flagCalibrate is set, so
''' its own print path prints a page of cell borders and items; the offsets measured on that page,
''' in inches, are kept under the keys dxcal and dycal of the section "width x height" of the stock.
''' </summary>
Public Class clsdlgCalib
    Inherits System.Windows.Forms.Form

    ''' <summary>The stock's width and height in inches, and its orientation.</summary>
    Public sngSzx As Single
    Public sngSzy As Single
    Public blandscape As Boolean

    Friend WithEvents btnPrint As New Button
    Friend WithEvents tbDx As New TextBox
    Friend WithEvents tbDy As New TextBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        btnPrint.Text = "Print calibration page"
        btnPrint.AutoSize = True
        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        grid.Controls.Add(btnPrint, 0, 0)
        grid.SetColumnSpan(btnPrint, 2)
        grid.Controls.Add(New Label With {.Text = "Move right by (in)", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 1)
        grid.Controls.Add(tbDx, 1, 1)
        grid.Controls.Add(New Label With {.Text = "Move up by (in)", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 2)
        grid.Controls.Add(tbDy, 1, 2)
        grid.Controls.Add(btnOK, 0, 3)
        grid.Controls.Add(btnCancel, 1, 3)
        Controls.Add(grid)
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private ReadOnly Property Section As String
        Get
            Return sngSzx & "x" & sngSzy
        End Get
    End Property

    ''' <summary>Each time the dialog is shown it shows the offsets kept for the stock.</summary>
    Private Sub clsdlgCalib_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Return
        Text = "Calibrate " & Section & If(blandscape, " landscape", " portrait") & " stock"
        tbDx.Text = GetSetting(Application.ProductName, Section, "dxcal", "0")
        tbDy.Text = GetSetting(Application.ProductName, Section, "dycal", "0")
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        ' The window that opened this dialog is the one calibrating; printing may open more forms.
        For Each main As frmMain In Application.OpenForms.OfType(Of frmMain)().Where(Function(f) f.flagCalibrate).ToList()
            main.setupPrinter()
            main.prntDoc.Print()
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If Not IsNumeric(tbDx.Text) OrElse Not IsNumeric(tbDy.Text) Then
            MsgBox("The offsets must be numbers of inches.", MsgBoxStyle.OkOnly, "Calibrate")
            Return
        End If
        SaveSetting(Application.ProductName, Section, "dxcal", tbDx.Text)
        SaveSetting(Application.ProductName, Section, "dycal", tbDy.Text)
        DialogResult = DialogResult.OK
    End Sub
End Class
