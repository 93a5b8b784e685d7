''' <summary>The About box: the program's name, version and description from its assembly.</summary>
Public Class dlgAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAbout As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        ' Title, version and description come from the attributes of the assembly that defines
        ' dlgAbout, so the box always describes the program it ships in.
        Dim info As New ApplicationServices.AssemblyInfo(GetType(dlgAbout).Assembly)
        lblAbout.AutoSize = True
        lblAbout.Dock = DockStyle.Fill
        lblAbout.Padding = New Padding(12)
        lblAbout.Text = info.Title & vbCrLf & "Version " & info.Version.ToString & vbCrLf & vbCrLf & info.Description
        btnOK.Text = "OK"
        btnOK.Dock = DockStyle.Bottom
        ' With DialogResult set on the button, a click closes the modal dialog with no handler,
        ' and AcceptButton lets Enter do the same.
        btnOK.DialogResult = DialogResult.OK
        Controls.Add(lblAbout)
        Controls.Add(btnOK)
        Text = "About " & info.Title
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = btnOK
    End Sub
End Class
