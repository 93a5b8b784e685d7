Namespace My
    ''' <summary>The program's start: frmMain is the main window.</summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.EZPrint.frmMain
        End Sub
    End Class
End Namespace
