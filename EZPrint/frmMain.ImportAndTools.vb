' Imports product and department records from a chosen Access database into the program's current
' database, copying each product's background image into the program's bgimages folder. It also
' runs the label editor's tools for images, text regions and barcodes. The import handler reads
' the source through FetchProductData and FetchDeptData, replaces matching rows over one OleDb
' connection, and checks each image name with IsInsideFolder before copying the file. The editor
' tools take two steps: a toolbar handler first unchecks the other tool buttons, confirms that the
' current label (isignCol, isignRow) holds an item of its kind, and resets the shared edit index
' and check flag to -1. Later clicks on picbox1 then act on whatever item that index points at.
' Each picbox1 click that gets past the allowEvents check ends with ScreenUpdate.
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    '-------------------
    '--- shared variables for different routines

    '--------import product data routine------------------
    Private Sub tsbtnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnImport.Click
        Dim dsin As DataSet
        Dim dproducts As DataSet
        Dim strSQLIns As String
        Dim OleDbConnection1 As New OleDbConnection
        Dim connStr As String
        Dim cons, cons2 As Integer
        Dim strProductCMD, strProductVals, strProductRecs As String
        Dim strDeptCMD As String
        Dim strSrcImages, strDstImages As String
        Dim cntImported As Integer
        Dim productParams As List(Of Object)

        strProductCMD = ""
        strProductRecs = ""
        strProductVals = ""

        ofDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
        If ofDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Products and departments are both read from the same chosen file before the
            ' destination database is opened; the -1 is passed through to FetchProductData
            ' unchanged.
            dproducts = FetchProductData(-1, ofDlg.FileName)
            dsin = FetchDeptData(ofDlg.FileName)
            cntImported = 0
            'get source images directory
            strSrcImages = ofDlg.FileName
            ' Cuts the file name off the full path and keeps the folder with its trailing
            ' separator; for example "C:\export\data.mdb" minus "data.mdb" gives "C:\export\", and
            ' the next step turns it into "C:\export\bgimages\".
            strSrcImages = strSrcImages.Substring(0, strSrcImages.Length - ofDlg.SafeFileName.Length)

            strSrcImages = strSrcImages & "bgimages\"

            'open a new connection to the dest database
            connStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strfn _
            & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"


            ' The connection targets strfn, the program's current database, and is opened once and
            ' shared by every delete and insert until it is closed after the last product.
            OleDbConnection1.ConnectionString = connStr

            OleDbConnection1.Open()

            'get dest images directory
            strDstImages = Application.StartupPath & "\bgimages\"

            '----- import departments(first)

            For cons = 0 To dsin.Tables("departments").Rows.Count - 1
                ' Departments are imported before products. Each one is replaced by first deleting
                ' any row with the same indx and then inserting the source row, so a repeated
                ' import overwrites that department instead of adding a second row.
                strDeptCMD = "delete from departments where indx = ?"
                Dim sqlDeptDelete As New OleDbCommand(strDeptCMD, OleDbConnection1)
                ' OleDb binds "?" placeholders by position, so the parameter names are only labels
                ' and the order of the AddWithValue calls must follow the placeholders.
                sqlDeptDelete.Parameters.AddWithValue("@indx", dsin.Tables("departments").Rows(cons).Item("indx"))
                sqlDeptDelete.ExecuteNonQuery()

                strDeptCMD = "insert into departments (indx, deptname) values (?, ?)"

                Dim sqlDeptInsert As New OleDbCommand(strDeptCMD, OleDbConnection1)
                sqlDeptInsert.Parameters.AddWithValue("@indx", dsin.Tables("departments").Rows(cons).Item("indx"))
                sqlDeptInsert.Parameters.AddWithValue("@deptname", dsin.Tables("departments").Rows(cons).Item("deptname").ToString)
                sqlDeptInsert.ExecuteNonQuery()

            Next


            ' Builds the insert column list from every source column in table order; columns A, B,
            ' C give "A,B,C". The destination products table must therefore have columns with the
            ' same names.
            For cons = 0 To dproducts.Tables("products").Columns.Count - 1
                strProductRecs = strProductRecs & dproducts.Tables("products").Columns(cons).ColumnName
                If cons < dproducts.Tables("products").Columns.Count - 1 Then strProductRecs = strProductRecs & ","
            Next cons

            For cons2 = 0 To dproducts.Tables("products").Rows.Count - 1
                strProductVals = ""
                ' Placeholders and values are rebuilt for each row so that no values carry over
                ' from the previous product.
                productParams = New List(Of Object)
                ' Walks every column except the last, adding one "?" and one value per column in
                ' column order; the last column's value is supplied after the image copy. With
                ' four columns this loop yields "?,?,?," and the later "?" completes "?,?,?,?".
                For cons = 0 To dproducts.Tables("products").Columns.Count - 2
                    ' String columns are passed as text through ToString; other columns pass the
                    ' raw cell value so that the provider sees its original type.
                    If dproducts.Tables("products").Columns(cons).DataType Is Type.GetType("System.String") Then
                        strProductVals = strProductVals & "?"
                        productParams.Add(dproducts.Tables("products").Rows(cons2).Item(cons).ToString)
                    Else
                        strProductVals = strProductVals & "?"
                        productParams.Add(dproducts.Tables("products").Rows(cons2).Item(cons))
                    End If

                    ' Inside this loop cons stops at Count - 2, so the test always holds and every
                    ' placeholder gets a trailing comma, which the final "?" then completes.
                    If cons < dproducts.Tables("products").Columns.Count - 1 Then strProductVals = strProductVals & ","
                Next cons

                ' A row is imported only if its bgimage name resolves inside both the source and
                ' destination bgimages folders and the source file exists; otherwise a message is
                ' shown and neither the row nor the image is touched.
                If Not IsInsideFolder(strSrcImages, dproducts.Tables("products").Rows(cons2).Item("bgimage").ToString) _
                    OrElse Not IsInsideFolder(strDstImages, dproducts.Tables("products").Rows(cons2).Item("bgimage").ToString) _
                    OrElse My.Computer.FileSystem.FileExists(strSrcImages & dproducts.Tables("products").Rows(cons2).Item("bgimage").ToString) = False Then
                    MsgBox(strDstImages & dproducts.Tables("products").Rows(cons2).Item("bgimage").ToString & " does not exist! Record not copied.", MsgBoxStyle.OkOnly, "ERROR")
                Else
                    strProductCMD = "delete from products where product = ?"

                    ' The image is copied before the hash is taken, so md5sum reads the
                    ' destination copy.
                    FileCopy(strSrcImages & dproducts.Tables("products").Rows(cons2).Item("bgimage").ToString, strDstImages & dproducts.Tables("products").Rows(cons2).Item("bgimage").ToString)
                    strProductVals = strProductVals & "?"
                    ' The value for the last column is the md5sum of the copied image;
                    ' Application.StartupPath & "\bgimages\" names the same folder as
                    ' strDstImages.
                    productParams.Add(md5sum(Application.StartupPath & "\bgimages\" & dproducts.Tables("products").Rows(cons2).Item("bgimage").ToString))
                    strSQLIns = "insert into products (" & strProductRecs & ") values (" & strProductVals & ")"
                    ' The delete is keyed on the product column; the insert gets every collected
                    ' value, added in the same order as its placeholders.
                    Dim sqlProductDelete As New OleDbCommand(strProductCMD, OleDbConnection1)
                    sqlProductDelete.Parameters.AddWithValue("@product", dproducts.Tables("products").Rows(cons2).Item("product").ToString)
                    Dim sqlProductInsert As New OleDbCommand(strSQLIns, OleDbConnection1)
                    For Each productParam As Object In productParams
                        sqlProductInsert.Parameters.AddWithValue("?", productParam)
                    Next
                    ' The delete runs before the insert, so an existing product with the same key
                    ' is replaced rather than duplicated.
                    sqlProductDelete.ExecuteNonQuery()
                    sqlProductInsert.ExecuteNonQuery()
                    ' Only rows that reached the insert are counted; skipped rows leave the total
                    ' unchanged.
                    cntImported = cntImported + 1
                End If
            Next cons2

            OleDbConnection1.Close()
            MsgBox("Imported " & cntImported & " items!")

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when fileName, resolved against baseFolder, lies strictly below that
    ''' folder. GetFullPath collapses "." and "..", and Path.Combine returns a rooted fileName
    ''' unchanged, so names such as "..\x.bmp" or "C:\x.bmp" resolve outside the folder and give
    ''' False.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseFolder As String, ByVal fileName As String) As Boolean
        Try
            Dim basePath As String = System.IO.Path.GetFullPath(baseFolder)
            ' The trailing separator stops a plain prefix match from accepting a sibling folder;
            ' without it, base "C:\img" would match "C:\img2\a.bmp".
            If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then
                basePath = basePath & System.IO.Path.DirectorySeparatorChar
            End If
            Dim fullPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(basePath, fileName))
            ' The comparison ignores case, as Windows paths do. The length test rejects a name
            ' that resolves to the folder itself, such as ".".
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
        Catch ex As Exception
            ' Any exception raised while resolving the path, for example from invalid path
            ' characters, is treated as being outside the folder.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' All tool modes share this one click handler. The toolbar buttons uncheck each other, so
    ''' normally only one block below acts on a click. Each block acts only once its imgEdit,
    ''' rtfEdit or bcEdit index points at a highlighted item; a click before that does nothing.
    ''' </summary>
    Private Sub picbox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picbox1.MouseClick
        Dim op As Integer
        Dim x As Integer
        Dim bcDialog As dlgMkBarCode
        Dim xrtfDialog As RtfTextDialog
        Dim imgDialog As dlgImg
        '--- as the user interacts with the picture box, we need to keep the main
        ' window and slave window updated
        If allowEvents = False Then
            Exit Sub
        End If

        ' Moving takes two clicks. While imgEditChk is -1, the first click picks the highlighted
        ' image, sets the flag to -2 and shows RefreshPreviewBox at the image's size times
        ' scalefactor; the next click places the image.
        If tsbtnMoveImage.Checked And imgEdit <> -1 Then
            If imgEditChk = -1 Then
                imgEditChk = -2
                stlblStatus.Text = "now click where you want the top left corner of the image."
                RefreshPreviewBox.Width = imgBoxs(imgEdit).Width * scalefactor
                RefreshPreviewBox.Height = imgBoxs(imgEdit).Height * scalefactor
                RefreshPreviewBox.BackgroundImage = imgBoxs(imgEdit).Image
                RefreshPreviewBox.Visible = True
            Else
                RefreshPreviewBox.Visible = False
                ' Click coordinates are on the scaled picture box, and dividing by scalefactor
                ' turns them into label coordinates; with scalefactor 2, a click at (300, 120)
                ' puts the corner at (150, 60).
                imgBoxs(imgEdit).Left = e.X / scalefactor
                imgBoxs(imgEdit).Top = e.Y / scalefactor
                ' Unchecking the button ends the mode, so later clicks skip this block.
                tsbtnMoveImage.Checked = False
                stlblStatus.Text = ""
            End If
        End If

        If tsbtnEditImage.Checked = True And imgEdit <> -1 Then
            imgDialog = New dlgImg
            ' The dialog receives the image's current geometry as text, together with the label
            ' size from the current product row (productindex in dsproducts).
            imgDialog.tbImgTop.Text = imgBoxs(imgEdit).Top
            imgDialog.tbImgLeft.Text = imgBoxs(imgEdit).Left
            imgDialog.tbImgHeight.Text = imgBoxs(imgEdit).Height
            imgDialog.tbImgWidth.Text = imgBoxs(imgEdit).Width
            imgDialog.pbImg.BackgroundImage = imgBoxs(imgEdit).Image
            imgDialog.sngCardSizeHeight = dsproducts.Tables("products").Rows(productindex).Item("labelheight")
            imgDialog.sngCardSizeWidth = dsproducts.Tables("products").Rows(productindex).Item("labelwidth")

            op = imgDialog.ShowDialog()
            If op = Windows.Forms.DialogResult.OK Then
                ' On OK, the text box values are assigned back to the numeric properties. On
                ' Cancel nothing changes and the mode stays checked, so the next click reopens the
                ' dialog for the same image.
                imgBoxs(imgEdit).Image = imgDialog.pbImg.BackgroundImage
                imgBoxs(imgEdit).Top = imgDialog.tbImgTop.Text
                imgBoxs(imgEdit).Left = imgDialog.tbImgLeft.Text
                imgBoxs(imgEdit).Height = imgDialog.tbImgHeight.Text
                imgBoxs(imgEdit).Width = imgDialog.tbImgWidth.Text

                tsbtnEditImage.Checked = False
                ismodified = True
                stlblStatus.Text = ""
                RefreshPreviewBox.Visible = False
            End If
        End If


        If tsbtnEraseImage.Checked = True And imgEdit <> -1 Then
            If MsgBox("Are you sure you wish to delete this image?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                ' Deleting shifts every later entry down one slot and shrinks imgCnt. With imgCnt
                ' 4 and imgEdit 1, slots 1 and 2 take entries 2 and 3 and imgCnt becomes 3. The
                ' last slot keeps its old entry, but it now lies beyond the count.
                For x = 0 To imgCnt - 2
                    If x >= imgEdit Then
                        imgBoxs(x) = imgBoxs(x + 1)
                    End If
                Next
                imgCnt -= 1
                ismodified = True
            End If
            ' Erase mode ends whether or not the user confirmed the deletion.
            tsbtnEraseImage.CheckState = CheckState.Unchecked
            stlblStatus.Text = ""
            RefreshPreviewBox.Visible = False
        End If

        ' Text regions use the same two-click placement as images, driven by rtfEditChk and the
        ' rtfs array.
        If tsbtnMoveRtf.Checked And rtfEdit <> -1 Then
            If rtfEditChk = -1 Then

                rtfEditChk = -2
                stlblStatus.Text = "now click where you want the top left corner of the region."
                RefreshPreviewBox.Width = rtfs(rtfEdit).Width * scalefactor
                RefreshPreviewBox.Height = rtfs(rtfEdit).Height * scalefactor
                RefreshPreviewBox.BackgroundImage = rtfs(rtfEdit).Image
                RefreshPreviewBox.Visible = True
            Else

                RefreshPreviewBox.Visible = False
                rtfs(rtfEdit).Left = e.X / scalefactor
                rtfs(rtfEdit).Top = e.Y / scalefactor
                tsbtnMoveRtf.Checked = False
                stlblStatus.Text = ""
            End If
        End If

        ' Barcodes use the same two-click placement, driven by bcEditChk and the bcodes array.
        If tsbtnMoveBC.Checked And bcEdit <> -1 Then
            If bcEditChk = -1 Then
                bcEditChk = -2
                stlblStatus.Text = "now click where you want the top left corner of the barcode."
                RefreshPreviewBox.Width = bcodes(bcEdit).Width * scalefactor
                RefreshPreviewBox.Height = bcodes(bcEdit).Height * scalefactor
                RefreshPreviewBox.BackgroundImage = bcodes(bcEdit).Image
                RefreshPreviewBox.Visible = True
            Else
                RefreshPreviewBox.Visible = False
                bcodes(bcEdit).Left = e.X / scalefactor
                bcodes(bcEdit).Top = e.Y / scalefactor
                tsbtnMoveBC.Checked = False
                stlblStatus.Text = ""
            End If
        End If

        If tsbtnEditRtf.CheckState = CheckState.Checked And rtfEdit <> -1 Then
            xrtfDialog = New RtfTextDialog
            ' The text dialog receives grForm's horizontal DPI, the region's rtf, its size and
            ' position, the label size, and the path of ezprint.lex in the program folder.
            xrtfDialog.imgRes = grForm.DpiX
            xrtfDialog.fInitFlag = False
            xrtfDialog.rtf = rtfs(rtfEdit).rtf
            xrtfDialog.imgHeight = rtfs(rtfEdit).Height
            xrtfDialog.imgWidth = rtfs(rtfEdit).Width
            xrtfDialog.dictpath = Application.StartupPath & "\ezprint.lex"
            xrtfDialog.tbPosLeft.Text = rtfs(rtfEdit).Left
            xrtfDialog.tbPosTop.Text = rtfs(rtfEdit).Top
            xrtfDialog.tbSizeHeight.Text = rtfs(rtfEdit).Height
            xrtfDialog.tbSizeWidth.Text = rtfs(rtfEdit).Width
            xrtfDialog.sngCardSizeHeight = dsproducts.Tables("products").Rows(productindex).Item("labelheight")
            xrtfDialog.sngCardSizeWidth = dsproducts.Tables("products").Rows(productindex).Item("labelwidth")

            stlblStatus.Text = ""
            op = xrtfDialog.ShowDialog
            If op = Windows.Forms.DialogResult.OK Then
                rtfs(rtfEdit).rtf = xrtfDialog.rtf
                rtfs(rtfEdit).Left = xrtfDialog.tbPosLeft.Text
                rtfs(rtfEdit).Top = xrtfDialog.tbPosTop.Text
                rtfs(rtfEdit).Width = xrtfDialog.tbSizeWidth.Text
                rtfs(rtfEdit).Height = xrtfDialog.tbSizeHeight.Text
                ' On OK the region also takes the dialog's rendered rtfImage, so its picture
                ' matches the edited text.
                rtfs(rtfEdit).Image = xrtfDialog.rtfImage
                ismodified = True
                RefreshPreviewBox.Visible = False
            End If
            RefreshPreviewBox.Visible = False
            ' Unlike image editing, text-edit mode ends after a single dialog, whether it closed
            ' with OK or Cancel.
            tsbtnEditRtf.CheckState = CheckState.Unchecked
        End If

        If tsbtnEraseRtf.CheckState = CheckState.Checked And rtfEdit <> -1 Then
            If MsgBox("Are you sure you wish to delete this Text Region?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                ' Uses the same shift-down deletion as images, shrinking rtfCnt by one.
                For x = 0 To rtfCnt - 2
                    If x >= rtfEdit Then
                        rtfs(x) = rtfs(x + 1)
                    End If
                Next
                rtfCnt -= 1
                ismodified = True
            End If
            RefreshPreviewBox.Visible = False
            tsbtnEraseRtf.CheckState = CheckState.Unchecked
            stlblStatus.Text = ""
        End If
        If tsbtnEditBC.Checked And bcEdit <> -1 Then
            bcDialog = New dlgMkBarCode
            bcDialog.nudWidth.Value = bcodes(bcEdit).Width
            bcDialog.nudHeight.Value = bcodes(bcEdit).Height
            bcDialog.nudDPI.Value = bcodes(bcEdit).DPI
            bcDialog.chkLabel.Checked = bcodes(bcEdit).isLabeled
            bcDialog.tbValue.Text = bcodes(bcEdit).Value
            bcDialog.cbEncoding.SelectedIndex = bcodes(bcEdit).bcType
            ' The rotation combo index is twice the stored rotType, so rotType 1 shows as entry 2;
            ' reading it back halves the index, so entry 2 becomes 1.
            bcDialog.cbRotate.SelectedIndex = bcodes(bcEdit).rotType * 2
            bcDialog.cbAlign.SelectedIndex = bcodes(bcEdit).Align
            bcDialog.cbLabelLocation.SelectedIndex = bcodes(bcEdit).lblLoc


            op = bcDialog.ShowDialog()
            If op = Windows.Forms.DialogResult.OK Then
                RefreshPreviewBox.Visible = False
                bcodes(bcEdit).DPI = bcDialog.nudDPI.Value
                ' imgWidth and imgHeight record the pixel size of the dialog's rendered image,
                ' while Width and Height take the numeric box values, so the two pairs can differ.
                bcodes(bcEdit).Image = bcDialog.img
                bcodes(bcEdit).imgWidth = bcDialog.img.Width
                bcodes(bcEdit).imgHeight = bcDialog.img.Height
                bcodes(bcEdit).Width = bcDialog.nudWidth.Value
                bcodes(bcEdit).Height = bcDialog.nudHeight.Value
                bcodes(bcEdit).isLabeled = bcDialog.chkLabel.Checked
                bcodes(bcEdit).Value = bcDialog.tbValue.Text
                bcodes(bcEdit).bcType = bcDialog.cbEncoding.SelectedIndex
                bcodes(bcEdit).rotType = bcDialog.cbRotate.SelectedIndex / 2
                bcodes(bcEdit).Align = bcDialog.cbAlign.SelectedIndex
                bcodes(bcEdit).lblLoc = bcDialog.cbLabelLocation.SelectedIndex
                tsbtnEditBC.Checked = False
                ismodified = True
                stlblStatus.Text = ""
                RefreshPreviewBox.Visible = False
            End If
        End If

        ' Deleting a barcode uses the same shift-down as images; the mode ends whether or not the
        ' user confirmed.
        If tsbtnEraseBC.CheckState = CheckState.Checked And bcEdit <> -1 Then
            If MsgBox("Are you sure you wish to delete this barcode?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                For x = 0 To bcCnt - 2
                    If x >= bcEdit Then
                        bcodes(x) = bcodes(x + 1)

                    End If
                Next
                bcCnt -= 1
                ismodified = True
            End If
            tsbtnEraseBC.CheckState = CheckState.Unchecked
            RefreshPreviewBox.Visible = False
            stlblStatus.Text = ""
        End If

        ' ScreenUpdate runs after every click that passed the allowEvents check, whether or not
        ' any block acted.
        Call ScreenUpdate()

    End Sub

    ''' <summary>
    ''' Enters erase-image mode. It unchecks the other tools, requires at least one image on the
    ''' current label, and then resets imgEdit and imgEditChk so that picbox1_MouseClick waits for a
    ''' highlighted image.
    ''' </summary>
    Private Sub tsbtnEraseImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnEraseImage.Click
        Dim cons As Integer
        Dim ifound As Boolean
        If allowEvents = False Then
            ' Among these handlers, only this one and the barcode-move handler warn when no label
            ' is selected; the others exit silently.
            MsgBox("Please select Department/Sign", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        If tsbtnEraseImage.Checked Then
            ' Setting Checked in code raises CheckedChanged, not Click, so unchecking these
            ' buttons runs none of their Click handlers.
            tsbtnPlaceBC.Checked = False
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
            ' The count check comes before the per-label scan; when it fails, the button is
            ' unchecked again so that the mode never starts.
            If imgCnt = 0 Then
                MsgBox("No images to erase")
                tsbtnEraseImage.Checked = False
                Exit Sub
            End If
            ifound = False
            For cons = 0 To imgCnt - 1
                ' An image belongs to the current label when its col and row equal isignCol and
                ' isignRow. The loop continues after a match, so it only answers whether any such
                ' image exists.
                If imgBoxs(cons).col = isignCol And imgBoxs(cons).row = isignRow Then ifound = True
            Next cons
            If ifound = False Then
                tsbtnEraseImage.Checked = False
                MsgBox("no images to erase on this label")
                Exit Sub
            End If
            imgEditChk = -1
            imgEdit = -1
            stlblStatus.Text = "click when the image to be deleted is highlighted"
        Else
            ' Turning the mode off clears the status prompt and hides any move preview.
            stlblStatus.Text = ""
            RefreshPreviewBox.Visible = False
        End If
    End Sub

    Private Sub tsbtnEditImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnEditImage.Click
        Dim cons As Integer
        Dim ifound As Boolean
        If allowEvents = False Then
            Exit Sub
        End If

        ' Entering edit-image mode follows the same steps as erase: uncheck the other tools, check
        ' the total count, scan for an image on this label, then reset the edit index.
        If tsbtnEditImage.Checked = True Then
            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnMoveBC.Checked = False
            tsbtnEraseBC.Checked = False
            tsbtnRTF.Checked = False
            tsbtnEditRtf.Checked = False
            tsbtnMoveRtf.Checked = False
            tsbtnEraseRtf.Checked = False
            tsbtnImage.Checked = False
            tsbtnMoveImage.Checked = False
            tsbtnEraseImage.Checked = False

            If imgCnt = 0 Then
                MsgBox("No images to edit")
                tsbtnEditImage.Checked = False
                Exit Sub
            End If
            ifound = False
            For cons = 0 To imgCnt - 1
                If imgBoxs(cons).col = isignCol And imgBoxs(cons).row = isignRow Then ifound = True
            Next cons
            If ifound = False Then
                tsbtnEditImage.Checked = False
                MsgBox("no images to edit on this label")
                Exit Sub
            End If
            ' Resetting both values makes picbox1_MouseClick ignore clicks until an image is
            ' highlighted, so the dialog cannot open for a stale index.
            imgEditChk = -1
            imgEdit = -1
            stlblStatus.Text = "click when image to be edited is highlighted."
        Else
            stlblStatus.Text = ""
            RefreshPreviewBox.Visible = False
        End If

    End Sub

    Private Sub tsbtnMoveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnMoveImage.Click
        Dim cons As Integer
        Dim ifound As Boolean
        If allowEvents = False Then
            Exit Sub
        End If
        ' Entering move-image mode follows the same steps. Here imgEditChk = -1 makes the next
        ' effective click the pick step of the two-click move.
        If tsbtnMoveImage.Checked = True Then
            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnMoveBC.Checked = False
            tsbtnEraseBC.Checked = False
            tsbtnRTF.Checked = False
            tsbtnEditRtf.Checked = False
            tsbtnMoveRtf.Checked = False
            tsbtnEraseRtf.Checked = False
            tsbtnImage.Checked = False
            tsbtnEditImage.Checked = False
            tsbtnEraseImage.Checked = False
            If imgCnt = 0 Then
                MsgBox("No images to move")
                tsbtnMoveImage.Checked = False
                Exit Sub
            End If
            ifound = False
            For cons = 0 To imgCnt - 1
                If imgBoxs(cons).col = isignCol And imgBoxs(cons).row = isignRow Then ifound = True
            Next cons

            If ifound = False Then
                tsbtnMoveImage.Checked = False
                MsgBox("no images to move on this label")
                Exit Sub
            End If
            imgEditChk = -1
            imgEdit = -1
            stlblStatus.Text = "Click when the image to be moved is highlighted"
        Else
            stlblStatus.Text = ""
            RefreshPreviewBox.Visible = False
        End If

    End Sub

    Private Sub tsbtnImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnImage.Click
        ' With no label selected, the button is forced back to unchecked and any preview is
        ' hidden.
        If allowEvents = False Then
            RefreshPreviewBox.Visible = False
            tsbtnImage.CheckState = CheckState.Unchecked
            Exit Sub
        End If

        If tsbtnImage.Checked Then
            stlblStatus.Text = "Drag to select a rectangle for your image."

        Else
            stlblStatus.Text = ""
        End If

        ' Unlike the other tools, this handler runs no count check and unchecks the other buttons
        ' whether it is being turned on or off.
        tsbtnPlaceBC.Checked = False
        tsbtnEditBC.Checked = False
        tsbtnMoveBC.Checked = False
        tsbtnEraseBC.Checked = False
        tsbtnRTF.Checked = False
        tsbtnEditRtf.Checked = False
        tsbtnMoveRtf.Checked = False
        tsbtnEraseRtf.Checked = False

        tsbtnEditImage.Checked = False
        tsbtnMoveImage.Checked = False
        tsbtnEraseImage.Checked = False
        ' Clearing the preview's background removes any picture left over from an earlier move
        ' preview.
        RefreshPreviewBox.BackgroundImage = Nothing
        RefreshPreviewBox.Visible = False
    End Sub
    '------------rtf move------------------------------
    Private Sub tsbtnMoveRtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnMoveRtf.Click
        ' Enters text-move mode. It requires a text region in rtfs on the current label, and
        ' rtfEditChk = -1 makes the next effective click pick the region.
        Dim ifound As Boolean
        Dim cons As Integer
        If allowEvents = False Then
            Exit Sub
        End If
        If tsbtnMoveRtf.Checked Then
            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnMoveBC.Checked = False
            tsbtnEraseBC.Checked = False
            tsbtnRTF.Checked = False
            tsbtnEditRtf.Checked = False
            tsbtnEraseRtf.Checked = False
            tsbtnImage.Checked = False
            tsbtnEditImage.Checked = False
            tsbtnMoveImage.Checked = False
            tsbtnEraseImage.Checked = False

            If rtfCnt = 0 Then
                MsgBox("No items to move")
                tsbtnMoveRtf.Checked = False
                Exit Sub
            End If
            ifound = False
            For cons = 0 To rtfCnt - 1
                ' A text region matches the current label by its col and row, just as images do.
                If (rtfs(cons).col = isignCol And rtfs(cons).row = isignRow) Then ifound = True
            Next cons
            If ifound = False Then
                tsbtnMoveRtf.Checked = False
                MsgBox("there is no text to erase on this label")
                Exit Sub
            End If

            rtfEditChk = -1
            rtfEdit = -1
            stlblStatus.Text = "click when the text you wish to move is highlighted"

        Else
            stlblStatus.Text = ""
            RefreshPreviewBox.Visible = False
        End If
    End Sub


    '-----------bc edit-------------
    Private Sub tsbtnEditBC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnEditBC.Click
        ' Enters barcode-edit mode. bcEditChk is reset as well, although only the barcode move
        ' block reads it.
        Dim ifound As Boolean
        Dim cons As Integer
        If allowEvents = False Then
            Exit Sub
        End If
        If tsbtnEditBC.Checked Then
            tsbtnPlaceBC.Checked = False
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

            If bcCnt = 0 Then
                MsgBox("No barcodes to edit")
                tsbtnEditBC.Checked = False
                Exit Sub
            End If

            ifound = False
            For cons = 0 To bcCnt - 1
                ' A barcode belongs to the current label when its col and row equal isignCol and
                ' isignRow.
                If (bcodes(cons).col = isignCol And bcodes(cons).row = isignRow) Then ifound = True
            Next cons
            If ifound = False Then
                tsbtnEditBC.Checked = False
                MsgBox("no barcodes to edit on this label")
                Exit Sub
            End If

            bcEditChk = -1
            bcEdit = -1
            stlblStatus.Text = "click when the barcode to be edited is highlighted"
            ' The preview is also hidden on entry, so no earlier move preview stays visible over
            ' the label.
            RefreshPreviewBox.Visible = False
        Else
            stlblStatus.Text = ""
            RefreshPreviewBox.Visible = False
        End If
    End Sub

    '---------bc move-------------
    Private Sub tsbtnMoveBC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnMoveBC.Click
        ' Enters barcode-move mode. Unlike most entry handlers, it shows a message when no label
        ' is selected.
        Dim ifound As Boolean
        Dim cons As Integer
        If allowEvents = False Then
            MsgBox("Select a label first.")
            Exit Sub
        End If

        If tsbtnMoveBC.Checked Then
            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnEraseBC.Checked = False
            tsbtnRTF.Checked = False
            tsbtnEditRtf.Checked = False
            tsbtnMoveRtf.Checked = False
            tsbtnEraseRtf.Checked = False
            tsbtnImage.Checked = False
            tsbtnEditImage.Checked = False
            tsbtnMoveImage.Checked = False
            tsbtnEraseImage.Checked = False
            If bcCnt = 0 Then
                MsgBox("No barcodes to move")
                tsbtnMoveBC.Checked = False
                Exit Sub
            End If
            ifound = False
            For cons = 0 To bcCnt - 1
                If (bcodes(cons).col = isignCol And bcodes(cons).row = isignRow) Then ifound = True
            Next cons
            If ifound = False Then
                tsbtnMoveBC.Checked = False
                MsgBox("no barcodes to move on this label")
                Exit Sub
            End If
            stlblStatus.Text = "click when the barcode to be moved is highlighted"
            ' With bcEditChk at -1, the next click on a highlighted barcode shows its preview, and
            ' the click after that places it.
            bcEditChk = -1
            bcEdit = -1


        Else
            stlblStatus.Text = ""
            RefreshPreviewBox.Visible = False
        End If
    End Sub
End Class
