''' <summary>
''' Checks the help and about commands on a Unix-like system. ViewerPaths points MONO_HELP_VIEWER at
''' the hh script under stubs and puts a recording xchm script first on PATH. It then runs the given
''' action and reads the log of arguments xchm received. Each help request must hand on the path of
''' the ezprint.chm that ships beside the program.
''' </summary>
Public Class HelpTests
    ''' <summary>
    ''' Runs the help viewer stand-in of stubs/ with a recording xchm in its place, and returns
    ''' the paths the stand-in handed on.
    ''' </summary>
    Private Shared Function ViewerPaths(ByVal ask As Action) As String()
        Dim root As New DirectoryInfo(Application.StartupPath)
        ' Walks up from the program folder until it finds a folder containing stubs.
        Do Until Directory.Exists(Path.Combine(root.FullName, "stubs"))
            root = root.Parent
        Loop
        Dim bin As String = Path.Combine(Path.GetTempPath, "ezprint-fake-xchm")
        Dim log As String = Path.Combine(bin, "log")
        Directory.CreateDirectory(bin)
        ' Deleting the log means each call sees only its own request.
        File.Delete(log)
        ' The script appends its first argument to the log as a line.
        File.WriteAllText(Path.Combine(bin, "xchm"), "#!/bin/sh" & vbLf & "echo ""$1"" >> " & log & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xchm")).WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Path.Combine(root.FullName, "stubs", "helpviewer", "hh"))
        Try
            ask()
            ' Polls up to 100 times at 100 ms, about 10 seconds, for the log to appear, then
            ' allows 500 ms for any remaining writes.
            For i As Integer = 1 To 100
                If File.Exists(log) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Threading.Thread.Sleep(500)
            Return File.ReadAllLines(log)
        Finally
            ' Only PATH is restored; MONO_HELP_VIEWER stays set for the next call.
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
    End Function

    <Fact>
    Public Sub HelpButtonAndF1OpenTheShippedHelpFile()
        Dim chm As String = Path.Combine(Application.StartupPath, "ezprint.chm")
        Assert.True(File.Exists(chm))
        Dim f = OpenMain()
        Try
            Assert.Contains(chm, ViewerPaths(Sub() f.tsbtnHelp.PerformClick()))
            ' F1 reaches the form as its HelpRequested event.
            Assert.Contains(chm, ViewerPaths(Sub() Raise(f, "HelpRequested", New HelpEventArgs(Point.Empty))))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersion()
        Dim f = OpenMain()
        Try
            Dim shown As String = ""
            Answer(Of EZPrint.dlgAbout)(Sub(d)
                                            shown = d.lblAbout.Text
                                            d.btnOK.PerformClick()
                                        End Sub)
            f.tsbtnAbout.PerformClick()
            Assert.StartsWith("EZPrint" & vbCrLf & "Version 1.0.0.0" & vbCrLf & vbCrLf & "Designs and prints", shown)
        Finally
            CloseMain(f)
        End Try
    End Sub
End Class
