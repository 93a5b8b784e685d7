''' <summary>
''' The printing preferences, kept in section "Main": PrinterType (default, left, center, right),
''' UseLetter, MoveToTail90 and MoveToTail270 ("True" or "False").
''' </summary>
Public Class dlgPrefs
    Inherits System.Windows.Forms.Form

    Friend WithEvents cbPrinterType As New ComboBox
    Friend WithEvents chkUseLetter As New CheckBox
    Friend WithEvents chkMoveToTail90 As New CheckBox
    Friend WithEvents chkMoveToTail270 As New CheckBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        cbPrinterType.DropDownStyle = ComboBoxStyle.DropDownList
        ' These texts are the PrinterType values that frmMain's print path compares with; an item
        ' renamed here matches no Case there, and printing keeps the 0,0 origin.
        cbPrinterType.Items.AddRange(New Object() {"default", "left", "center", "right"})
        chkUseLetter.Text = "Letter paper"
        chkMoveToTail90.Text = "Move to tail (90)"
        chkMoveToTail270.Text = "Move to tail (270)"
        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        grid.Controls.Add(New Label With {.Text = "Printer feeds stock at", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 0)
        grid.Controls.Add(cbPrinterType, 1, 0)
        Dim row As Integer = 1
        ' Each check box takes a row of its own, spanning both columns from row 1, so row ends one
        ' past the last box and the buttons go beneath them.
        For Each chk As CheckBox In {chkUseLetter, chkMoveToTail90, chkMoveToTail270}
            chk.AutoSize = True
            grid.Controls.Add(chk, 0, row)
            grid.SetColumnSpan(chk, 2)
            row += 1
        Next
        grid.Controls.Add(btnOK, 0, row)
        grid.Controls.Add(btnCancel, 1, row)
        Controls.Add(grid)
        Text = "Preferences"
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>Each time the dialog is shown it shows the kept values.</summary>
    Private Sub dlgPrefs_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Return
        ' On a DropDownList, setting Text selects the item whose text matches the stored value, or
        ' "default" when nothing is stored yet.
        cbPrinterType.Text = GetSetting(Application.ProductName, "Main", "PrinterType", "default")
        ' Only the exact string "True" checks a box; btnOK_Click writes Boolean.ToString, "True"
        ' or "False", and the print path tests for "True" the same way.
        chkUseLetter.Checked = GetSetting(Application.ProductName, "Main", "UseLetter", "False") = "True"
        chkMoveToTail90.Checked = GetSetting(Application.ProductName, "Main", "MoveToTail90", "False") = "True"
        chkMoveToTail270.Checked = GetSetting(Application.ProductName, "Main", "MoveToTail270", "False") = "True"
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The keys are written to the registry section "Main" that prntDoc_PrintPage reads again
        ' for every page, so the next print uses them without restarting.
        SaveSetting(Application.ProductName, "Main", "PrinterType", cbPrinterType.Text)
        SaveSetting(Application.ProductName, "Main", "UseLetter", chkUseLetter.Checked.ToString)
        SaveSetting(Application.ProductName, "Main", "MoveToTail90", chkMoveToTail90.Checked.ToString)
        SaveSetting(Application.ProductName, "Main", "MoveToTail270", chkMoveToTail270.Checked.ToString)
        DialogResult = DialogResult.OK
    End Sub
End Class
