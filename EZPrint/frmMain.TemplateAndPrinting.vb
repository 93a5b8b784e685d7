' Loads a label template and prints its sheet of labels. initvars1 reads the selected row of
' dsproducts and checks the row's background image against a stored checksum. It then fits picbox1
' to the image's aspect ratio and derives the preview pixels-per-inch values. setupPrinter turns
' the same row's stock size and registry settings into page settings. At print time the print
' routines each handle one label cell, drawing only objects whose 1-based col and row match it.
' All of them read the row at productindex, which initvars1 sets.
Imports BarcodeLib
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Integration
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' vnew True resets the image, rich-text and barcode counts so a newly chosen template starts
    ''' empty; False keeps the objects already placed. Either way the active label cell returns to
    ''' column 1, row 1.
    ''' </summary>
    Public Sub initvars1(vnew As Boolean)
        Dim rat As Single
        Dim fname As String
        Dim i As Integer

        scalefactor = 1
        productindex = tscbTemplates.SelectedIndex
        ' SelectedIndex is taken first, then replaced by the last item whose text equals the combo
        ' text, so a typed name still finds its row. If nothing matches and nothing is selected,
        ' productindex stays -1.
        For i = 0 To tscbTemplates.Items.Count - 1 'defensive
            If CStr(tscbTemplates.Items(i)) = tscbTemplates.Text Then productindex = i
        Next i
        If vnew Then
            imgCnt = 0
            rtfCnt = 0
            bcCnt = 0
        End If
        isignCol = 1
        isignRow = 1
        fname = Application.StartupPath & "\bgimages\" & dsproducts.Tables("products").Rows(productindex)("bgimage")
        ' The background file's checksum must equal the md5sum stored with the template row. On a
        ' mismatch the message is shown and End stops the whole process at once.
        If md5sum(fname) <> dsproducts.Tables("products").Rows(productindex)("md5sum") Then
            MsgBox("Tampering with images not permitted")
            End
        End If
        img = Image.FromFile(fname.Replace("\", "/"))
        ' The stored label width in inches should equal pixel width over horizontal DPI; for
        ' example, a 1200-pixel image at 300 DPI is 4 inches. A mismatch only warns, and loading
        ' continues.
        If dsproducts.Tables("products").Rows(productindex)("labelwidth") <> img.Width / img.HorizontalResolution Then MsgBox("image " & dsproducts.Tables("products").Rows(productindex)("bgimage") & "  ERROR DPI wrong")
        picbox1.Height = pbo_Height
        picbox1.Width = pbo_Width
        picbox1.Visible = True
        picbox1.Image = Nothing
        picbox1.Image = img

        ' Shrinks one side of picbox1 so it keeps the image's aspect ratio inside the pbo_Width by
        ' pbo_Height box. Example: a 600x400 box and a 1200x600 image give rat 2; the height ratio
        ' 1.5 is not larger, so the height becomes 600*600/1200 = 300.
        rat = img.Width / picbox1.Width
        If CSng(img.Height / picbox1.Height) > rat Then
            picbox1.Width = picbox1.Height * img.Width / img.Height
        Else
            picbox1.Height = picbox1.Width * img.Height / img.Width
        End If
        ' Of these two assignments, scalefactor keeps the height-based one: preview pixels per
        ' inch of label height. With a height of 300 and a 2-inch label it is 150.
        scalefactor = picbox1.Width / CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth")) ' effective dpi for printing cropped labels

        scalefactor = picbox1.Height / CSng(dsproducts.Tables("products").Rows(productindex)("labelheight"))
        ' The toolbar handlers below return early while allowEvents is False; it is set True here
        ' once a template has loaded.
        allowEvents = True
        ' Preview pixels per inch of label width, for example 600 / 4 = 150.
        _effectiveDpi = picbox1.Width / CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth"))
        ' Text drawn through grText goes straight into the preview bitmap, with coordinates in
        ' inches. The Graphics of the previous template is disposed first.
        If grText IsNot Nothing Then grText.Dispose()
        grText = Graphics.FromImage(picbox1.Image)
        grText.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        grText.PageUnit = GraphicsUnit.Inch
        ismodified = False ' set initial condition so that change to default does not ask for save

    End Sub
    ''' <summary>
    ''' Builds page settings from the template row and from registry values under the product name.
    ''' PaperSize takes hundredths of an inch, hence the factor 100: a 4 x 6 inch stock in portrait
    ''' with printer type default gives 400 x 600. In landscape the stock sides are swapped. For
    ''' left, center or right the width is fixed at 850 (8.5 inches) and only the height follows the
    ''' stock.
    ''' </summary>
    Public Sub setupPrinter()
        Dim wdth As Integer
        Dim hyt As Integer
        ' Any stored printer type other than the four cases below leaves wdth and hyt at 0.
        Dim printingtype As String = GetSetting(Application.ProductName, "Main", "PrinterType", "default")

        If dsproducts.Tables("products").Rows(productindex)("landscape") Then
            pgSett.Landscape = True
            Select Case printingtype
                Case "left" : wdth = 850 : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockwidth")
                Case "center" : wdth = 850 : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockwidth")
                Case "right" : wdth = 850 : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockwidth")
                Case "default" : wdth = 100 * dsproducts.Tables("products").Rows(productindex)("stockheight") : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockwidth") 'default printer handles printing
            End Select
        Else
            pgSett.Landscape = False
            Select Case printingtype
                Case "left" : wdth = 850 : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockheight")
                Case "center" : wdth = 850 : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockheight")
                Case "right" : wdth = 850 : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockheight")
                Case "default" : wdth = 100 * dsproducts.Tables("products").Rows(productindex)("stockwidth") : hyt = 100 * dsproducts.Tables("products").Rows(productindex)("stockheight") 'default printer handles printing
            End Select

        End If

        ' Only the exact string False, which is also the default, selects the stock-derived custom
        ' size. Any other stored value selects an 850 x 1100 letter page.
        If GetSetting(Application.ProductName, "Main", "UseLetter", "False") = "False" Then
            pgSett.PaperSize = New PaperSize("Custom Paper Size", wdth, hyt)
        Else
            pgSett.PaperSize = New PaperSize("letter", 850, 1100)
        End If
        ' Margins are stored as strings and converted implicitly to Integer hundredths of an inch,
        ' so a non-numeric value throws here.
        pgSett.Margins.Left = GetSetting(Application.ProductName, "Main", "Margins.Left", "0")
        pgSett.Margins.Right = GetSetting(Application.ProductName, "Main", "Margins.Right", "0")
        pgSett.Margins.Top = GetSetting(Application.ProductName, "Main", "Margins.Top", "0")
        pgSett.Margins.Bottom = GetSetting(Application.ProductName, "Main", "Margins.Bottom", "0")
        ' The page settings are assigned to prntDoc last, so the document uses the sizes computed
        ' above.
        prntDoc.PrinterSettings = prntSett
        prntDoc.DefaultPageSettings = pgSett
    End Sub
    ''' <summary>
    ''' Outlines one label cell with four lines: top, left, right, then bottom edge. The cell's
    ''' top-left corner is dxpos + dxcal + leftmargin + icols*labelwidth across and dypos - dycal +
    ''' topmargin + irows*labelheight down. The other corners add one labelwidth or one labelheight.
    ''' Example: left margin 0.25, label width 2, icols 1, with dxpos and dxcal 0, gives x from 2.25
    ''' to 4.25. icols and irows are zero-based, and every term is added directly, so all must share
    ''' one unit.
    ''' </summary>
    Public Sub printborderlines(pPen As Pen, dxpos As Single, dypos As Single, irows As Integer, icols As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        e.Graphics.DrawLine(pPen, _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))), _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth")) + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))))
        e.Graphics.DrawLine(pPen, _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))), _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelheight")) + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))))
        e.Graphics.DrawLine(pPen, _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth")) + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))), _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth")) + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelheight")) + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))))
        e.Graphics.DrawLine(pPen, _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelheight")) + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))), _
                                CSng(dxpos + dxcal + dsproducts.Tables("products").Rows(productindex)("leftmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth")) + CSng(icols * dsproducts.Tables("products").Rows(productindex)("labelwidth"))), _
                                CSng(dypos - dycal + dsproducts.Tables("products").Rows(productindex)("topmargin") + CSng(dsproducts.Tables("products").Rows(productindex)("labelheight")) + CSng(irows * dsproducts.Tables("products").Rows(productindex)("labelheight"))))

    End Sub
    ''' <summary>
    ''' For each barcode, computes the cell origin as in printborderlines plus the barcode's Left
    ''' and Top offsets. The barcode is drawn, stretched to its stored Width and Height, only when
    ''' its 1-based col and row minus one equal this zero-based cell. The origin is computed for
    ''' every barcode even when no match follows.
    ''' </summary>
    Public Sub printBars(irows As Integer, icols As Integer, dxPos As Single, dyPos As Single, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim dxorigin As Single
        Dim dyorigin As Single
        Dim i As Integer
        For i = 0 To bcCnt - 1
            dxorigin = dxPos + dxcal + CSng(dsproducts.Tables("products").Rows(productindex)("leftmargin")) + bcodes(i).Left + icols * CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth"))
            dyorigin = dyPos - dycal + CSng(dsproducts.Tables("products").Rows(productindex)("topmargin")) + bcodes(i).Top + irows * CSng(dsproducts.Tables("products").Rows(productindex)("labelheight"))
            If bcodes(i).col - 1 = icols And bcodes(i).row - 1 = irows Then
                e.Graphics.DrawImage(bcodes(i).Image, dxorigin, dyorigin, bcodes(i).Width, bcodes(i).Height)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Same placement and matching rule as printBars, applied to the image boxes.
    ''' </summary>
    Public Sub printimgboxs(irows As Integer, icols As Integer, dxPos As Single, dyPos As Single, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim dxorigin As Single
        Dim dyorigin As Single
        Dim i As Integer
        For i = 0 To imgCnt - 1
            dxorigin = dxPos + dxcal + CSng(dsproducts.Tables("products").Rows(productindex)("leftmargin")) + imgBoxs(i).Left + icols * CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth"))
            dyorigin = dyPos - dycal + CSng(dsproducts.Tables("products").Rows(productindex)("topmargin")) + imgBoxs(i).Top + irows * CSng(dsproducts.Tables("products").Rows(productindex)("labelheight"))
            If imgBoxs(i).col - 1 = icols And imgBoxs(i).row - 1 = irows Then
                e.Graphics.DrawImage(imgBoxs(i).Image, dxorigin, dyorigin, imgBoxs(i).Width, imgBoxs(i).Height)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Same placement and matching rule as printBars, applied to the rich-text boxes, each printed
    ''' from its Image.
    ''' </summary>
    Public Sub printHTMLBoxes(irows As Integer, icols As Integer, dxPos As Single, dyPos As Single, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim dxorigin As Single
        Dim dyorigin As Single
        Dim i As Integer
        For i = 0 To rtfCnt - 1
            dxorigin = dxPos + dxcal + CSng(dsproducts.Tables("products").Rows(productindex)("leftmargin")) + rtfs(i).Left + icols * CSng(dsproducts.Tables("products").Rows(productindex)("labelwidth"))
            dyorigin = dyPos - dycal + CSng(dsproducts.Tables("products").Rows(productindex)("topmargin")) + rtfs(i).Top + irows * CSng(dsproducts.Tables("products").Rows(productindex)("labelheight"))
            If rtfs(i).col - 1 = icols And rtfs(i).row - 1 = irows Then
                e.Graphics.DrawImage(rtfs(i).Image, dxorigin, dyorigin, rtfs(i).Width, rtfs(i).Height)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Answering No skips initvars1, leaving productindex and the loaded image unchanged;
    ''' ScreenUpdate runs either way.
    ''' </summary>
    Private Sub tscbTemplates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tscbTemplates.SelectedIndexChanged
        If ismodified Then
            If MsgBox("Warning: your work is not saved. Load new sign anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                initvars1(True)
            End If
        Else
            initvars1(True)
        End If
        ScreenUpdate()
    End Sub
    ''' <summary>
    ''' Reloads dsproducts for the department found through deptindx at the combo's position.
    ''' Product names are added in row order, so a template's combo index equals its row index in
    ''' the products table, which initvars1 relies on.
    ''' </summary>
    Private Sub tscbDepts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tscbDepts.SelectedIndexChanged

        Dim i As Integer
        tscbTemplates.Items.Clear()
        dsproducts = FetchProductData(deptindx(tscbDepts.SelectedIndex), strfn)
        For i = 0 To dsproducts.Tables("products").Rows.Count - 1
            tscbTemplates.Items.Add(dsproducts.Tables("products").Rows(i)("product"))
        Next i
    End Sub

    ''' <summary>
    ''' The place, edit, move and erase tools for barcodes, rich text and images act as one
    ''' exclusive group. Choosing this tool clears every other button and hides the refresh preview.
    ''' </summary>
    Private Sub tsbtnPlaceBC_Click(sender As Object, e As EventArgs) Handles tsbtnPlaceBC.Click
        If Not allowEvents Then Return
        If tsbtnPlaceBC.Checked Then
            stlblStatus.Text = "drag to select a region for a barcode"
        Else
            stlblStatus.Text = ""
        End If
        tsbtnEditBC.Checked = False
        tsbtnMoveBC.Checked = False
        tsbtnEraseBC.Checked = False
        tsbtnRTF.Checked = False
        tsbtnEditRtf.Checked = False
        tsbtnMoveRtf.Checked = False
        tsbtnEraseRtf.Checked = False
        tsbtnImage.Checked = False
        tsbtnEditImage.Checked = False
        tsbtnMoveImage.Checked = False
        tsbtnEraseImage.Checked = False
        RefreshPreviewBox.Visible = False
        RefreshPreviewBox.BackgroundImage = Nothing

    End Sub
    Private Sub tsbtnEraseBC_Click(sender As Object, e As EventArgs) Handles tsbtnEraseBC.Click
        Dim ifound As Boolean
        Dim i As Integer
        If Not allowEvents Then
            MsgBox("Please select Department/Sign before deleting text", MsgBoxStyle.OkOnly, "Error")
            Return
        End If

        ' Erase mode needs at least one barcode on the current label cell, given by isignCol and
        ' isignRow, both 1-based. Otherwise the button is unchecked again and a message is shown.
        If tsbtnEraseBC.CheckState = CheckState.Checked Then
            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnMoveBC.Checked = False
            tsbtnRTF.Checked = False
            tsbtnEditRtf.Checked = False
            tsbtnMoveRtf.Checked = False
            tsbtnEraseRtf.Checked = False
            tsbtnImage.Checked = False
            tsbtnEditImage.Checked = False
            tsbtnMoveImage.Checked = False
            tsbtnEraseImage.Checked = False
            If bcCnt = 0 Then
                MsgBox("No barcodes to erase")
                tsbtnEraseBC.Checked = False
                Return
            End If
            ifound = False
            For i = 0 To bcCnt - 1
                If (bcodes(i).col = isignCol And bcodes(i).row = isignRow) Then ifound = True
            Next
            If Not ifound Then
                tsbtnEraseBC.Checked = False
                MsgBox("no barcodes to erase on this label")
                Return
            End If
            ' -1 in both fields means no barcode is chosen yet; the status text tells the user to
            ' click while the target is highlighted.
            bcEditChk = -1
            bcEdit = -1 ' no barcode currently selected

            stlblStatus.Text = "click when the barcode to be deleted is highlighted"
        Else
            RefreshPreviewBox.Visible = False
            stlblStatus.Text = ""
        End If
    End Sub

End Class
