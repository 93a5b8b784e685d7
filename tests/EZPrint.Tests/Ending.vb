''' <summary>
''' What ends the program itself (VB's End) cannot run inside the test run: such a scenario runs
''' in a process of its own, started from this exe with "--child", which prints what it sees.
''' </summary>
Public Module Ending
    Public Function Run(ByVal scenario As String) As Integer
        Dim f = OpenMain()
        Console.WriteLine("started")
        Select Case scenario
            Case "exit"
                f.tsbtnExit.PerformClick()
            Case "tamper"
                AnswerMsg("OK", True)
                f.tscbTemplates.Text = "Shelf tag"
                Application.DoEvents()
        End Select
        Console.WriteLine("still running")
        Return 3
    End Function

    ''' <summary>Runs a scenario in its own process and returns what it printed.</summary>
    Public Function Start(ByVal scenario As String) As String
        Dim psi As New ProcessStartInfo(Process.GetCurrentProcess.MainModule.FileName,
                                        """" & GetType(Ending).Assembly.Location & """ --child " & scenario) With {
                                        .UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Dim output As String = p.StandardOutput.ReadToEnd
            Assert.True(p.WaitForExit(60000))
            Return output
        End Using
    End Function
End Module
