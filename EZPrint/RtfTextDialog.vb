''' <summary>
''' Edits one text region in the rich-text control of wpfRtbCtrl, hosted in an ElementHost. The
''' fields and controls are Windows Forms and plain types only: the host and the control are made
''' when the dialog loads, so this class loads where WPF cannot run. OK hands back the RTF in rtf
''' and its rendered picture in rtfImage.
''' </summary>
Public Class RtfTextDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>Screen pixels per inch the editor is sized at.</summary>
    Public imgRes As Single = 96
    ''' <summary>True for a new region, which starts in the control's default font.</summary>
    Public fInitFlag As Boolean = True
    Public rtf As String
    ''' <summary>The region's size in inches.</summary>
    Public imgHeight As Single
    Public imgWidth As Single
    ''' <summary>The custom dictionary that spell check reads and "Add to Dictionary" appends to.</summary>
    Public dictpath As String
    Public sngCardSizeHeight As Single
    Public sngCardSizeWidth As Single
    Public rtfImage As Image

    Friend WithEvents tbPosLeft As New TextBox
    Friend WithEvents tbPosTop As New TextBox
    Friend WithEvents tbSizeWidth As New TextBox
    Friend WithEvents tbSizeHeight As New TextBox
    Friend WithEvents cbFont As New ComboBox
    Friend WithEvents nudFontSize As New NumericUpDown
    Friend WithEvents btnColor As New Button
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button
    Friend WithEvents clrDlg As New ColorDialog
    Friend WithEvents pnlEditor As New Panel
    ''' <summary>The wpfRtbCtrl.wpfRtb, held as Object so that no field names a WPF type.</summary>
    Private editor As Object

    Public Sub New()
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        Dim captions() As String = {"Left", "Top", "Width", "Height"}
        Dim boxes() As TextBox = {tbPosLeft, tbPosTop, tbSizeWidth, tbSizeHeight}
        For i As Integer = 0 To boxes.Length - 1
            bar.Controls.Add(New Label With {.Text = captions(i) & " (in)", .AutoSize = True})
            boxes(i).Width = 50
            bar.Controls.Add(boxes(i))
        Next
        For Each family As FontFamily In FontFamily.Families
            cbFont.Items.Add(family.Name)
        Next
        cbFont.DropDownStyle = ComboBoxStyle.DropDownList
        nudFontSize.Minimum = 4
        nudFontSize.Maximum = 144
        nudFontSize.Value = 16
        nudFontSize.Width = 50
        btnColor.Text = "Colour..."
        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        bar.Controls.AddRange(New Control() {cbFont, nudFontSize, btnColor, btnOK, btnCancel})
        pnlEditor.Dock = DockStyle.Fill
        Controls.Add(pnlEditor)
        Controls.Add(bar)
        Text = "Text"
        Size = New Size(760, 420)
        CancelButton = btnCancel
    End Sub

    Private Sub RtfTextDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            AddEditor()
        Catch ex As Exception
            ' Where WPF cannot run, the dialog closes again and the rest of the program goes on.
            MsgBox("The text editor cannot start: " & ex.Message, MsgBoxStyle.OkOnly, "Text")
            DialogResult = DialogResult.Cancel
        End Try
    End Sub

    Private Sub AddEditor()
        Dim rtb As New wpfRtbCtrl.wpfRtb
        ' The control loads rtfStr when it is shown, and sizes the editor to imgSize at geo's dpi.
        rtb.rtfStr = rtf
        rtb.imgSize = New System.Windows.Size(imgWidth, imgHeight)
        rtb.geo(imgRes)
        If fInitFlag Then rtb.fInit(rtb.strFontName, rtb.dblFontSize)
        rtb.setDictPath(dictpath)
        pnlEditor.Controls.Add(New Integration.ElementHost With {.Dock = DockStyle.Fill, .Child = rtb})
        editor = rtb
    End Sub

    Private Sub cbFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFont.SelectedIndexChanged
        If editor IsNot Nothing Then editor.chgFontName(cbFont.Text)
    End Sub

    Private Sub nudFontSize_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudFontSize.ValueChanged
        If editor IsNot Nothing Then editor.chgFontSize(CDbl(nudFontSize.Value))
    End Sub

    Private Sub btnColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnColor.Click
        If clrDlg.ShowDialog() = DialogResult.OK Then
            Dim c As Color = clrDlg.Color
            editor.applyColor(System.Windows.Media.Color.FromArgb(c.A, c.R, c.G, c.B))
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        For Each tb As TextBox In {tbPosLeft, tbPosTop, tbSizeWidth, tbSizeHeight}
            If Not IsNumeric(tb.Text) Then
                MsgBox("Position and size must be numbers of inches.", MsgBoxStyle.OkOnly, "Text")
                Return
            End If
        Next
        rtf = editor.getRTF()
        ' getUIImg leaves its stream at the end of the PNG.
        Dim png As IO.MemoryStream = editor.getUIImg()
        png.Position = 0
        rtfImage = Image.FromStream(png)
        DialogResult = DialogResult.OK
    End Sub
End Class
