''' <summary>The About box: the program's name, version and description from its assembly.</summary>
Public Class dlgAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAbout As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        lblAbout.AutoSize = True
        lblAbout.Dock = DockStyle.Fill
        lblAbout.Padding = New Padding(12)
        lblAbout.Text = My.Application.Info.Title & vbCrLf & "Version " & My.Application.Info.Version.ToString & vbCrLf & vbCrLf & My.Application.Info.Description
        btnOK.Text = "OK"
        btnOK.Dock = DockStyle.Bottom
        btnOK.DialogResult = DialogResult.OK
        Controls.Add(lblAbout)
        Controls.Add(btnOK)
        Text = "About " & My.Application.Info.Title
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = btnOK
    End Sub
End Class
