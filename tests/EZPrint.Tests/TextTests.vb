''' <summary>
''' Tests text regions: a design file brings one that the mouse can move or delete, and where WPF
''' cannot run only the text tool fails. OpenDesign answers the file dialog before it clicks Open.
''' The tests read the form's regions through its rtfs and rtfCnt fields. Each test opens its own
''' form and closes it in Finally.
''' </summary>
Public Class TextTests
    ''' <summary>
    ''' The design file lies in the data folder beside the running program, and other test classes
    ''' use it too.
    ''' </summary>
    Friend Shared ReadOnly TextDesign As String = Path.Combine(Application.StartupPath, "data", "text.sp")

    ''' <summary>Opens a design file through the Open button and its file dialog.</summary>
    Friend Shared Sub OpenDesign(ByVal f As EZPrint.frmMain, ByVal file As String)
        ' The file dialog is answered before the click that opens it.
        AnswerFile(f.ofDlg, file)
        f.tsbtnOpenSign.PerformClick()
    End Sub

    Private Shared Function First(ByVal f As EZPrint.frmMain) As EZPrint.frmMain.rtfBox
        ' This is meaningful only while rtfCnt is at least 1.
        Return CType(Field(f, "rtfs"), EZPrint.frmMain.rtfBox())(0)
    End Function

    <Fact>
    Public Sub ADesignBringsItsTextRegionWhichMoves()
        Dim f = OpenMain()
        Try
            OpenDesign(f, TextDesign)
            Assert.Equal("Shelf tag", f.tscbTemplates.Text)
            Assert.Equal(1, Field(f, "rtfCnt"))
            Assert.Contains("Fresh daily", First(f).rtf)
            Assert.True(ImageTests.Shows(f, Color.Blue, 0.5, 0.25, 2, 0.5))
            ' The move tool picks the region at its corner, (0.5, 0.25). The click at (1, 1.5)
            ' then places it, and the position is checked to two decimal places.
            Highlight(f, f.tsbtnMoveRtf, 0.5, 0.25)
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            MouseAt(f, "MouseClick", 1, 1.5)
            Assert.Equal(1, First(f).Left, 2)
            Assert.Equal(1.5, First(f).Top, 2)
            Assert.True(ImageTests.Shows(f, Color.Blue, 1, 1.5, 2, 0.5))
            Assert.False(ImageTests.Shows(f, Color.Blue, 0.5, 0.25, 0.5, 0.5))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAsksAndRemovesIt()
        Dim f = OpenMain()
        Try
            OpenDesign(f, TextDesign)
            Highlight(f, f.tsbtnEraseRtf, 0.5, 0.25)
            MoveFarOff(f)
            ' The "Yes" is arranged before the click that asks. Messages.Single also requires that
            ' exactly one message was shown.
            AnswerMsg("Yes")
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            Assert.Equal("Are you sure you wish to delete this Text Region?", Messages.Single)
            Assert.Equal(0, Field(f, "rtfCnt"))
        Finally
            CloseMain(f)
        End Try
    End Sub

    ''' <summary>Here WPF cannot run: only the text dialog fails, and placing a barcode goes on working.</summary>
    <Fact>
    Public Sub PlacingTextFailsAloneWhereWpfCannotRun()
        Dim f = OpenMain()
        Try
            ' The "OK" answers the error that the failing text editor shows.
            AnswerMsg("OK")
            Drag(f, f.tsbtnRTF, 1.5, 0.75)
            Assert.StartsWith("The text editor cannot start", Messages.Single)
            Assert.Equal(0, Field(f, "rtfCnt"))
            BarcodeTests.Place(f, "EZ-1")
            Assert.Equal(1, Field(f, "bcCnt"))
        Finally
            CloseMain(f)
        End Try
    End Sub
End Class
