''' <summary>
''' Printing through the real prntDoc: the preview's pages, and what reaches the printer (the
''' cups-pdf queue, whose PDF files are turned into pictures at 100 pixels an inch).
''' </summary>
Public Class PrintTests
    ''' <summary>
    ''' The cups-pdf queue drops its files in this folder under HOME. Printed looks here for the
    ''' file of a new print.
    ''' </summary>
    Private Shared ReadOnly PdfFolder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")

    ''' <summary>The page the action prints, as a picture of 100 pixels an inch.</summary>
    Private Shared Function Printed(ByVal print As Action) As Bitmap
        ' The folder is created first, so GetFiles does not throw before the queue has made it.
        ' The files already there are listed, so a PDF from an earlier print is never taken for
        ' this one.
        Directory.CreateDirectory(PdfFolder)
        Dim before As String() = Directory.GetFiles(PdfFolder, "*.pdf")
        print()
        Dim pdf As String = Nothing
        ' This polls 300 times at 100 ms, about 30 seconds. A new file may show up before the
        ' queue has finished writing it, so it only counts once pdfinfo can read it and prints a
        ' "Pages:" line.
        For i As Integer = 1 To 300
            pdf = Directory.GetFiles(PdfFolder, "*.pdf").Except(before).FirstOrDefault
            If pdf IsNot Nothing AndAlso Process.Start(New ProcessStartInfo("pdfinfo", """" & pdf & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}).StandardOutput.ReadToEnd.Contains("Pages:") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(pdf IsNot Nothing, "no page reached the printer")
        ' With -singlefile, pdftoppm renders only the first page and adds ".png" to this prefix,
        ' which is why the name has no extension here.
        Dim png As String = Path.Combine(Path.GetTempPath, "ezprint-page")
        Process.Start(New ProcessStartInfo("pdftoppm", "-r 100 -png -singlefile """ & pdf & """ " & png) With {.UseShellExecute = False}).WaitForExit()
        ' The bytes go through a MemoryStream, so the Bitmap does not keep the file locked and the
        ' next print can overwrite it.
        Return New Bitmap(New MemoryStream(File.ReadAllBytes(png & ".png")))
    End Function

    ''' <summary>The page that the Print button prints, its print dialog answered OK.</summary>
    Private Shared Function PrintedByTheButton(ByVal f As EZPrint.frmMain) As Bitmap
        ' The answer is arranged before the click, because the click opens the print dialog and
        ' must not wait for ever on it.
        Return Printed(Sub()
                           AnswerDialog(f.prntDlg, "accept_button")
                           f.tsbtnPrint.PerformClick()
                       End Sub)
    End Function

    ''' <summary>The first page of the print preview, drawn at 96 pixels an inch.</summary>
    Private Shared Function Previewed(ByVal f As EZPrint.frmMain) As Bitmap
        Dim png As New MemoryStream
        ' The handler runs once the preview's page_infos exist, so the pages are already drawn. It
        ' saves page 0 as a PNG into the stream, then closes the dialog so the click can return.
        Answer(Of PrintPreviewDialog)(Sub(d)
                                          CType(Field(Field(d, "print_preview"), "page_infos"), Printing.PreviewPageInfo())(0).Image.Save(png, Imaging.ImageFormat.Png)
                                          d.Close()
                                      End Sub, Function(d) Field(Field(d, "print_preview"), "page_infos") IsNot Nothing)
        f.tsPrintPreview.PerformClick()
        Dim page As New Bitmap(png)
        ' With 96 pixels an inch set, Pixel turns inches into pixels here just as on a printed
        ' page. For example, (1.25, 0.75) inches becomes pixel (120, 72).
        page.SetResolution(96, 96)
        Return page
    End Function

    ''' <summary>
    ''' Inches become pixels through the bitmap's own resolution, and CInt rounds. At 100 pixels an
    ''' inch, (1.25, 0.75) is pixel (125, 75).
    ''' </summary>
    Private Shared Function Pixel(ByVal page As Bitmap, ByVal x As Double, ByVal y As Double) As Color
        Return page.GetPixel(CInt(x * page.HorizontalResolution), CInt(y * page.VerticalResolution))
    End Function

    ''' <summary>
    ''' The thresholds accept a nearly red pixel, not only an exact Color.Red.
    ''' </summary>
    Private Shared Function IsRed(ByVal c As Color) As Boolean
        Return c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60
    End Function

    ''' <summary>The template with the red picture at (1, 0.5) inches on every label.</summary>
    Private Shared Function RedOnEveryLabel(ByVal template As String) As EZPrint.frmMain
        ' The tests probe (1.25, 0.75) inches from a label's corner, 0.25 inch inside the picture.
        ' The "Yes" answers the question that Copy All asks before copying.
        Dim f = OpenMain()
        f.tscbTemplates.Text = template
        ImageTests.Place(f)
        AnswerMsg("Yes")
        f.tsbtnCopyAll.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub PreviewDrawsEveryLabelsBackgroundAndItems()
        ' Shelf tags: 4 rows and 2 columns of 4 x 2.5 inch labels, 0.25 and 0.5 inch from the edges.
        Dim f = RedOnEveryLabel("Shelf tag")
        Try
            Dim page = Previewed(f)
            For row As Integer = 0 To 3
                For col As Integer = 0 To 1
                    ' For row 3, column 1 this is (0.25 + 4 + 1.25, 0.5 + 7.5 + 0.75) = (5.5,
                    ' 8.75) inches.
                    Assert.True(IsRed(Pixel(page, 0.25 + col * 4 + 1.25, 0.5 + row * 2.5 + 0.75)))
                    ' The background's grey frame, just inside the label's left edge.
                    Assert.InRange(CInt(Pixel(page, 0.25 + col * 4 + 0.01, 0.5 + row * 2.5 + 1).R), 100, 220)
                Next
            Next
        Finally
            ' The form is closed in Finally, so a failed assertion leaves no window open for the
            ' next test.
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub PrintPutsEveryLabelsItemsShiftedByTheStocksCalibration()
        ' Price cards: 2 x 2 labels of 3 x 2 inches.
        Dim f = RedOnEveryLabel("Price card")
        Try
            ' The offsets are kept under the stock size "6x4" of the Price card, and they must be
            ' saved before the print that reads them.
            SaveSetting(Application.ProductName, "6x4", "dxcal", "0.5")
            SaveSetting(Application.ProductName, "6x4", "dycal", "0.25")
            Dim page = PrintedByTheButton(f)
            For row As Integer = 0 To 1
                For col As Integer = 0 To 1
                    ' The x offset is added and the y offset is subtracted. For row 1, column 1
                    ' the point is (3 + 1.25 + 0.5, 2 + 0.75 - 0.25) = (4.75, 2.5).
                    Assert.True(IsRed(Pixel(page, col * 3 + 1.25 + 0.5, row * 2 + 0.75 - 0.25)))
                    ' (1.1, 0.9) lies inside the unshifted picture but left of the shifted one,
                    ' which begins 1.5 inches across.
                    Assert.False(IsRed(Pixel(page, col * 3 + 1.1, row * 2 + 0.9)))
                Next
            Next
            ' Unlike the preview, the printed corner carries no background.
            Assert.Equal(Color.White.ToArgb, Pixel(page, 0.1, 0.1).ToArgb)
        Finally
            ' Deleting the stock's section leaves later tests with no offset.
            DeleteSetting(Application.ProductName, "6x4")
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub PrintAfterAPreviewStillReachesThePrinter()
        Dim f = RedOnEveryLabel("Price card")
        Try
            ' The preview image is thrown away. Only the print that follows it is checked.
            Previewed(f)
            Dim page = PrintedByTheButton(f)
            Assert.True(IsRed(Pixel(page, 1.25, 0.75)))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub CalibrationPrintsTheBordersAndKeepsTheOffsetsForTheStock()
        ' No dycal is kept, and the dialog is expected to show that missing value as "0".
        SaveSetting(Application.ProductName, "6x4", "dxcal", "0.05")
        Dim f = OpenMain()
        Try
            Dim shown As String = ""
            Dim page As Bitmap = Nothing
            Answer(Of EZPrint.clsdlgCalib)(Sub(d)
                                               shown = d.tbDx.Text & " " & d.tbDy.Text
                                               ' The calibration page is printed while the dialog
                                               ' is still open. The new offsets are typed only
                                               ' afterwards, so this page carries the kept 0.05.
                                               page = Printed(Sub() d.btnPrint.PerformClick())
                                               d.tbDx.Text = "0.1"
                                               d.tbDy.Text = "-0.2"
                                               d.btnOK.PerformClick()
                                           End Sub)
            f.tsbtnPrSet.PerformClick()
            Assert.Equal("0.05 0", shown)
            Assert.Equal("0.1", GetSetting(Application.ProductName, "6x4", "dxcal"))
            Assert.Equal("-0.2", GetSetting(Application.ProductName, "6x4", "dycal"))
            ' The border between the two columns of labels, moved by the kept 0.05 inch.
            Assert.True(Enumerable.Range(0, 5).Any(Function(dx) page.GetPixel(303 + dx - 2, 100).R < 200))
            ' Here y runs from 198 to 202 pixels around the 2 inch row border, which no y offset
            ' moves.
            Assert.True(Enumerable.Range(0, 5).Any(Function(dy) page.GetPixel(150, 200 + dy - 2).R < 200))
            Assert.False(f.flagCalibrate)
        Finally
            DeleteSetting(Application.ProductName, "6x4")
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub APreferenceMovesTheItemsOfTheNextPrint()
        Dim f = OpenMain()
        Try
            f.tscbDepts.Text = "Shipping"
            f.tscbTemplates.Text = "Shipping label 4x6"
            ImageTests.Place(f)
            ' Before the change, the picture sits at its own spot on the page.
            Assert.True(IsRed(Pixel(Previewed(f), 1.25, 0.75)))
            Answer(Of EZPrint.dlgPrefs)(Sub(d)
                                            Assert.Equal("default", d.cbPrinterType.Text)
                                            d.cbPrinterType.Text = "center"
                                            d.btnOK.PerformClick()
                                        End Sub)
            f.tsbtnPrefs.PerformClick()
            Assert.Equal("center", GetSetting(Application.ProductName, "Main", "PrinterType"))
            ' A 4 inch stock centred on 8.5 inch paper moves 2.25 inches to the right.
            Dim page = Previewed(f)
            Assert.True(IsRed(Pixel(page, 1.25 + 2.25, 0.75)))
            Assert.False(IsRed(Pixel(page, 1.25, 0.75)))
        Finally
            ' The value put back is "default", which the dialog showed at the start.
            SaveSetting(Application.ProductName, "Main", "PrinterType", "default")
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub PageSetupKeepsTheMarginsForTheNextPrint()
        Dim f = OpenMain()
        Try
            ' The dialog's hidden UseYardPound flag tells whether its box takes inches or
            ' millimetres. Half an inch is 12.7 mm.
            Dim inches As Boolean = CBool(GetType(PageSetupDialog).GetProperty("UseYardPound", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing))
            AnswerDialog(f.psDlg, "button_ok", Sub() CType(Field(f.psDlg, "textbox_left"), Control).Text = If(inches, "0.5", "12.7"))
            f.tsbtnPgSetup.PerformClick()
            ' Margins are kept in hundredths of an inch, so 0.5 inch is stored as "50".
            Assert.Equal("50", GetSetting(Application.ProductName, "Main", "Margins.Left"))
            ' The margin is zeroed here, so the next check can only pass if the preview reloads
            ' the kept value.
            f.prntDoc.DefaultPageSettings.Margins.Left = 0
            Previewed(f)
            Assert.Equal(50, f.prntDoc.DefaultPageSettings.Margins.Left)
        Finally
            DeleteSetting(Application.ProductName, "Main")
            CloseMain(f)
        End Try
    End Sub
End Class
