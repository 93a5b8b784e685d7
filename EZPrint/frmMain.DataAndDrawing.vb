' Loads departments and products from a password-protected OLE DB database into DataSets, and
' draws the selected product template on screen and on paper. Shared form state ties the methods
' together: dsproducts with productindex picks the product row, isignRow and isignCol pick the
' current label on the sheet, and rtfs, imgBoxs and bcodes with their counts hold the placed
' elements. initvars must run after dsproducts is filled and a template is chosen; it loads and
' checks the background, sizes picbox1, creates grText and calls ScreenUpdate. The PrintPage
' handler works out where the stock sits on the paper from stored settings, then draws every label
' cell. The erase routines shift later array entries down one slot and mark the layout modified.
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports BarcodeLib
Imports System.Data.OleDb
Imports System.Windows.Forms.VisualStyles

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns departments sorted by name; if opening or filling fails, a message box is shown and
    ''' the DataSet may have no departments table.
    ''' </summary>
    Public Function FetchDeptData(ByVal FileName As String) As DataSet

        Dim objDataSet As New DataSet
        Dim ConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Dim strSQL As String = "SELECT * FROM departments order by deptname"
        Dim DbConnection As OleDbConnection = New OleDbConnection(ConnString)
        Dim objCommand As New OleDbCommand(strSQL, DbConnection)
        Dim DbAdpt As New OleDbDataAdapter(strSQL, DbConnection)

        Try
            ' Because the connection is opened explicitly, Fill leaves it open. It is closed here
            ' on success, and the Finally block disposes it whether or not an error occurred.
            DbConnection.Open()
            DbAdpt.Fill(objDataSet, "departments")
            DbConnection.Close()
        Catch oleEx As OleDbException
            MsgBox(oleEx.Message & vbCrLf & oleEx.StackTrace)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        Finally
            'clean up
            If DbConnection IsNot Nothing Then
                DbConnection.Dispose()
            End If
            DbConnection = Nothing
            If objCommand IsNot Nothing Then
                objCommand.Dispose()
            End If
            objCommand = Nothing
            If DbAdpt IsNot Nothing Then
                DbAdpt.Dispose()
            End If
            DbAdpt = Nothing
        End Try

        Return objDataSet

    End Function

    ''' <summary>
    ''' Returns products sorted by product name: all products when dept is -1, otherwise only rows
    ''' whose department column equals dept. Errors are shown in a message box and not rethrown, so
    ''' the returned DataSet may have no products table.
    ''' </summary>
    Public Function FetchProductData(dept As Integer, ByVal FileName As String) As DataSet

        Dim objDataSet As New DataSet
        Dim ConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Dim strSQL As String
        If dept = -1 Then
            strSQL = "SELECT * FROM products order by product"
        Else
            ' OLE DB binds parameters by position through the ? placeholder, so only the order of
            ' added parameters matters, not the name given below.
            strSQL = "SELECT * FROM products where department=? order by product"
        End If
        Dim DbConnection As OleDbConnection = New OleDbConnection(ConnString)
        Dim objCommand As New OleDbCommand(strSQL, DbConnection)
        Dim DbAdpt As New OleDbDataAdapter(strSQL, DbConnection)
        ' The parameter goes on the adapter's own SelectCommand because that is the command Fill
        ' runs.
        If dept <> -1 Then
            DbAdpt.SelectCommand.Parameters.AddWithValue("@department", dept)
        End If

        Try
            DbConnection.Open()
            DbAdpt.Fill(objDataSet, "products")
            DbConnection.Close()
        Catch oleEx As OleDbException
            MsgBox(oleEx.Message & vbCrLf & oleEx.StackTrace)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        Finally
            'clean up
            If DbConnection IsNot Nothing Then
                DbConnection.Dispose()
            End If
            DbConnection = Nothing
            If objCommand IsNot Nothing Then
                objCommand.Dispose()
            End If
            objCommand = Nothing
            If DbAdpt IsNot Nothing Then
                DbAdpt.Dispose()
            End If
            DbAdpt = Nothing
        End Try

        Return objDataSet

    End Function
    ''' <summary>
    ''' Redraws the editor for the current product row and label. When allowEvents is True it
    ''' rebuilds the background and grText, draws the label-position grid in LabelPreviewBox, and
    ''' draws only the elements whose row and col match the current label. The label counter and
    ''' status texts are updated either way. allowEvents is left True, so the next call does a full
    ''' redraw.
    ''' </summary>
    Private Sub ScreenUpdate()
        Dim stfont As Font
        Dim tsignNum As Integer
        Dim symaxsign As Short

        ' The background is reloaded from disk on each redraw, so elements drawn onto the previous
        ' copy do not pile up. The previous copy and its Graphics are disposed first.
        If allowEvents = True Then
            stfont = New Font("Arial", 10)
            If grText IsNot Nothing Then grText.Dispose()
            If picbox1.Image IsNot Nothing Then picbox1.Image.Dispose()
            ' img is the shared background that SizeChanged reads; the file is looked up in the
            ' bgimages folder under the startup path, named by the row's bgimage column.
            img = Image.FromFile(Application.StartupPath & "/bgimages/" & CStr(dsproducts.Tables("products").Rows(productindex).Item("bgimage")))
            picbox1.Image = Nothing
            picbox1.Image = img
            picbox1.SizeMode = PictureBoxSizeMode.Zoom
            grText = Graphics.FromImage(picbox1.Image)
            grText.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            ' With inch page units, element Left, Top, Width and Height are taken as inches on the
            ' background, scaled by the image's own resolution.
            grText.PageUnit = GraphicsUnit.Inch

            stlbllocation.Text = "row,col = " & isignRow & "," & isignCol
            ' The landscape flag swaps the preview box between 82x64 and 64x82 pixels.
            If dsproducts.Tables("products").Rows(productindex).Item("landscape") Then
                LabelPreviewBox.Width = 82
                LabelPreviewBox.Height = 64
            Else
                LabelPreviewBox.Width = 64
                LabelPreviewBox.Height = 82
            End If
            ' Refresh repaints the box straight away and clears the old grid. This matters because
            ' CreateGraphics below draws straight onto the control surface, and that drawing is
            ' not kept when the control repaints.
            LabelPreviewBox.Refresh()
            'sign box
            If grsign IsNot Nothing Then grsign.Dispose()
            grsign = LabelPreviewBox.CreateGraphics()
            Dim sleft, [stop], swidth, sheight As Integer
            tsignNum = 1
            ' Assigning the result of / to an Integer rounds it. For example, a width of 82 over 3
            ' columns gives 27.33, so each cell is 27 px and the last pixel at the right edge is
            ' left unpainted.
            swidth = LabelPreviewBox.Width / CInt(dsproducts.Tables("products").Rows(productindex).Item("labelcols"))
            sheight = LabelPreviewBox.Height / CInt(dsproducts.Tables("products").Rows(productindex).Item("labelrows"))
            sleft = (isignCol - 1) * swidth
            [stop] = (isignRow - 1) * sheight

            symaxsign = dsproducts.Tables("products").Rows(productindex).Item("labelrows")
            ' The grid is drawn only when there are fewer than 5 label rows. For example, 4 rows
            ' by 2 columns gives 8 cells numbered 1 to 8.
            If symaxsign < 5 Then
                For j As Short = 1 To dsproducts.Tables("products").Rows(productindex).Item("labelrows")
                    For i As Integer = 1 To CShort(dsproducts.Tables("products").Rows(productindex).Item("labelcols"))
                        sleft = (i - 1) * swidth
                        [stop] = (j - 1) * sheight

                        ' The current label is drawn white with a black number and all the others
                        ' black with a white number. tsignNum counts left to right, then row by
                        ' row.
                        If isignCol = i And isignRow = j Then
                            grsign.FillRectangle(Brushes.White, sleft, [stop], swidth, sheight)
                            grsign.DrawString(tsignNum, stfont, Brushes.Black, sleft, [stop])
                        Else
                            grsign.FillRectangle(Brushes.Black, sleft, [stop], swidth, sheight)
                            grsign.DrawString(tsignNum, stfont, Brushes.White, sleft, [stop])
                        End If
                        tsignNum = tsignNum + 1
                    Next
                Next
            End If

            ' Rich text is drawn first, then images, then barcodes, so later kinds overlap earlier
            ' ones. Only the first rtfCnt, imgCnt and bcCnt entries are considered.
            For i As Integer = 0 To rtfCnt - 1
                If rtfs(i).row = isignRow And rtfs(i).col = isignCol Then
                    grText.DrawImage(rtfs(i).Image, rtfs(i).Left, rtfs(i).Top, rtfs(i).Width, rtfs(i).Height)
                End If
            Next i

            For i As Integer = 0 To imgCnt - 1
                If imgBoxs(i).row = isignRow And imgBoxs(i).col = isignCol Then
                    grText.DrawImage(imgBoxs(i).Image, imgBoxs(i).Left, imgBoxs(i).Top, imgBoxs(i).Width, imgBoxs(i).Height)
                End If
            Next i

            For i As Integer = 0 To bcCnt - 1
                If bcodes(i).row = isignRow And bcodes(i).col = isignCol Then
                    grText.DrawImage(bcodes(i).Image, bcodes(i).Left, bcodes(i).Top, bcodes(i).Width, bcodes(i).Height)
                End If
            Next i
        End If

        Dim csign As Integer
        Dim msign As Short
        ' This is the 1-based position of the current label, counted row by row. For example, 3
        ' columns at row 2, column 1 gives (2-1)*3+1 = 4, and with 4 rows msign is 12, shown as "4
        ' of 12".
        csign = (isignRow - 1) * CShort(dsproducts.Tables("products").Rows(productindex).Item("labelcols")) + isignCol
        msign = CShort(dsproducts.Tables("products").Rows(productindex).Item("labelcols")) * CShort(dsproducts.Tables("products").Rows(productindex).Item("labelrows"))
        lblSign.Text = csign & " of " & msign & ""
        stlbllocation.Text = "label size: " & CSng(dsproducts.Tables("products").Rows(productindex).Item("labelwidth")) & "," & CSng(dsproducts.Tables("products").Rows(productindex).Item("labelheight"))
        stlblstocksize.Text = "stock size: " & CSng(dsproducts.Tables("products").Rows(productindex).Item("stockwidth")) & "," & CSng(dsproducts.Tables("products").Rows(productindex).Item("stockheight"))
        stlbldescr.Text = dsproducts.Tables("products").Rows(productindex).Item("descr")

        picbox1.Refresh()
        RefreshPreviewBox.Refresh()
        allowEvents = True
    End Sub

    ''' <summary>
    ''' Prints the sheet. The paper offset returnx/returny comes from the PrinterType setting and
    ''' the orientation, then each label cell's elements are drawn. In calibrate mode, border lines
    ''' and elements are printed at that offset and the handler returns before the background is
    ''' loaded.
    ''' </summary>
    Private Sub prntDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles prntDoc.PrintPage
        Dim i, j As Integer, pn As Pen
        Dim ff As Font
        Dim isPreviewing As Boolean

        isPreviewing = prntDoc.PrintController.IsPreview
        ff = New Font("courier new", 8)
        ' PrinterType is read from the application's stored settings and is "default" if absent.
        ' Its values right, center, left and default decide where the stock sits across the paper.
        Dim pframe As String = GetSetting(Application.ProductName, "Main", "PrinterType", "default")

        e.Graphics.PageUnit = GraphicsUnit.Inch
        pn = New Pen(Brushes.Black, 0.0001)

        Dim returny, returnx As Single

        Dim sectionframe As String

        ' When flagPrntPreview is set, the preview uses zero calibration offsets. Otherwise dxcal
        ' and dycal are read from a settings section named after the stock size, stockwidth & "x"
        ' & stockheight.
        If flagPrntPreview = True Then
            dxcal = 0
            dycal = 0
        Else
            sectionframe = dsproducts.Tables("products").Rows(productindex).Item("stockwidth") & "x" & CStr(dsproducts.Tables("products").Rows(productindex).Item("stockheight"))
            If dsproducts.Tables("products").Rows(productindex).Item("landscape") Then
                dxcal = GetSetting(Application.ProductName, sectionframe, "dxcal", 0)
                dycal = GetSetting(Application.ProductName, sectionframe, "dycal", 0)
            Else
                dxcal = GetSetting(Application.ProductName, sectionframe, "dxcal", 0)
                dycal = GetSetting(Application.ProductName, sectionframe, "dycal", 0)
            End If
        End If

        returnx = 0
        returny = 0
        If dsproducts.Tables("products").Rows(productindex).Item("landscape") Then 'bg is landscape
            Dim dir As Integer
            ' LandscapeAngle 270 selects the first branch, and any other angle the second.
            dir = prntDoc.PrinterSettings.LandscapeAngle
            If dir = 270 Then 'rotated left
                Select Case pframe
                    Case "right" 'FF
                        returnx = 0 'paper right to paper left
                        returny = 0
                    Case "center"
                        returnx = 0
                        ' PaperSize.Width is in hundredths of an inch, so /100 gives inches, and
                        ' the stock height lies across the paper width. For example, a width of
                        ' 850 with stockheight 4 gives returny = (8.5 - 4) / 2 = 2.25.
                        returny = (prntDoc.DefaultPageSettings.PaperSize.Width / 100.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockheight"))) / 2.0F
                    Case "left"
                        returnx = 0
                        returny = prntDoc.DefaultPageSettings.PaperSize.Width / 100.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockheight"))
                    Case "default"
                        returnx = 0
                        returny = 0

                End Select
                ' When MoveToTail270 is "True", returnx becomes 11 minus stockwidth; for example,
                ' a stockwidth of 6 gives 5.
                If GetSetting(Application.ProductName, "Main", "MoveToTail270", "False") = "True" Then
                    returnx = 11.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockwidth")) 'adjust for tail down
                End If
            Else 'rotated right
                Select Case pframe
                    Case "right" 'FF
                        returnx = 0 'paper right to paper left
                        returny = 0
                    Case "center"
                        returnx = 0
                        returny = (prntDoc.DefaultPageSettings.PaperSize.Width / 100.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockheight"))) / 2.0F
                    Case "left"
                        returnx = 0
                        returny = prntDoc.DefaultPageSettings.PaperSize.Width / 100.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockheight"))
                    Case "default"
                        returnx = 0
                        returny = 0
                End Select
                If GetSetting(Application.ProductName, "Main", "MoveToTail90", "False") = "True" Then
                    returnx = 11.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockwidth")) 'adjust for tail down
                End If
            End If
        Else 'bg is portrait
            ' For portrait, "left" keeps zero, while "right" puts the stock at the far side of the
            ' paper. For example, paper 850 wide and stockwidth 4 give returnx = 4.5.
            Select Case pframe
                Case "left" 'FF
                    returnx = 0 'paper right to paper left
                    returny = 0
                Case "center"
                    returnx = (prntDoc.DefaultPageSettings.PaperSize.Width / 100.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockwidth"))) / 2.0F
                    returny = 0
                Case "right"
                    returnx = prntDoc.DefaultPageSettings.PaperSize.Width / 100.0F - CSng(dsproducts.Tables("products").Rows(productindex).Item("stockwidth"))
                    returny = 0
                Case "default"
                    returnx = 0
                    returny = 0
            End Select
        End If

        If flagCalibrate = True Then
            For i = 0 To CInt(dsproducts.Tables("products").Rows(productindex).Item("labelrows")) - 1
                For j = 0 To CInt(dsproducts.Tables("products").Rows(productindex).Item("labelcols")) - 1
                    printborderlines(pn, returnx, returny, i, j, e)
                    printBars(i, j, returnx, returny, e)
                    printHTMLBoxes(i, j, returnx, returny, e)
                    printimgboxs(i, j, returnx, returny, e)
                Next j
            Next i
            Exit Sub
        End If

        'always use original image
        img = Image.FromFile(Application.StartupPath & "/bgimages/" & CStr(dsproducts.Tables("products").Rows(productindex).Item("bgimage")))

        ' Rows form the outer loop and columns the inner one; i and j are 0-based cell indexes
        ' passed on to the element printers.
        For i = 0 To CInt(dsproducts.Tables("products").Rows(productindex).Item("labelrows")) - 1
            For j = 0 To CInt(dsproducts.Tables("products").Rows(productindex).Item("labelcols")) - 1
                'top and left margin
                If isPreviewing Then
                    ' The background is drawn only when previewing, so printed pages carry only
                    ' the elements. A cell's size in inches is the image's pixels divided by its
                    ' DPI; for example, 600 px at 150 dpi makes each column 4 in wide. dxcal is
                    ' added and dycal subtracted.
                    e.Graphics.DrawImage(img, returnx + dxcal + CSng(dsproducts.Tables("products").Rows(productindex).Item("leftmargin")) + (j * (img.Width / img.HorizontalResolution)), returny - dycal + CSng(dsproducts.Tables("products").Rows(productindex).Item("topmargin")) + (i * (img.Height / img.VerticalResolution)), img.Width / img.HorizontalResolution, img.Height / img.VerticalResolution)
                End If
                ' The element offsets are reduced by the hardware margins HWMarginLeft and
                ' HWMarginTop; the preview background above does not get this reduction.
                printBars(i, j, returnx - HWMarginLeft, returny - HWMarginTop, e)
                printHTMLBoxes(i, j, returnx - HWMarginLeft, returny - HWMarginTop, e)
                printimgboxs(i, j, returnx - HWMarginLeft, returny - HWMarginTop, e)

            Next
        Next
    End Sub

    Private Sub frmMain_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Exit Sub
    End Sub

    Private Sub frmMain_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Exit Sub

    End Sub

    ''' <summary>
    ''' Shows the pointer position in form client pixels in the status bar.
    ''' </summary>
    Private Sub frmMain_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        stlblStatus.Text = e.X & "," & e.Y
    End Sub
    ''' <summary>
    ''' Keeps the form at least 900x590 in normal window state and fills the area beside the
    ''' toolstrips with picbox1. It then shrinks one side of picbox1 to keep the background's aspect
    ''' ratio.
    ''' </summary>
    Private Sub frmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Dim rat As Single
        If WindowState = FormWindowState.Normal Then
            If Width < 900 Then
                Width = 900
            End If
            If Height < 590 Then
                Height = 590
            End If
        End If
        picbox1.Left = VerticalToolStrip.Width + 30
        picbox1.Top = 30

        picbox1.Width = Me.Width - VerticalToolStrip.Width - 60
        picbox1.Height = Me.Height - (HorizontalToolStrip.Height + StatusBar.Height + 30) - 60
        ' The unshrunk size is saved so initvars can fit a new image starting from the full area.
        pbo_Height = picbox1.Height
        pbo_Width = picbox1.Width
        If allowEvents = True Then
            ' For example, an img of 1000x500 in an 800x600 box gives rat 1.25 and a height ratio
            ' of 0.83. That is not larger, so the height becomes 800*500/1000 = 400.
            rat = img.Width / picbox1.Width
            If CSng(img.Height / picbox1.Height) > rat Then
                picbox1.Width = (picbox1.Height * img.Width) / img.Height
            Else
                picbox1.Height = (picbox1.Width * img.Height) / img.Width
            End If

            scalefactor = picbox1.Width / dsproducts.Tables("products").Rows(productindex).Item("labelwidth")
            scalefactor = picbox1.Height / dsproducts.Tables("products").Rows(productindex).Item("labelheight")

            ' _effectiveDpi is screen pixels per inch of label width; for example, 800 px over a 4
            ' in label gives 200. This block runs only when allowEvents is True, since it needs
            ' img.
            _effectiveDpi = picbox1.Width / dsproducts.Tables("products").Rows(productindex).Item("labelwidth")
            ScreenUpdate()
        End If
        ' The preview box sits 30 px above the bottom of the vertical toolstrip, and the label
        ' counter 10 px above the box.
        LabelPreviewBox.Top = VerticalToolStrip.Bottom - LabelPreviewBox.Height - 30
        lblSign.Top = LabelPreviewBox.Top - lblSign.Height - 10
    End Sub
    ''' <summary>
    ''' Escape hides tbtest, and "p" shows the right edge of picbox1.
    ''' </summary>
    Private Sub tbtest_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbtest.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then
            tbtest.Visible = False
        End If
        If e.KeyChar = "p" Then
            MsgBox(picbox1.Right)
        End If
    End Sub
    ''' <summary>
    ''' Moves tbtest by the pointer's offset inside it, but only while its right and bottom edges
    ''' would stay inside picbox1.
    ''' </summary>
    Private Sub tbtest_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbtest.MouseMove
        If e.X + tbtest.Left + tbtest.Width < picbox1.Right Then
            tbtest.Left = e.X + tbtest.Left
        End If
        If e.Y + tbtest.Top + tbtest.Height < picbox1.Bottom Then
            tbtest.Top = e.Y + tbtest.Top
        End If
    End Sub
    ''' <summary>
    ''' terase is expected to be an index below imgCnt, and the count drops by one in every case.
    ''' For example, with imgCnt 4 and terase 1, entries 2 and 3 move to 1 and 2, leaving imgCnt 3.
    ''' </summary>
    Private Sub eraseoneIMG(terase As Integer)
        Dim i As Integer

        For i = 0 To imgCnt - 2
            If i >= terase Then
                imgBoxs(i) = imgBoxs(i + 1)
            End If
        Next
        imgCnt -= 1
        ismodified = True
    End Sub
    ''' <summary>
    ''' Removes a barcode entry the same way as eraseoneIMG, shifting later entries down and
    ''' reducing bcCnt.
    ''' </summary>
    Private Sub eraseoneBC(terase As Integer)
        Dim i As Integer

        For i = 0 To bcCnt - 2
            If i >= terase Then
                bcodes(i) = bcodes(i + 1)
            End If
        Next
        bcCnt -= 1
        ismodified = True
    End Sub
    ''' <summary>
    ''' Removes a rich-text entry the same way as eraseoneIMG, shifting later entries down and
    ''' reducing rtfCnt.
    ''' </summary>
    Private Sub eraseoneRTF(terase As Integer)
        Dim i As Integer

        For i = 0 To rtfCnt - 2
            If i >= terase Then
                rtfs(i) = rtfs(i + 1)
            End If
        Next
        rtfCnt -= 1
        ismodified = True
    End Sub
    ''' <summary>
    ''' Runs the caller's SQL text as given and stores the rows in a table named "products", the
    ''' same table name FetchProductData uses.
    ''' </summary>
    Public Function FetchSearchData(strSearch As String, ByVal FileName As String) As DataSet

        Dim objDataSet As New DataSet
        Dim ConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Dim strSQL As String

        strSQL = strSearch
        Dim DbConnection As OleDbConnection = New OleDbConnection(ConnString)
        Dim objCommand As New OleDbCommand(strSQL, DbConnection)
        Dim DbAdpt As New OleDbDataAdapter(strSQL, DbConnection)

        Try
            DbConnection.Open()
            DbAdpt.Fill(objDataSet, "products")
            DbConnection.Close()
        Catch oleEx As OleDbException
            MsgBox(oleEx.Message & vbCrLf & oleEx.StackTrace)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        Finally
            'clean up
            If DbConnection IsNot Nothing Then
                DbConnection.Dispose()
            End If
            DbConnection = Nothing
            If objCommand IsNot Nothing Then
                objCommand.Dispose()
            End If
            objCommand = Nothing
            If DbAdpt IsNot Nothing Then
                DbAdpt.Dispose()
            End If
            DbAdpt = Nothing
        End Try

        Return objDataSet
    End Function

    ''' <summary>
    ''' Sets up the editor for the selected template: picks the product row, resets the current
    ''' label to row 1, column 1, checks and loads the background, fits picbox1, sets the scale
    ''' values, creates grText, and redraws.
    ''' </summary>
    Public Sub initvars(vnew As Boolean)
        scalefactor = 1
        productindex = tscbTemplates.SelectedIndex
        Dim bgfile As String
        Dim rat As Single
        ' The last item whose text equals the combo box text replaces SelectedIndex; if none
        ' matches, SelectedIndex stays. Item order must match the row order of dsproducts.
        For i As Integer = 0 To tscbTemplates.Items.Count - 1
            If CStr(tscbTemplates.Items(i)) = tscbTemplates.Text Then
                productindex = i
            End If
        Next
        isignCol = 1
        isignRow = 1
        bgfile = Application.StartupPath & "\bgimages\" & CStr(dsproducts.Tables("products").Rows(productindex).Item("bgimage"))
        ' The background's MD5 sum must equal the row's md5sum column. On a mismatch a message is
        ' shown and End stops the application at once.
        If md5sum(bgfile) <> dsproducts.Tables("products").Rows(productindex).Item("md5sum") Then
            MsgBox("Tampering with images not permitted")
            End
        End If
        img = Image.FromFile(bgfile)
        ' The saved full area is restored first, so a shrink made for an earlier image's aspect
        ' ratio does not carry over.
        picbox1.Height = pbo_Height
        picbox1.Width = pbo_Width
        picbox1.Visible = True
        picbox1.Image = Nothing
        picbox1.Image = img
        rat = img.Width / picbox1.Width
        If CSng(img.Height / picbox1.Height) > rat Then
            picbox1.Width = (picbox1.Height * img.Width) / img.Height
        Else
            picbox1.Height = (picbox1.Width * img.Height) / img.Width
        End If
        scalefactor = picbox1.Width / dsproducts.Tables("products").Rows(productindex).Item("labelwidth")
        scalefactor = picbox1.Height / dsproducts.Tables("products").Rows(productindex).Item("labelheight")
        ' allowEvents must be True before ScreenUpdate runs, or only the status texts would be
        ' updated. SizeChanged also uses img only while it is True.
        allowEvents = True
        _effectiveDpi = picbox1.Width / CSng(dsproducts.Tables("products").Rows(productindex).Item("labelwidth"))
        grText = Graphics.FromImage(picbox1.Image)
        grText.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        grText.PageUnit = GraphicsUnit.Inch
        ismodified = False
        ScreenUpdate()
    End Sub

End Class
