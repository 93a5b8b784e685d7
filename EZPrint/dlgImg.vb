''' <summary>
''' Places one picture on a label: its position and size in inches and the picture itself, chosen
''' from a file. OK hands back numbers in the four boxes and the picture in pbImg.BackgroundImage.
''' </summary>
Public Class dlgImg
    Inherits System.Windows.Forms.Form

    ''' <summary>The size of the label the picture goes on, in inches.</summary>
    Public sngCardSizeHeight As Single
    Public sngCardSizeWidth As Single

    Friend WithEvents tbImgLeft As New TextBox
    Friend WithEvents tbImgTop As New TextBox
    Friend WithEvents tbImgWidth As New TextBox
    Friend WithEvents tbImgHeight As New TextBox
    Friend WithEvents pbImg As New PictureBox
    Friend WithEvents btnPicture As New Button
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button
    Friend WithEvents ofdImg As New OpenFileDialog

    Public Sub New()
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        Dim boxes() As TextBox = {tbImgLeft, tbImgTop, tbImgWidth, tbImgHeight}
        Dim captions() As String = {"Left (in)", "Top (in)", "Width (in)", "Height (in)"}
        For i As Integer = 0 To boxes.Length - 1
            grid.Controls.Add(New Label With {.Text = captions(i), .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, i)
            grid.Controls.Add(boxes(i), 1, i)
        Next
        pbImg.Size = New Size(160, 120)
        pbImg.BorderStyle = BorderStyle.FixedSingle
        pbImg.BackgroundImageLayout = ImageLayout.Zoom
        btnPicture.Text = "Picture..."
        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        grid.Controls.Add(btnPicture, 0, 4)
        grid.Controls.Add(pbImg, 1, 4)
        grid.Controls.Add(btnOK, 0, 5)
        grid.Controls.Add(btnCancel, 1, 5)
        Controls.Add(grid)
        Text = "Image"
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = btnOK
        CancelButton = btnCancel
        ofdImg.Filter = "Pictures (*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff"
    End Sub

    Private Sub btnPicture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPicture.Click
        If ofdImg.ShowDialog() = DialogResult.OK Then
            ' Read into memory, so the file is not held open while the design uses the picture.
            pbImg.BackgroundImage = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(ofdImg.FileName)))
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If pbImg.BackgroundImage Is Nothing Then
            MsgBox("Please choose a picture.", MsgBoxStyle.OkOnly, "Image")
            Return
        End If
        For Each tb As TextBox In {tbImgLeft, tbImgTop, tbImgWidth, tbImgHeight}
            If Not IsNumeric(tb.Text) Then
                MsgBox("Position and size must be numbers of inches.", MsgBoxStyle.OkOnly, "Image")
                Return
            End If
        Next
        DialogResult = DialogResult.OK
    End Sub
End Class
