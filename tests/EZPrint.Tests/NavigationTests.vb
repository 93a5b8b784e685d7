''' <summary>
''' Covers moving between departments, templates and labels on the main form, along with the search
''' box, the unsaved-work prompts and the ways the program ends. Scenarios that end the process run
''' through Ending.Start in a child process and are judged by its output. There, "still running"
''' appears only if the program kept going.
''' </summary>
Public Class NavigationTests
    Private Shared Function Items(ByVal cb As ToolStripComboBox) As String()
        Return cb.Items.Cast(Of String).ToArray
    End Function

    <Fact>
    Public Sub ChoosingADepartmentListsItsTemplates()
        Dim f = OpenMain()
        Try
            f.tscbDepts.SelectedIndex = 1
            Assert.Equal({"Address label", "Shipping label 4x6"}, Items(f.tscbTemplates))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingATemplateLoadsIt()
        Dim f = OpenMain()
        Try
            f.tscbTemplates.Text = "Shelf tag"
            Assert.Equal("1 of 8", f.lblSign.Text)
            Assert.Equal("stock size: 8.5,11", f.stlblstocksize.Text)
            Assert.Equal(400, f.picbox1.Image.Width)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingATemplateWithUnsavedWorkAsksFirst()
        Dim f = OpenMain()
        Try
            ImageTests.Place(f)
            AnswerMsg("No")
            ' Answering No keeps the placed image and leaves the four-label template loaded.
            f.tscbTemplates.Text = "Shelf tag"
            Assert.Equal("Warning: your work is not saved. Load new sign anyway?", Messages.Last)
            Assert.Equal(1, Field(f, "imgCnt"))
            Assert.Equal("1 of 4", f.lblSign.Text)
            AnswerMsg("Yes")
            f.tscbTemplates.Text = "Price card"
            Assert.Equal(0, Field(f, "imgCnt"))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub ATamperedBackgroundEndsTheProgram()
        Dim picture As String = Path.Combine(Application.StartupPath, "bgimages", "shelftag.jpg")
        Dim original As Byte() = File.ReadAllBytes(picture)
        Try
            ' A trailing zero byte changes the background file, so loading the template reports
            ' tampering. The original bytes are restored in Finally.
            File.WriteAllBytes(picture, original.Concat({CByte(0)}).ToArray)
            Dim output As String = Ending.Start("tamper")
            Assert.Contains("started", output)
            Assert.Contains("Tampering with images not permitted", output)
            Assert.DoesNotContain("still running", output)
        Finally
            File.WriteAllBytes(picture, original)
        End Try
    End Sub

    Private Shared Sub Search(ByVal f As EZPrint.frmMain, ByVal text As String)
        f.tstbSrch.Text = text
        ' Enter is sent as a KeyPress, which starts the search.
        Raise(f.tstbSrch, "KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
    End Sub

    <Fact>
    Public Sub SearchSelectsTheDepartmentAndTemplate()
        Dim f = OpenMain()
        Try
            AnswerMsg("OK")
            Search(f, "no such thing")
            Assert.Equal("no such card", Messages.Single)
            ' Nothing was set, so the template on screen still answers.
            f.tsbtnNext.PerformClick()
            Assert.Equal("2 of 4", f.lblSign.Text)
            ' The search ignores case: "4X6" finds "Shipping label 4x6".
            Search(f, "4X6")
            Assert.Equal("Shipping", f.tscbDepts.Text)
            Assert.Equal("Shipping label 4x6", f.tscbTemplates.Text)
            Assert.Equal("1 of 1", f.lblSign.Text)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub NextAndPreviousMoveAlongTheSheetAndStopAtItsEnds()
        Dim f = OpenMain()
        Try
            Dim seen As New List(Of String)
            For i As Integer = 1 To 4
                f.tsbtnNext.PerformClick()
                seen.Add(f.lblSign.Text)
            Next
            ' Next stops at the last label, so the fourth click repeats "4 of 4".
            Assert.Equal({"2 of 4", "3 of 4", "4 of 4", "4 of 4"}, seen)
            Assert.Equal(2, Field(f, "isignRow"))
            For i As Integer = 1 To 4
                ' Four Prev clicks from label 4 reach label 1 and stay there.
                f.tsbtnPrev.PerformClick()
            Next
            Assert.Equal("1 of 4", f.lblSign.Text)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub ExitWithUnsavedWorkAsksFirst()
        Dim f = OpenMain()
        Try
            ImageTests.Place(f)
            AnswerMsg("No")
            ' The first No answers the exit button and the second answers the form's own Close, so
            ' the form stays visible.
            f.tsbtnExit.PerformClick()
            AnswerMsg("No")
            f.Close()
            Assert.Equal({"Warning: your work is not saved. Exit anyway?", "Warning: your work is not saved. Exit anyway?"}, Messages)
            Assert.True(f.Visible)
            AnswerMsg("Yes")
            f.Close()
            Assert.False(f.Visible)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        ' End cannot run inside the test run, so the exit scenario runs in a child process.
        Dim output As String = Ending.Start("exit")
        Assert.Contains("started", output)
        Assert.DoesNotContain("still running", output)
    End Sub
End Class
