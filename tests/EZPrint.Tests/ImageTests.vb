''' <summary>
''' Exercises the picture tools. Place drags a half-inch square from (1, 0.5) inches, loads
''' data/red.png through the dialog's own file dialog, and confirms. Tests then check the rendered
''' label pixel by pixel, with the label image at 100 pixels an inch. A region's colour shows where
''' the picture was drawn and whether its old spot was cleared.
''' </summary>
Public Class ImageTests
    Private Shared ReadOnly RedPicture As String = Path.Combine(Application.StartupPath, "data", "red.png")

    ''' <summary>Drags an image region from (1, 0.5) to (1.5, 1) inches and chooses the red picture.</summary>
    Friend Shared Sub Place(ByVal f As EZPrint.frmMain)
        Answer(Of EZPrint.dlgImg)(Sub(d)
                                      Assert.Equal(0.5, CDbl(d.tbImgWidth.Text), 2)
                                      ' This is queued before btnPicture, which blocks in the
                                      ' modal open dialog until the path is typed.
                                      AnswerFile(d.ofdImg, RedPicture)
                                      d.btnPicture.PerformClick()
                                      d.btnOK.PerformClick()
                                  End Sub)
        Drag(f, f.tsbtnImage, 0.5, 0.5)
    End Sub

    Private Shared Function First(ByVal f As EZPrint.frmMain) As EZPrint.frmMain.imgbox
        Return CType(Field(f, "imgBoxs"), EZPrint.frmMain.imgbox())(0)
    End Function

    ''' <summary>The colour the label shows at (x, y) inches; the background is 100 pixels an inch.</summary>
    Friend Shared Function ColourAt(ByVal f As EZPrint.frmMain, ByVal x As Double, ByVal y As Double) As Color
        ' For example, (1.25, 0.75) inches reads pixel (125, 75), inside the picture placed at (1,
        ' 0.5).
        Return CType(f.picbox1.Image, Bitmap).GetPixel(CInt(x * 100), CInt(y * 100))
    End Function

    ''' <summary>Whether the label shows the colour anywhere in the region, in inches.</summary>
    Friend Shared Function Shows(ByVal f As EZPrint.frmMain, ByVal c As Color, ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double) As Boolean
        Dim bmp = CType(f.picbox1.Image, Bitmap)
        ' With x = 1 and w = 0.5, the columns run from 100 to 149, so the end edge is excluded.
        For px As Integer = CInt(x * 100) To CInt((x + w) * 100) - 1
            For py As Integer = CInt(y * 100) To CInt((y + h) * 100) - 1
                If bmp.GetPixel(px, py).ToArgb = c.ToArgb Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub PlaceDrawsThePictureOnTheLabel()
        Dim f = OpenMain()
        Try
            Place(f)
            Assert.Equal(1, Field(f, "imgCnt"))
            Assert.Equal(40, First(f).Image.Width)
            Assert.Equal(Color.Red.ToArgb, ColourAt(f, 1.25, 0.75).ToArgb)
            Assert.Equal(Color.White.ToArgb, ColourAt(f, 2, 0.75).ToArgb)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub EditOpensWithItsPictureAndPlaceAndReplacesThem()
        Dim f = OpenMain()
        Try
            Place(f)
            Highlight(f, f.tsbtnEditImage)
            Answer(Of EZPrint.dlgImg)(Sub(d)
                                          Assert.Equal(1, CDbl(d.tbImgLeft.Text), 2)
                                          ' The dialog must show the item's own image object, not
                                          ' a copy.
                                          Assert.Same(First(f).Image, d.pbImg.BackgroundImage)
                                          d.tbImgLeft.Text = "2"
                                          d.tbImgWidth.Text = "0.75"
                                          d.btnOK.PerformClick()
                                      End Sub)
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            Assert.Equal(2, First(f).Left, 3)
            Assert.Equal(0.75, First(f).Width, 3)
            ' Moved to left 2 and widened to 0.75, the picture covers 2 to 2.75 inches, so 2.6 is
            ' red.
            Assert.Equal(Color.Red.ToArgb, ColourAt(f, 2.6, 0.75).ToArgb)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub MoveDrawsItAtTheSecondClick()
        Dim f = OpenMain()
        Try
            Place(f)
            Highlight(f, f.tsbtnMoveImage)
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            MouseAt(f, "MouseClick", 2, 1)
            Assert.Equal(2, First(f).Left, 2)
            ' At (2, 1) the picture spans 2 to 2.5 and 1 to 1.5 inches, and its old spot is white
            ' again.
            Assert.Equal(Color.Red.ToArgb, ColourAt(f, 2.25, 1.25).ToArgb)
            Assert.Equal(Color.White.ToArgb, ColourAt(f, 1.25, 0.75).ToArgb)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAsksAndRemovesIt()
        Dim f = OpenMain()
        Try
            Place(f)
            f.tsbtnEraseImage.PerformClick()
            ' A click away from any picture deletes nothing.
            MouseAt(f, "MouseClick", 2, 1.5)
            Assert.Equal(1, Field(f, "imgCnt"))
            ' Pointing just inside the picture highlights it before the mouse moves off the label.
            MouseAt(f, "MouseMove", 1.01, 0.51)
            MoveFarOff(f)
            AnswerMsg("Yes")
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            Assert.Equal("Are you sure you wish to delete this image?", Messages.Single)
            Assert.Equal(0, Field(f, "imgCnt"))
            Assert.Equal(Color.White.ToArgb, ColourAt(f, 1.25, 0.75).ToArgb)
        Finally
            CloseMain(f)
        End Try
    End Sub
End Class
