' Toolbar handlers for the main label editor. They load and save sign files, set up and run
' printing, move between the labels on a stock sheet, copy the current label onto every other
' label, search for a product, and switch the text-editing modes. The handlers share form-level
' state: the counts and arrays of barcodes, text regions and images (bcCnt/bcodes, rtfCnt/rtfs,
' imgCnt/imgBoxs), the current label position isignCol/isignRow, the selected product row
' productindex, and the allowEvents and ismodified flags. Most handlers end by calling
' ScreenUpdate so the display shows the changed state.
Imports BarcodeLib.Barcode
Imports BarcodeLib
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    Private Sub tsbtnOpenSign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnOpenSign.Click
        Dim intAns As MsgBoxResult
        Dim x As Integer

        ' intAns is only set when there is unsaved work, so the test below goes ahead when nothing
        ' is modified or when the user answers Yes.
        If ismodified = True Then
            intAns = MsgBox("Warning: your work is not saved, load saved sign anyway?", MsgBoxStyle.YesNo)
        End If

        If ismodified = False Or intAns = MsgBoxResult.Yes Then

            ofDlg.Filter = "ezprint files (*.sp)|*.sp"
            ofDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & "ezprint"

            If ofDlg.ShowDialog() = DialogResult.OK Then

                sFileName = ofDlg.FileName
                Me.Text = sFileName

                ' Loading a file always returns the view to the first label, at column 1 and row
                ' 1.
                isignCol = 1
                isignRow = 1

                Dim fstrm As New FileStream(ofDlg.FileName, FileMode.Open)
                Dim brdr As New BinaryReader(fstrm)

                ' The reads below must follow the exact order in which tsbtnSaveSign_Click writes.
                ' That order is: department, template, the three counts, then the barcode, text
                ' and image records.
                Dim deptName As String = brdr.ReadString

                ' The department is matched by its display text. The loop does not stop early, so
                ' the last match wins, and the selection stays as it was if nothing matches.
                For x = 0 To tscbDepts.Items.Count - 1
                    If deptName = tscbDepts.Items(x).ToString Then
                        tscbDepts.SelectedIndex = x
                    End If
                Next

                tscbTemplates.Text = brdr.ReadString

                Dim fileBcCnt As Integer = brdr.ReadInt32
                Dim fileRtfCnt As Integer = brdr.ReadInt32
                Dim fileImgCnt As Integer = brdr.ReadInt32

                ' The counts are checked against the sizes of the form's arrays before any record
                ' is read, so a damaged or foreign file cannot index past them. On this path the
                ' counters, ismodified and the screen are left untouched.
                If fileBcCnt < 0 OrElse fileBcCnt > bcodes.Length OrElse _
                   fileRtfCnt < 0 OrElse fileRtfCnt > rtfs.Length OrElse _
                   fileImgCnt < 0 OrElse fileImgCnt > imgBoxs.Length Then
                    brdr.Close()
                    MsgBox("This file is not a valid ezprint file")
                    Exit Sub
                End If

                bcCnt = fileBcCnt
                rtfCnt = fileRtfCnt
                imgCnt = fileImgCnt

                ' Each barcode record holds 17 fields in a fixed order, then an Int64 length, the
                ' PNG bytes, and a trailing Int32 DPI.
                For x = 0 To bcCnt - 1

                    bcodes(x).Align = brdr.ReadInt32

                    bcodes(x).bcType = brdr.ReadInt32

                    bcodes(x).col = brdr.ReadInt16

                    bcodes(x).FontName = brdr.ReadString

                    bcodes(x).FontSize = brdr.ReadSingle

                    bcodes(x).FontStyle = brdr.ReadInt32

                    bcodes(x).Height = brdr.ReadSingle

                    bcodes(x).imgHeight = brdr.ReadInt32

                    bcodes(x).imgWidth = brdr.ReadInt32

                    bcodes(x).isLabeled = brdr.ReadBoolean


                    bcodes(x).lblLoc = brdr.ReadInt32

                    bcodes(x).rotType = brdr.ReadInt32

                    bcodes(x).row = brdr.ReadInt16

                    bcodes(x).Value = brdr.ReadString

                    bcodes(x).Width = brdr.ReadSingle

                    bcodes(x).Left = brdr.ReadSingle

                    bcodes(x).Top = brdr.ReadSingle


                    Dim imglen As Int64 = brdr.ReadInt64
                    ' The PNG block length must fit in the bytes left in the file. For example,
                    ' with 500 bytes left, a length of 800 is rejected before ReadBytes runs.
                    If imglen < 0 OrElse imglen > fstrm.Length - fstrm.Position Then
                        brdr.Close()
                        Throw New InvalidDataException("Image data length is out of range.")
                    End If

                    Dim mstm As New System.IO.MemoryStream
                    ' The bytes are copied into a fresh MemoryStream and rewound to offset 0,
                    ' because Image.FromStream decodes from the stream's current position.
                    Dim acbuf As Byte() = brdr.ReadBytes(imglen)
                    Call mstm.Write(acbuf, 0, imglen)
                    Call mstm.Seek(0, SeekOrigin.Begin)

                    bcodes(x).Image = Image.FromStream(mstm)

                    ' DPI is read after the image bytes because save writes it after the PNG
                    ' block. Only barcodes carry a DPI; text and image records do not. mstm stays
                    ' open: GDI+ reads the image from its stream for as long as the image lives.
                    bcodes(x).DPI = brdr.ReadInt32

                Next

                ' Text records have no DPI field, so the next record starts right after the PNG
                ' block.
                For x = 0 To rtfCnt - 1

                    rtfs(x).col = brdr.ReadInt16

                    rtfs(x).Height = brdr.ReadSingle

                    rtfs(x).row = brdr.ReadInt16


                    rtfs(x).Width = brdr.ReadSingle


                    rtfs(x).Left = brdr.ReadSingle


                    rtfs(x).Top = brdr.ReadSingle

                    rtfs(x).rtf = brdr.ReadString

                    Dim imglen As Int64 = brdr.ReadInt64
                    If imglen < 0 OrElse imglen > fstrm.Length - fstrm.Position Then
                        brdr.Close()
                        Throw New InvalidDataException("Image data length is out of range.")
                    End If

                    Dim mstm As New System.IO.MemoryStream
                    Dim acbuf As Byte() = brdr.ReadBytes(imglen)
                    Call mstm.Write(acbuf, 0, imglen)
                    Call mstm.Seek(0, SeekOrigin.Begin)

                    rtfs(x).Image = Image.FromStream(mstm)

                Next

                ' The image record field order (col, Height, Left, row, Top, Width) differs from
                ' the text record order. It has to match the save loop for images exactly.
                For x = 0 To imgCnt - 1


                    imgBoxs(x).col = brdr.ReadInt16
                    imgBoxs(x).Height = brdr.ReadSingle

                    imgBoxs(x).Left = brdr.ReadSingle
                    imgBoxs(x).row = brdr.ReadInt16
                    imgBoxs(x).Top = brdr.ReadSingle

                    imgBoxs(x).Width = brdr.ReadSingle
                    'memory stream

                    Dim imglen As Int64 = brdr.ReadInt64
                    If imglen < 0 OrElse imglen > fstrm.Length - fstrm.Position Then
                        brdr.Close()
                        Throw New InvalidDataException("Image data length is out of range.")
                    End If

                    Dim mstm As New System.IO.MemoryStream
                    Dim acbuf As Byte() = brdr.ReadBytes(imglen)
                    Call mstm.Write(acbuf, 0, imglen)
                    Call mstm.Seek(0, SeekOrigin.Begin)

                    imgBoxs(x).Image = Image.FromStream(mstm)
                Next

                brdr.Close()
                ' The loaded sign now matches the file on disk, so it counts as unsaved only after
                ' a later edit.
                ismodified = False

            Else
                Exit Sub
            End If

        End If

        ScreenUpdate()
    End Sub

    Private Sub tsbtnSaveSign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnSaveSign.Click
        Dim x As Integer

        ' allowEvents is False until a department and sign are chosen, and saving needs a template
        ' name and stock layout.
        If allowEvents = False Then
            MsgBox("You must open or select a label before attmpting to save your work")
            Exit Sub
        End If

        sfDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & "ezprint"
        sfDlg.Filter = "ezprint files (*.sp)|*.sp"


        ' A sign that was never saved or opened offers the template name as its file name.
        ' Otherwise the dialog suggests the current file.
        If sFileName.Length = 0 Then
            sfDlg.FileName = tscbTemplates.Text
        Else
            sfDlg.FileName = sFileName
        End If

        If sfDlg.ShowDialog = DialogResult.OK Then

            If FileIO.FileSystem.FileExists(sfDlg.FileName) Then
                ' The old file is deleted because the FileStream below uses FileMode.CreateNew,
                ' which throws if the file already exists.
                Kill(sfDlg.FileName)
            End If

            sFileName = sfDlg.FileName
            Me.Text = sFileName

            ' Every Write below has a matching Read in tsbtnOpenSign_Click. BinaryWriter picks its
            ' encoding from each field's declared type, so col and row must stay Int16 to match
            ' ReadInt16, and FontSize, Height, Width, Left and Top must stay Single.
            Dim fstrm As New FileStream(sfDlg.FileName, FileMode.CreateNew)
            Dim bwrtr As New BinaryWriter(fstrm)

            bwrtr.Write(tscbDepts.Text)
            bwrtr.Write(tscbTemplates.Text)

            bwrtr.Write(bcCnt)
            bwrtr.Write(rtfCnt)
            bwrtr.Write(imgCnt)

            'save barcodes
            For x = 0 To bcCnt - 1

                bwrtr.Write(bcodes(x).Align)
                bwrtr.Write(bcodes(x).bcType)
                bwrtr.Write(bcodes(x).col)
                bwrtr.Write(bcodes(x).FontName)
                bwrtr.Write(bcodes(x).FontSize)
                bwrtr.Write(bcodes(x).FontStyle)
                bwrtr.Write(bcodes(x).Height)
                bwrtr.Write(bcodes(x).imgHeight)
                bwrtr.Write(bcodes(x).imgWidth)
                bwrtr.Write(bcodes(x).isLabeled)
                bwrtr.Write(bcodes(x).lblLoc)
                bwrtr.Write(bcodes(x).rotType)
                bwrtr.Write(bcodes(x).row)
                bwrtr.Write(bcodes(x).Value)
                bwrtr.Write(bcodes(x).Width)
                bwrtr.Write(bcodes(x).Left)
                bwrtr.Write(bcodes(x).Top)

                Dim mstream As New MemoryStream

                bcodes(x).Image.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)

                ' MemoryStream.Length is an Int64, which matches the ReadInt64 on load. It goes
                ' before the bytes so the reader knows how much to take.
                bwrtr.Write(mstream.Length)

                mstream.Seek(0, SeekOrigin.Begin)


                ' WriteTo copies the whole buffer regardless of the stream's position. The data
                ' goes to the BaseStream past the BinaryWriter, so the length written above must
                ' be exact.
                mstream.WriteTo(bwrtr.BaseStream)

                ' For barcodes only, DPI follows the image bytes. This matches the read order on
                ' load.
                bwrtr.Write(bcodes(x).DPI)

                'close stream
                mstream.Close()


            Next

            ''save rtfs
            For x = 0 To rtfCnt - 1
                bwrtr.Write(rtfs(x).col)
                bwrtr.Write(rtfs(x).Height)
                bwrtr.Write(rtfs(x).row)
                bwrtr.Write(rtfs(x).Width)

                bwrtr.Write(rtfs(x).Left)
                bwrtr.Write(rtfs(x).Top)
                bwrtr.Write(rtfs(x).rtf)


                Dim mstream As New MemoryStream

                rtfs(x).Image.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)

                bwrtr.Write(mstream.Length)

                mstream.Seek(0, SeekOrigin.Begin)


                mstream.WriteTo(bwrtr.BaseStream)

                'close stream
                mstream.Close()

            Next

            ''save images
            For x = 0 To imgCnt - 1
                bwrtr.Write(imgBoxs(x).col)
                bwrtr.Write(imgBoxs(x).Height)
                bwrtr.Write(imgBoxs(x).Left)
                bwrtr.Write(imgBoxs(x).row)
                bwrtr.Write(imgBoxs(x).Top)
                bwrtr.Write(imgBoxs(x).Width)


                Dim mstream As New MemoryStream

                imgBoxs(x).Image.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)

                bwrtr.Write(mstream.Length)

                mstream.Seek(0, SeekOrigin.Begin)


                mstream.WriteTo(bwrtr.BaseStream)

                'close stream
                mstream.Close()

            Next
            ' Closing the writer also closes the FileStream and flushes all records to disk.
            bwrtr.Close()
            ismodified = False

            ScreenUpdate()
        End If

    End Sub

    Private Sub tsbtnPrSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnPrSet.Click
        If allowEvents = True Then
            ' flagCalibrate stays True only while the calibration dialog and the printer setup
            ' that follows are running.
            flagCalibrate = True

            ' The calibration dialog gets the stock width, height and orientation from the
            ' currently selected product row.
            dlgCalib.sngSzx = dsproducts.Tables("products").Rows(productindex).Item("stockwidth")
            dlgCalib.sngSzy = dsproducts.Tables("products").Rows(productindex).Item("stockheight")
            dlgCalib.blandscape = dsproducts.Tables("products").Rows(productindex).Item("landscape")
            dlgCalib.ShowDialog()
            ' initvars1 and setupPrinter run after the dialog closes, so printer settings are
            ' rebuilt with whatever the calibration changed.
            initvars1(False)
            setupPrinter()

            flagCalibrate = False
        Else
            MsgBox("please select a stock of the size you wish to calibrate before selecting this function")
        End If

        ScreenUpdate()
    End Sub

    Private Sub tsbtnPgSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnPgSetup.Click
        If allowEvents = True Then
            setupPrinter()


            ' The margins are stored under the application's name in section "Main" before the
            ' dialog opens. They are stored again after it closes, so the last values shown are
            ' kept even if the dialog is cancelled.
            SaveSetting(Application.ProductName, "Main", "Margins.Left", pgSett.Margins.Left)
            SaveSetting(Application.ProductName, "Main", "Margins.Right", pgSett.Margins.Right)
            SaveSetting(Application.ProductName, "Main", "Margins.Top", pgSett.Margins.Top)
            SaveSetting(Application.ProductName, "Main", "Margins.Bottom", pgSett.Margins.Bottom)

            ' Orientation always comes from the product row, which overrides any landscape setting
            ' left over from earlier.
            pgSett.Landscape = dsproducts.Tables("products").Rows(productindex).Item("landscape")

            psDlg.PrinterSettings = prntSett
            psDlg.PageSettings = pgSett

            psDlg.ShowDialog()
            ' The dialog's settings objects are copied back into prntSett and pgSett whether the
            ' user pressed OK or Cancel.
            prntSett = psDlg.PrinterSettings
            pgSett = psDlg.PageSettings


            SaveSetting(Application.ProductName, "Main", "Margins.Left", pgSett.Margins.Left)
            SaveSetting(Application.ProductName, "Main", "Margins.Right", pgSett.Margins.Right)
            SaveSetting(Application.ProductName, "Main", "Margins.Top", pgSett.Margins.Top)
            SaveSetting(Application.ProductName, "Main", "Margins.Bottom", pgSett.Margins.Bottom)
        Else

            MsgBox("Please select Department/Sign before selecting Page Setup", MsgBoxStyle.OkOnly, "Error")

        End If
    End Sub

    Private Sub tsPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsPrintPreview.Click
        If allowEvents = False Then
            MsgBox("Please select a sign before trying to preview its' print")
            Exit Sub
        End If

        If allowEvents = True Then

            ' flagPrntPreview is True only while the preview dialog is open. It is cleared
            ' together with flagCalibrate afterwards.
            flagPrntPreview = True

            setupPrinter()

            ' The preview puts its own print controller on prntDoc; the next print gets the old one back.
            Dim keptController As Printing.PrintController = prntDoc.PrintController
            ppDlg.WindowState = FormWindowState.Maximized
            ppDlg.ShowDialog()
            prntDoc.PrintController = keptController

            ScreenUpdate()

            flagPrntPreview = False
            flagCalibrate = False

        End If
    End Sub


    Private Sub tsbtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnPrint.Click
        If allowEvents = False Then
            MsgBox("Please select a sign before trying to print")
            Exit Sub
        End If

        If allowEvents = True Then


            setupPrinter()

            ' Calibration offsets are stored per stock size in a settings section named from width
            ' and height. For example, stock 4 wide and 6 high reads section "4x6". If nothing is
            ' stored, both offsets are 0.
            Dim stCalOrg As String = dsproducts.Tables("products").Rows(productindex).Item("stockwidth") & "x" & CStr(dsproducts.Tables("products").Rows(productindex).Item("stockheight"))

            If dsproducts.Tables("products").Rows(productindex).Item("landscape") Then
                dxcal = GetSetting(Application.ProductName, stCalOrg, "dxcal", "0.0")
                dycal = GetSetting(Application.ProductName, stCalOrg, "dycal", "0.0")
            Else
                dxcal = GetSetting(Application.ProductName, stCalOrg, "dxcal", "0.0")
                dycal = GetSetting(Application.ProductName, stCalOrg, "dycal", "0.0")

            End If

            Dim intAnswer As DialogResult

            prntDlg.PrinterSettings = prntSett
            prntDlg.UseEXDialog = True
            intAnswer = prntDlg.ShowDialog
            ' The chosen printer settings are copied to prntDoc before the result is checked.
            ' prntDoc.Print runs only when the dialog returns OK.
            prntDoc.PrinterSettings = prntDlg.PrinterSettings

            If prntDlg.PrintToFile = True Then
                prntDoc.PrinterSettings.PrintToFile = True

            End If

            If intAnswer = DialogResult.OK Then
                prntDoc.Print()
            End If

            ScreenUpdate()
        End If
    End Sub

    Private Sub tsbtnCopyAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnCopyAll.Click
        Dim x As Integer
        Dim cy As Int16, cx As Int16

        ' A stock with a single label (1 row, 1 column) has no other labels to copy onto.
        If (CInt(dsproducts.Tables("products").Rows(productindex).Item("labelrows")) = 1 And CInt(dsproducts.Tables("products").Rows(productindex).Item("labelcols")) = 1) Then
            MsgBox("this is the only label on this stock")
            Exit Sub
        End If

        Dim intAnswer As MsgBoxResult = MsgBox("Are you sure you want to copy over all other labels?", MsgBoxStyle.YesNo, "Warning!")

        If intAnswer = MsgBoxResult.No Then
            Exit Sub
        Else
            ' First, every image not on the current label is erased. After an erase, x is lowered
            ' so the next pass tests the same index again.
            For x = 0 To imgCnt - 1

                ' The For bound was fixed when the loop started, so this check ends the loop once
                ' imgCnt has fallen to x or below.
                If x >= imgCnt Then
                    Exit For
                End If
                If imgBoxs(x).col <> isignCol Or imgBoxs(x).row <> isignRow Then
                    eraseoneIMG(x)
                    x = x - 1
                End If

            Next

            ' tmpCnt holds the number of images on the current label, because imgCnt grows while
            ' the copies are appended. For example, with 2 images on label (1,1) of a 2-row by
            ' 3-column stock, the 5 other labels get 2 copies each, and imgCnt ends at 2 + 5 × 2 =
            ' 12.
            Dim tmpCnt As Integer = imgCnt


            For cy = 1 To dsproducts.Tables("products").Rows(productindex).Item("labelrows")
                For cx = 1 To dsproducts.Tables("products").Rows(productindex).Item("labelcols")
                    ' Every grid position except the current label receives a copy of each of the
                    ' tmpCnt source items, with only row and col changed.
                    If cy <> isignRow Or cx <> isignCol Then

                        For x = 0 To tmpCnt - 1
                            imgBoxs(imgCnt) = imgBoxs(x)
                            imgBoxs(imgCnt).row = cy
                            imgBoxs(imgCnt).col = cx

                            imgCnt += 1

                        Next


                    End If

                Next
            Next

            ' Barcodes go through the same erase-then-replicate steps as images, using bcCnt as
            ' the running end of the array.
            For x = 0 To bcCnt - 1
                If x >= bcCnt Then
                    Exit For
                End If
                If bcodes(x).col <> isignCol Or bcodes(x).row <> isignRow Then
                    eraseoneBC(x)
                    x = x - 1
                End If
            Next

            tmpCnt = bcCnt

            For cy = 1 To dsproducts.Tables("products").Rows(productindex).Item("labelrows")
                For cx = 1 To dsproducts.Tables("products").Rows(productindex).Item("labelcols")
                    If cy <> isignRow Or cx <> isignCol Then
                        For x = 0 To tmpCnt - 1

                            bcodes(bcCnt) = bcodes(x)
                            bcodes(bcCnt).Image = bcodes(x).Image

                            bcodes(bcCnt).row = cy
                            bcodes(bcCnt).col = cx
                            bcCnt += 1


                        Next
                    End If

                Next
            Next


            ' Text regions repeat the same steps. The handler does not call ScreenUpdate or set
            ' ismodified afterwards.
            For x = 0 To rtfCnt - 1


                If x >= rtfCnt Then
                    Exit For
                End If

                If rtfs(x).col <> isignCol Or rtfs(x).row <> isignRow Then
                    eraseoneRTF(x)
                    x = x - 1
                End If
            Next


            tmpCnt = rtfCnt

            For cy = 1 To dsproducts.Tables("products").Rows(productindex).Item("labelrows")
                For cx = 1 To dsproducts.Tables("products").Rows(productindex).Item("labelcols")
                    If cy <> isignRow Or cx <> isignCol Then
                        For x = 0 To tmpCnt - 1

                            rtfs(rtfCnt) = rtfs(x)
                            rtfs(rtfCnt).Image = rtfs(x).Image

                            rtfs(rtfCnt).row = cy
                            rtfs(rtfCnt).col = cx
                            rtfCnt += 1
                        Next

                    End If

                Next
            Next


        End If

    End Sub

    Private Sub tsbtnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnNext.Click

        If allowEvents = True Then
            ' Moving to another label turns off every place, edit, move and erase mode, so no
            ' action carries over to the new label.
            RefreshPreviewBox.Visible = False

            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnMoveBC.Checked = False
            tsbtnEraseBC.Checked = False

            ' RTF modes flags off
            tsbtnRTF.Checked = False
            tsbtnEditRtf.Checked = False
            tsbtnMoveRtf.Checked = False
            tsbtnEraseRtf.Checked = False

            'image modes flags off
            tsbtnImage.Checked = False
            tsbtnEditImage.Checked = False
            tsbtnMoveImage.Checked = False
            tsbtnEraseImage.Checked = False

            ' Labels are stepped through row by row. For example, on a 3-column stock, label (2,1)
            ' goes to (3,1), and (3,1) wraps to (1,2). On the last column of the last row, nothing
            ' changes.
            If isignCol < CInt(dsproducts.Tables("products").Rows(productindex).Item("labelcols")) Then
                isignCol += 1
            ElseIf isignCol = CInt(dsproducts.Tables("products").Rows(productindex).Item("labelcols")) And isignRow < CShort(dsproducts.Tables("products").Rows(productindex).Item("labelrows")) Then
                isignCol = 1
                isignRow += 1
            End If

            ScreenUpdate()

        Else

            MsgBox("Please select Department/Label before selecting Next/Previous", MsgBoxStyle.OkOnly, "Error")

        End If

    End Sub

    Private Sub tsbtnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnPrev.Click

        If allowEvents = True Then

            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnMoveBC.Checked = False
            tsbtnEraseBC.Checked = False

            ' RTF modes flags off
            tsbtnRTF.Checked = False
            tsbtnEditRtf.Checked = False
            tsbtnMoveRtf.Checked = False
            tsbtnEraseRtf.Checked = False

            'image modes flags off
            tsbtnImage.Checked = False
            tsbtnEditImage.Checked = False
            tsbtnMoveImage.Checked = False
            tsbtnEraseImage.Checked = False

            ' This is the reverse of Next. Column 1 of row 2 goes to the last column of row 1, and
            ' label (1,1) stays where it is.
            If isignCol > 1 Then
                isignCol -= 1
            ElseIf isignCol = 1 And isignRow > 1 Then
                isignCol = dsproducts.Tables("products").Rows(productindex).Item("labelcols")
                isignRow -= 1
            End If

            ScreenUpdate()

        Else

            MsgBox("Please select Department/Sign before selecting Next/Previous sign", MsgBoxStyle.OkOnly, "Error")

        End If

    End Sub

    Private Sub tsbtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnExit.Click
        If ismodified = True Then
            ' End stops the program at once and does not raise the form's closing events.
            ' Answering No just returns to the editor.
            Select Case MsgBox("Warning: your work is not saved. Exit anyway?", MsgBoxStyle.YesNo)
                Case MsgBoxResult.Yes
                    End
                Case Else

            End Select
        Else
            End

        End If

    End Sub

    Private Sub tsbtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnHelp.Click
        Dim fpath As String = Application.StartupPath & "\ezprint.chm"
        'start the compiled help file
        Help.ShowHelp(Me, "file://" & fpath)

    End Sub

    Private Sub tstbSrch_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tstbSrch.KeyPress
        Dim searchStatement As String

        ' The search runs only when Enter is pressed. Other keys reach the text box unchanged.
        If e.KeyChar = ChrW(Keys.Enter) Then


            ' Single quotes in the search text are doubled so they stay inside the SQL string
            ' literal. The % wildcards on both sides match the text anywhere in the product name.
            searchStatement = "Select * from products where product like '%" & tstbSrch.Text.Replace("'", "''") & "%'"
            ' allowEvents stays False while the department and template are set from the search
            ' result. It is set back to True after both are set, or at once when nothing matches.
            allowEvents = False

            dsSrch = FetchSearchData(searchStatement, strfn)

            If dsSrch.Tables("products").Rows.Count = 0 Then
                MsgBox("no such card")
                allowEvents = True
                Exit Sub
            End If

            Dim x As Int32

            For x = 0 To tscbDepts.Items.Count - 1
                ' deptindx is indexed in step with tscbDepts.Items, so a match on the department
                ' value from the first result row selects that combo entry.
                If deptindx(x) = dsSrch.Tables("products").Rows(0).Item("department") Then
                    tscbDepts.SelectedIndex = x
                    Exit For
                End If
            Next


            ' Only the first result row is used, even when several products match.
            tscbTemplates.Text = dsSrch.Tables("products").Rows(0).Item("product")

            allowEvents = True
        End If


    End Sub

    Private Sub tsbtnEraseRtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnEraseRtf.Click


        If allowEvents = True Then
            ' The handler reads Checked after the click has already toggled it. Checked means
            ' erase mode is being turned on, and every other mode button is cleared.
            If tsbtnEraseRtf.Checked Then
                tsbtnPlaceBC.Checked = False
                tsbtnEditBC.Checked = False
                tsbtnMoveBC.Checked = False
                tsbtnEraseBC.Checked = False

                ' RTF modes flags off
                tsbtnRTF.Checked = False
                tsbtnEditRtf.Checked = False
                tsbtnMoveRtf.Checked = False

                'image modes flags off
                tsbtnImage.Checked = False
                tsbtnEditImage.Checked = False
                tsbtnMoveImage.Checked = False
                tsbtnEraseImage.Checked = False

                ' Erase mode is refused and unchecked when there is no text at all, or when no
                ' text region sits on the current label.
                If rtfCnt = 0 Then
                    MsgBox("No text to Erase")
                    tsbtnEraseRtf.Checked = False
                    Exit Sub
                Else


                    Dim rtfchk As Boolean = False
                    Dim x As Int32

                    For x = 0 To rtfCnt - 1
                        If rtfs(x).col = isignCol And rtfs(x).row = isignRow Then
                            rtfchk = True
                        End If
                    Next

                    If rtfchk = False Then
                        tsbtnEraseRtf.Checked = False
                        MsgBox("there is nothing to erase on this label")
                        Exit Sub

                    End If

                    stlblStatus.Text = "click when the text to be erased is highlighted"

                    ' The two selection indexes are reset to -1 each time the mode is entered, so
                    ' a region chosen earlier does not carry over.
                    rtfEditChk = -1
                    rtfEdit = -1
                End If

            Else
                ' Leaving erase mode clears the prompt and shows RefreshPreviewBox again.
                stlblStatus.Text = ""
                RefreshPreviewBox.Visible = True

            End If

        Else
            MsgBox("Please select Department/Sign before deleting a Text Region", MsgBoxStyle.OkOnly, "Error")
        End If

    End Sub

    Sub Wait(ByVal seconds As Single)
        Dim StartTime As DateTime = Now.AddSeconds(seconds)
        ' Only the seconds field of the clock is compared, and events keep being pumped while
        ' waiting. For example, Wait(2) called at 10:00:58.7 targets second 0 and returns when Now
        ' reaches 10:01:00, about 1.3 seconds later.
        Do While Now.Second <> StartTime.Second
            Application.DoEvents()
        Loop
    End Sub

    Private Sub tsbtnRTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnRTF.Click

        If allowEvents = True Then
            ' The status prompt follows the button's new checked state. The other mode buttons are
            ' cleared either way, but tsbtnRTF itself is left as the click set it.
            If tsbtnRTF.Checked Then
                stlblStatus.Text = "drag to select a region to edit"
            Else
                stlblStatus.Text = ""
            End If


            tsbtnPlaceBC.Checked = False
            tsbtnEditBC.Checked = False
            tsbtnMoveBC.Checked = False
            tsbtnEraseBC.Checked = False

            ' RTF modes flags off

            tsbtnEditRtf.Checked = False
            tsbtnMoveRtf.Checked = False
            tsbtnEraseRtf.Checked = False

            'image modes flags off
            tsbtnImage.Checked = False
            tsbtnEditImage.Checked = False
            tsbtnMoveImage.Checked = False
            tsbtnEraseImage.Checked = False

            ' Setting the stored drag start point back to 0 means a new region selection begins
            ' from scratch.
            x1tmpRTF = 0
            y1tmpRTF = 0
            RefreshPreviewBox.Visible = False
            RefreshPreviewBox.BackgroundImage = Nothing
        Else
            RefreshPreviewBox.Visible = False
        End If

    End Sub

    Private Sub tmrMisc_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMisc.Tick
        ' The timer switches itself off on its first tick, so each time it is enabled it fires
        ' only once.
        tmrMisc.Enabled = False
    End Sub

    Private Sub tsbtnEditRtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnEditRtf.Click


        If allowEvents = True Then
            If tsbtnEditRtf.Checked = True Then

                tsbtnPlaceBC.Checked = False
                tsbtnEditBC.Checked = False
                tsbtnMoveBC.Checked = False
                tsbtnEraseBC.Checked = False

                ' RTF modes flags off
                tsbtnRTF.Checked = False
                tsbtnMoveRtf.Checked = False
                tsbtnEraseRtf.Checked = False

                'image modes flags off
                tsbtnImage.Checked = False
                tsbtnEditImage.Checked = False
                tsbtnMoveImage.Checked = False
                tsbtnEraseImage.Checked = False

                ' As with erase mode, edit mode is refused when no text region exists, or when
                ' none is on the current label. The button is unchecked again in both cases.
                If rtfCnt = 0 Then
                    MsgBox("No items to edit")
                    tsbtnEditRtf.Checked = False
                    Exit Sub
                Else

                    Dim rtfchk As Boolean = False
                    Dim x As Int32

                    For x = 0 To rtfCnt - 1
                        If rtfs(x).col = isignCol And rtfs(x).row = isignRow Then
                            rtfchk = True

                        End If
                    Next

                    If rtfchk = False Then
                        tsbtnEditRtf.Checked = False
                        MsgBox("there is nothing to edit on this label")
                        Exit Sub

                    End If

                    stlblStatus.Text = "click when the text you wish to edit is highlighted."
                    RefreshPreviewBox.Visible = False
                    ' Both selection indexes start at -1 each time edit mode is entered, the same
                    ' as in erase mode.
                    rtfEditChk = -1
                    rtfEdit = -1
                End If

            Else
                stlblStatus.Text = ""
                RefreshPreviewBox.Visible = False

            End If


        End If
    End Sub
End Class
