Imports System.Reflection

''' <summary>
''' Runs every [Fact] of this assembly one after another on this one thread, from the folder
''' that holds the program, as the program itself runs: Application.StartupPath is the folder of
''' the running exe, where the data file, the pictures and the help file lie. An argument runs
''' only the tests whose names contain it.
''' </summary>
Public Module Runner
    <STAThread>
    Public Function Main(ByVal args() As String) As Integer
        If args.Length = 2 AndAlso args(0) = "--child" Then Return Ending.Run(args(1))
        Dim passed, failed As Integer
        ' Each run starts with no settings kept by an earlier one.
        Try
            DeleteSetting(Application.ProductName)
        Catch ex As ArgumentException
        End Try
        For Each t As Type In GetType(Runner).Assembly.GetTypes.Where(Function(c) c.IsPublic AndAlso c.IsClass).OrderBy(Function(c) c.Name)
            For Each m As MethodInfo In t.GetMethods.Where(Function(x) x.IsDefined(GetType(FactAttribute), False)).OrderBy(Function(x) x.MetadataToken)
                Dim name As String = t.Name & "." & m.Name
                If args.Length > 0 AndAlso Not name.Contains(args(0)) Then Continue For
                ' A window that nobody answers would wait for ever: end the run instead.
                Dim watchdog As New Threading.Timer(Sub()
                                                        Console.WriteLine("FAIL " & name & ": no answer within two minutes")
                                                        Environment.Exit(2)
                                                    End Sub, Nothing, 120000, Threading.Timeout.Infinite)
                Unanswered = 0
                Try
                    m.Invoke(Activator.CreateInstance(t), Nothing)
                    Assert.True(Unanswered = 0, Unanswered & " window(s) expected did not open")
                    passed += 1
                    Console.WriteLine("PASS " & name)
                Catch ex As Exception
                    failed += 1
                    Console.WriteLine("FAIL " & name & ": " & If(ex.InnerException, ex).ToString)
                End Try
                watchdog.Dispose()
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function
End Module
