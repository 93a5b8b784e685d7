' Lets the user place, pick, move, edit and erase barcodes, rich-text regions and images on the
' label preview picbox1, working in picbox1 pixels and storing items in label units by dividing by
' scalefactor. A new item is placed by dragging: MouseDown records the first corner,
' picbox1_MoveAt stretches the RefreshPreviewBox overlay as a rubber band, and MouseUp turns the
' rectangle into a new slot and opens the matching dialog. For existing items, picbox1_MoveAt
' highlights the nearest item on the current isignRow/isignCol into imgEdit, bcEdit or rtfEdit,
' and picbox1_ClickAt then applies whichever toolbar mode is armed. The overlay forwards its own
' mouse events to these two methods after converting the coordinates. The item arrays, counts,
' selection indexes, the -2 carry flags and the x1tmp anchors are shared by all of them.
Option Explicit On

Imports System.Drawing.Imaging
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a click on the preview, with x and y in picbox1 pixels. Every armed mode with a
    ''' highlighted item is handled in turn, and the display is redrawn once at the end.
    ''' </summary>
    Private Sub picbox1_ClickAt(x As Integer, y As Integer)
        ' When allowEvents is False the click is ignored entirely, and ScreenUpdate is not called
        ' either.
        If allowEvents Then

            ' imgEdit stays -1 until picbox1_MoveAt has highlighted an image, so a click before
            ' any hover does nothing in this mode.
            If tsbtnMoveImage.Checked And imgEdit <> -1 Then
                ' Moving takes two clicks. The first click takes the item that picbox1_MoveAt
                ' already chose as nearest and sets the flag to -2. That stops the selection from
                ' changing and makes the preview follow the cursor. The second click drops the item
                ' at the cursor.
                If imgEditChk = -1 Then
                    imgEditChk = -2
                    stlblStatus.Text = "now click where you want the top left corner of the image."
                    ' The overlay is resized from label units back to pixels and shows the item's
                    ' image, so the carried copy matches the item on screen; for example, a width
                    ' of 40 with scalefactor 3 gives 120 pixels.
                    RefreshPreviewBox.Width = imgBoxs(imgEdit).Width * scalefactor
                    RefreshPreviewBox.Height = imgBoxs(imgEdit).Height * scalefactor
                    RefreshPreviewBox.BackgroundImage = imgBoxs(imgEdit).Image
                    RefreshPreviewBox.Visible = True
                Else
                    RefreshPreviewBox.Visible = False
                    ' Dividing by scalefactor turns the click from picbox1 pixels into label
                    ' units, so the clicked point becomes the new top-left corner. For example,
                    ' (90, 60) with scalefactor 3 gives Left 30 and Top 20.
                    imgBoxs(imgEdit).Left = x / scalefactor
                    imgBoxs(imgEdit).Top = y / scalefactor
                    tsbtnMoveImage.Checked = False
                    stlblStatus.Text = ""
                End If
            End If
            If tsbtnEditImage.Checked And imgEdit <> -1 Then
                ' The text boxes are filled from the numeric fields and read back by implicit
                ' conversion, so on OK their text must convert to the field types. On Cancel
                ' nothing is written and the edit mode stays armed.
                Dim EditImg As New dlgImg()
                EditImg.tbImgTop.Text = imgBoxs(imgEdit).Top
                EditImg.tbImgLeft.Text = imgBoxs(imgEdit).Left
                EditImg.tbImgHeight.Text = imgBoxs(imgEdit).Height
                EditImg.tbImgWidth.Text = imgBoxs(imgEdit).Width
                EditImg.pbImg.BackgroundImage = imgBoxs(imgEdit).Image
                ' Both dialogs receive the label size of the current product, taken from row
                ' productindex of the products table.
                EditImg.sngCardSizeHeight = dsproducts.Tables("products").Rows(productindex).Item("labelheight")
                EditImg.sngCardSizeWidth = dsproducts.Tables("products").Rows(productindex).Item("labelwidth")
                If EditImg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    imgBoxs(imgEdit).Image = EditImg.pbImg.BackgroundImage
                    imgBoxs(imgEdit).Top = EditImg.tbImgTop.Text
                    imgBoxs(imgEdit).Left = EditImg.tbImgLeft.Text
                    imgBoxs(imgEdit).Height = EditImg.tbImgHeight.Text
                    imgBoxs(imgEdit).Width = EditImg.tbImgWidth.Text
                    tsbtnEditImage.Checked = False
                    ismodified = True
                    stlblStatus.Text = ""
                    RefreshPreviewBox.Visible = False
                End If
            End If
            If tsbtnEraseImage.Checked And imgEdit <> -1 Then
                If MsgBox("Are you sure you wish to delete this image?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Items after the erased one shift down by one place before the count drops.
                    ' For example, with imgCnt 4 and imgEdit 1, slot 1 takes slot 2 and slot 2
                    ' takes slot 3, which leaves imgCnt at 3.
                    For i = 0 To imgCnt - 2
                        If i >= imgEdit Then
                            imgBoxs(i) = imgBoxs(i + 1)
                        End If
                    Next i
                    imgCnt -= 1
                    ismodified = True
                End If
                ' The erase toggle is cleared whether or not the user confirms, so every erase
                ' needs the button pressed again.
                tsbtnEraseImage.CheckState = CheckState.Unchecked
                stlblStatus.Text = ""
                RefreshPreviewBox.Visible = False
            End If
            ' Text regions use the same two-click carry as images, with rtfEditChk as the flag.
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
                    rtfs(rtfEdit).Left = x / scalefactor
                    rtfs(rtfEdit).Top = y / scalefactor
                    tsbtnMoveRtf.Checked = False
                    stlblStatus.Text = ""
                End If
            End If
            ' Barcodes use the same two-click carry, with bcEditChk as the flag.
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
                    bcodes(bcEdit).Left = x / scalefactor
                    bcodes(bcEdit).Top = y / scalefactor
                    tsbtnMoveBC.Checked = False
                    stlblStatus.Text = ""
                End If
            End If
            If tsbtnEditRtf.CheckState = CheckState.Checked And rtfEdit <> -1 Then
                Dim goEdit As New RtfTextDialog()
                ' The dialog gets the form's horizontal DPI and a lexicon path beside the
                ' executable. On OK its rendered rtfImage replaces the stored image, so the
                ' preview shows the new text without another render here.
                goEdit.imgRes = grForm.DpiX
                goEdit.fInitFlag = False
                goEdit.rtf = rtfs(rtfEdit).rtf
                goEdit.imgHeight = rtfs(rtfEdit).Height
                goEdit.imgWidth = rtfs(rtfEdit).Width
                goEdit.dictpath = Application.StartupPath & "\ezprint.lex"
                goEdit.tbPosLeft.Text = rtfs(rtfEdit).Left
                goEdit.tbPosTop.Text = rtfs(rtfEdit).Top
                goEdit.tbSizeHeight.Text = rtfs(rtfEdit).Height
                goEdit.tbSizeWidth.Text = rtfs(rtfEdit).Width
                goEdit.sngCardSizeHeight = dsproducts.Tables("products").Rows(productindex).Item("labelheight")
                goEdit.sngCardSizeWidth = dsproducts.Tables("products").Rows(productindex).Item("labelwidth")
                stlblStatus.Text = ""
                If goEdit.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    rtfs(rtfEdit).rtf = goEdit.rtf
                    rtfs(rtfEdit).Left = goEdit.tbPosLeft.Text
                    rtfs(rtfEdit).Top = goEdit.tbPosTop.Text
                    rtfs(rtfEdit).Width = goEdit.tbSizeWidth.Text
                    rtfs(rtfEdit).Height = goEdit.tbSizeHeight.Text
                    rtfs(rtfEdit).Image = goEdit.rtfImage
                    ismodified = True
                    RefreshPreviewBox.Visible = False
                End If
                RefreshPreviewBox.Visible = False
                ' Unlike image and barcode editing, this mode is cleared even when the dialog is
                ' cancelled.
                tsbtnEditRtf.CheckState = CheckState.Unchecked
            End If
            If tsbtnEraseRtf.CheckState = CheckState.Checked And rtfEdit <> -1 Then
                If MsgBox("Are you sure you wish to delete this Text Region?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' The same shift-down removal is used as for images, applied to rtfs and
                    ' rtfCnt.
                    For i = 0 To rtfCnt - 2
                        If i >= rtfEdit Then
                            rtfs(i) = rtfs(i + 1)
                        End If
                    Next i
                    rtfCnt -= 1
                    ismodified = True
                End If
                RefreshPreviewBox.Visible = False
                tsbtnEraseRtf.CheckState = CheckState.Unchecked
                stlblStatus.Text = ""
            End If
            If tsbtnEditBC.Checked And bcEdit <> -1 Then
                Dim dlgBC As New dlgMkBarCode()
                dlgBC.nudWidth.Value = bcodes(bcEdit).Width
                dlgBC.nudHeight.Value = bcodes(bcEdit).Height
                dlgBC.nudDPI.Value = bcodes(bcEdit).DPI
                dlgBC.chkLabel.Checked = bcodes(bcEdit).isLabeled
                dlgBC.tbValue.Text = bcodes(bcEdit).Value
                ' An entry is picked when its text equals bcType's name. Since the edit writes
                ' SelectedIndex back into bcType, entry i must be named after bcType value i for
                ' the same entry to show next time.
                For i = 0 To dlgBC.cbEncoding.Items.Count - 1
                    If dlgBC.cbEncoding.Items(i) = bcodes(bcEdit).bcType.ToString Then
                        dlgBC.cbEncoding.SelectedIndex = i
                        dlgBC.cbEncoding.Text = dlgBC.cbEncoding.Items(i)
                    End If
                Next i
                ' rotType is kept as half the rotate combo position. It is written out doubled
                ' here and read back as SelectedIndex / 2, so index 4 is stored as 2.
                dlgBC.cbRotate.SelectedValue = bcodes(bcEdit).rotType * 2
                dlgBC.cbAlign.SelectedValue = bcodes(bcEdit).Align
                dlgBC.cbLabelLocation.SelectedValue = bcodes(bcEdit).lblLoc
                If dlgBC.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    RefreshPreviewBox.Visible = False
                    bcodes(bcEdit).Image = dlgBC.img
                    bcodes(bcEdit).DPI = dlgBC.nudDPI.Value
                    bcodes(bcEdit).Width = dlgBC.nudWidth.Value
                    bcodes(bcEdit).Height = dlgBC.nudHeight.Value
                    bcodes(bcEdit).isLabeled = dlgBC.chkLabel.Checked
                    bcodes(bcEdit).Value = dlgBC.tbValue.Text
                    ' Encoding, alignment and label location are stored as plain combo indexes, so
                    ' the order of each combo's items defines the stored values.
                    bcodes(bcEdit).bcType = dlgBC.cbEncoding.SelectedIndex
                    bcodes(bcEdit).rotType = CInt(dlgBC.cbRotate.SelectedIndex / 2)
                    bcodes(bcEdit).Align = dlgBC.cbAlign.SelectedIndex
                    bcodes(bcEdit).lblLoc = dlgBC.cbLabelLocation.SelectedIndex
                    tsbtnEditBC.Checked = False
                    ismodified = True
                    stlblStatus.Text = ""
                    RefreshPreviewBox.Visible = False
                End If
            End If
            If tsbtnEraseBC.CheckState = CheckState.Checked And bcEdit <> -1 Then
                If MsgBox("Are you sure you wish to delete this barcode?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' The same shift-down removal is used for barcodes, applied to bcodes and
                    ' bcCnt.
                    For i = 0 To bcCnt - 2
                        If i >= bcEdit Then
                            bcodes(i) = bcodes(i + 1)
                        End If
                    Next i
                    bcCnt -= 1
                    ismodified = True
                End If
                tsbtnEraseBC.CheckState = CheckState.Unchecked
                RefreshPreviewBox.Visible = False
                stlblStatus.Text = ""
            End If
            ' One redraw covers every change made above, including when no mode acted.
            ScreenUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Records the first corner of the rectangle for whichever placement tool is armed. An anchor
    ''' of 0 means no corner has been taken yet, so a second MouseDown before MouseUp does not move
    ''' the anchor. The overlay's position adds picbox1's offset to move from picbox1 coordinates to
    ''' form coordinates.
    ''' </summary>
    Private Sub picbox1_MouseDown(sender As Object, e As MouseEventArgs) Handles picbox1.MouseDown

        If tsbtnPlaceBC.CheckState = CheckState.Checked Then
            If x1tmpBC = 0 Then
                x1tmpBC = e.X
                y1tmpBC = e.Y
                stlblStatus.Text = "click the bottom right corner of the region to be edited."
                RefreshPreviewBox.Visible = True
                RefreshPreviewBox.Left = e.X + picbox1.Left
                RefreshPreviewBox.Top = e.Y + picbox1.Top
            End If
        End If
        If tsbtnRTF.CheckState = CheckState.Checked Then
            If x1tmpRTF = 0 Then
                x1tmpRTF = e.X
                y1tmpRTF = e.Y
                stlblStatus.Text = "click the bottom right corner of the region to be edited."
                RefreshPreviewBox.Visible = True
                RefreshPreviewBox.Left = e.X + picbox1.Left
                RefreshPreviewBox.Top = e.Y + picbox1.Top
            End If
        End If

        If tsbtnImage.CheckState = CheckState.Checked Then
            If x1tmpImage = 0 Then
                x1tmpImage = e.X
                y1tmpImage = e.Y
                stlblStatus.Text = "click the bottom right corner of the region to be edited."
                RefreshPreviewBox.Visible = True
                RefreshPreviewBox.Left = e.X + picbox1.Left
                RefreshPreviewBox.Top = e.Y + picbox1.Top
            End If
        End If
    End Sub

    Private Sub picbox1_MouseUp(sender As Object, e As MouseEventArgs) Handles picbox1.MouseUp
        ' Finishes a rectangle drag for the armed placement tool and opens the dialog that creates
        ' the item.
        If tsbtnPlaceBC.CheckState = CheckState.Checked Then
            RefreshPreviewBox.Visible = False
            If x1tmpBC <> 0 Then
                stlblStatus.Text = ""
                ' The new barcode is built in slot bcCnt, one past the last item, and tagged with
                ' the current row and column. picbox1_MoveAt only finds items whose row and column
                ' match.
                bcodes(bcCnt).row = isignRow
                bcodes(bcCnt).col = isignCol
                ' The two corners are sorted so that Left/Top take the smaller value and
                ' Width/Height the difference. For example, a drag from (200, 160) up to (80, 60)
                ' with scalefactor 4 gives Left 20, Width 30, Top 15 and Height 25.
                If x1tmpBC > e.X Then
                    bcodes(bcCnt).Left = e.X / scalefactor
                    bcodes(bcCnt).Width = (x1tmpBC - e.X) / scalefactor
                Else
                    bcodes(bcCnt).Left = x1tmpBC / scalefactor
                    bcodes(bcCnt).Width = (e.X - x1tmpBC) / scalefactor
                End If
                If y1tmpBC > e.Y Then
                    bcodes(bcCnt).Top = e.Y / scalefactor
                    bcodes(bcCnt).Height = (y1tmpBC - e.Y) / scalefactor
                Else
                    bcodes(bcCnt).Top = y1tmpBC / scalefactor
                    bcodes(bcCnt).Height = (e.Y - y1tmpBC) / scalefactor
                End If
                ' Resetting the anchors to 0 lets the next MouseDown start a new rectangle.
                x1tmpBC = 0
                y1tmpBC = 0
                Dim BarCodeDlg As New dlgMkBarCode()
                ' The dialog opens with fixed combo positions preset and the dragged width and
                ' height in its number boxes.
                BarCodeDlg.cbAlign.SelectedIndex = 0
                BarCodeDlg.cbEncoding.SelectedIndex = 1
                BarCodeDlg.cbLabelLocation.SelectedIndex = 4
                BarCodeDlg.cbRotate.SelectedIndex = 1
                BarCodeDlg.nudWidth.Value = bcodes(bcCnt).Width
                BarCodeDlg.nudHeight.Value = bcodes(bcCnt).Height
                If BarCodeDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' Unlike the edit path, which copies combo indexes, a new barcode takes its
                    ' settings from the dialog's barc object. It also takes the font and the
                    ' rendered image.
                    bcodes(bcCnt).Align = CInt(BarCodeDlg.barc.Alignment)
                    bcodes(bcCnt).bcType = BarCodeDlg.barc.EncodedType
                    bcodes(bcCnt).Width = BarCodeDlg.nudWidth.Value
                    bcodes(bcCnt).Height = BarCodeDlg.nudHeight.Value
                    bcodes(bcCnt).imgWidth = BarCodeDlg.barc.Width
                    bcodes(bcCnt).imgHeight = BarCodeDlg.barc.Height
                    bcodes(bcCnt).isLabeled = BarCodeDlg.barc.IncludeLabel
                    bcodes(bcCnt).lblLoc = CInt(BarCodeDlg.barc.LabelPosition)
                    bcodes(bcCnt).rotType = BarCodeDlg.barc.RotateFlipType
                    bcodes(bcCnt).Value = BarCodeDlg.barc.RawData
                    bcodes(bcCnt).FontName = BarCodeDlg.barc.LabelFont.Name
                    bcodes(bcCnt).FontSize = BarCodeDlg.barc.LabelFont.Size
                    bcodes(bcCnt).FontStyle = BarCodeDlg.barc.LabelFont.Style
                    bcodes(bcCnt).Image = BarCodeDlg.img
                    bcodes(bcCnt).DPI = BarCodeDlg.nudDPI.Value
                    RefreshPreviewBox.Visible = False
                    tsbtnPlaceBC.Checked = False
                    ' The count grows only on OK, which commits the slot. On Cancel the slot's
                    ' position is zeroed and the same slot is filled again by the next placement.
                    bcCnt += 1
                    ScreenUpdate()
                    ismodified = True
                Else
                    bcodes(bcCnt).Left = 0
                    bcodes(bcCnt).Top = 0
                    tsbtnPlaceBC.Checked = False
                End If
            End If
        End If

        If tsbtnRTF.CheckState = CheckState.Checked Then
            RefreshPreviewBox.Visible = False
            If x1tmpRTF <> 0 Then
                stlblStatus.Text = ""
                ' The same corner sorting and slot rules are applied to a new text region in
                ' rtfs(rtfCnt).
                rtfs(rtfCnt).row = isignRow
                rtfs(rtfCnt).col = isignCol
                If x1tmpRTF > e.X Then
                    rtfs(rtfCnt).Left = e.X / scalefactor
                    rtfs(rtfCnt).Width = (x1tmpRTF - e.X) / scalefactor
                Else
                    rtfs(rtfCnt).Left = x1tmpRTF / scalefactor
                    rtfs(rtfCnt).Width = (e.X - x1tmpRTF) / scalefactor
                End If
                If y1tmpRTF > e.Y Then
                    rtfs(rtfCnt).Top = e.Y / scalefactor
                    rtfs(rtfCnt).Height = (y1tmpRTF - e.Y) / scalefactor
                Else
                    rtfs(rtfCnt).Top = y1tmpRTF / scalefactor
                    rtfs(rtfCnt).Height = (e.Y - y1tmpRTF) / scalefactor
                End If
                x1tmpRTF = 0
                y1tmpRTF = 0

                Dim rtfDlg As New RtfTextDialog()
                rtfDlg.imgHeight = rtfs(rtfCnt).Height
                rtfDlg.imgWidth = rtfs(rtfCnt).Width
                ' Rather than doing the whole STR thing, just did it this way to save time.
                rtfDlg.tbSizeHeight.Text = rtfs(rtfCnt).Height
                rtfDlg.tbSizeWidth.Text = rtfs(rtfCnt).Width
                rtfDlg.tbPosLeft.Text = rtfs(rtfCnt).Left
                rtfDlg.tbPosTop.Text = rtfs(rtfCnt).Top
                rtfDlg.imgRes = grForm.DpiX
                rtfDlg.dictpath = Application.StartupPath & "\ezprint.lex"
                rtfDlg.sngCardSizeHeight = dsproducts.Tables("products").Rows(productindex).Item("labelheight")
                rtfDlg.sngCardSizeWidth = dsproducts.Tables("products").Rows(productindex).Item("labelwidth")
                ' On OK the sizes and position typed in the dialog replace the dragged rectangle.
                If rtfDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ismodified = True
                    rtfs(rtfCnt).Height = rtfDlg.tbSizeHeight.Text
                    rtfs(rtfCnt).Width = rtfDlg.tbSizeWidth.Text
                    rtfs(rtfCnt).Left = rtfDlg.tbPosLeft.Text
                    rtfs(rtfCnt).Top = rtfDlg.tbPosTop.Text
                    rtfs(rtfCnt).rtf = rtfDlg.rtf
                    rtfs(rtfCnt).col = isignCol
                    rtfs(rtfCnt).row = isignRow
                    rtfs(rtfCnt).Image = rtfDlg.rtfImage
                    rtfCnt += 1
                    tsbtnRTF.CheckState = CheckState.Unchecked
                    ScreenUpdate()
                Else
                    rtfs(rtfCnt).Left = 0
                    rtfs(rtfCnt).Top = 0
                    tsbtnRTF.Checked = False

                End If
            End If
        End If
        ' The same corner sorting and slot rules are applied to a new image in imgBoxs(imgCnt).
        If tsbtnImage.CheckState = CheckState.Checked Then
            RefreshPreviewBox.Visible = False
            stlblStatus.Text = ""
            imgBoxs(imgCnt).row = isignRow
            imgBoxs(imgCnt).col = isignCol
            If x1tmpImage > e.X Then
                imgBoxs(imgCnt).Left = e.X / scalefactor
                imgBoxs(imgCnt).Width = (x1tmpImage - e.X) / scalefactor
            Else
                imgBoxs(imgCnt).Left = x1tmpImage / scalefactor
                imgBoxs(imgCnt).Width = (e.X - x1tmpImage) / scalefactor
            End If
            If y1tmpImage > e.Y Then
                imgBoxs(imgCnt).Top = e.Y / scalefactor
                imgBoxs(imgCnt).Height = (y1tmpImage - e.Y) / scalefactor
            Else
                imgBoxs(imgCnt).Top = y1tmpImage / scalefactor
                imgBoxs(imgCnt).Height = (e.Y - y1tmpImage) / scalefactor
            End If
            x1tmpImage = 0
            y1tmpImage = 0

            Dim imgDlg As New dlgImg()
            ' Rather than doing the whole STR thing, just did it this way to save time.
            imgDlg.tbImgTop.Text = imgBoxs(imgCnt).Top
            imgDlg.tbImgLeft.Text = imgBoxs(imgCnt).Left
            imgDlg.tbImgHeight.Text = imgBoxs(imgCnt).Height
            imgDlg.tbImgWidth.Text = imgBoxs(imgCnt).Width
            imgDlg.sngCardSizeHeight = dsproducts.Tables("products").Rows(productindex).Item("labelheight")
            imgDlg.sngCardSizeWidth = dsproducts.Tables("products").Rows(productindex).Item("labelwidth")
            If imgDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ismodified = True
                imgBoxs(imgCnt).Height = imgDlg.tbImgHeight.Text
                imgBoxs(imgCnt).Width = imgDlg.tbImgWidth.Text
                imgBoxs(imgCnt).Top = imgDlg.tbImgTop.Text
                imgBoxs(imgCnt).Left = imgDlg.tbImgLeft.Text
                imgBoxs(imgCnt).Image = imgDlg.pbImg.BackgroundImage

                ' The image tool is unchecked only on OK. After a Cancel it stays armed, and the
                ' next drag reuses the same slot.
                imgCnt += 1
                tsbtnImage.CheckState = CheckState.Unchecked
            Else
                imgBoxs(imgCnt).Left = 0
                imgBoxs(imgCnt).Top = 0

            End If
            ' The preview is redrawn whether the dialog was accepted or cancelled.
            ScreenUpdate()
        End If
    End Sub
    Private Sub RefreshPreviewBox_MouseMove(sender As Object, e As MouseEventArgs) Handles RefreshPreviewBox.MouseMove
        ' Coordinates inside the overlay are shifted into picbox1 coordinates. For example, a
        ' point at (5, 5) in an overlay at Left 120, with picbox1.Left at 20, becomes x = 105.
        picbox1_MoveAt(e.X + RefreshPreviewBox.Left - picbox1.Left, e.Y + RefreshPreviewBox.Top - picbox1.Top)
        picbox1.Focus()
    End Sub
    Private Sub RefreshPreviewBox_MouseClick(sender As Object, e As MouseEventArgs) Handles RefreshPreviewBox.MouseClick
        ' Clicks that land on the overlay are forwarded the same way, so a carried item can be
        ' dropped while the cursor is over its own preview.
        picbox1_ClickAt(e.X + RefreshPreviewBox.Left - picbox1.Left, e.Y + RefreshPreviewBox.Top - picbox1.Top)
        picbox1.Focus()
    End Sub
    ''' <summary>
    ''' Handles pointer movement in picbox1 pixels. It updates the coordinate readout, finds the
    ''' nearest item for each armed edit mode, stretches the rubber band during placement and drags
    ''' the overlay while an item is carried.
    ''' </summary>
    Private Sub picbox1_MoveAt(x As Integer, y As Integer)
        '' added in allowevents flag.  It is possible that during a minor change, the eventhandlers slip up.
        If allowEvents Then

            ' The readout shows label units to two decimals; for example, x 250 with scalefactor 4
            ' reads 62.50.
            stlblone.Text = Format(x / scalefactor, "0.00") & "," & Format(y / scalefactor, "0.00")
            ' These keep the latest cursor position in picbox1 pixels.
            x2tmpRTF = x
            y2tmpRTF = y
            If tbtest.Visible Then
                ' tbtest follows the cursor only while it would still fit inside picbox1's right
                ' and bottom edges. Otherwise it stays where it was.
                If x + picbox1.Left + tbtest.Width < picbox1.Right Then
                    tbtest.Left = x + picbox1.Left
                End If
                If y + picbox1.Top + tbtest.Height < picbox1.Bottom Then
                    tbtest.Top = y + picbox1.Top
                End If
            End If
            ' Use Loops to find Objects near the cursor
            If tsbtnEraseImage.Checked Or tsbtnEditImage.Checked Or tsbtnMoveImage.Checked Then
                Dim tmpEdit As Integer = -1
                nearestDist = 100
                For i = 0 To imgCnt - 1
                    ' Only items on the current row and column are candidates.
                    If imgBoxs(i).col = isignCol And imgBoxs(i).row = isignRow Then
                        ' Squared distance from the cursor to the item's top-left corner, in label
                        ' units. nearestDist holds the best distance so far and starts at
                        ' 100, so only corners closer than 10 units qualify. For example, a cursor
                        ' at (12, 5) and a corner at (6, 13) give 36 + 64 = 100, which is not
                        ' below 100, so that item is not picked.
                        itemDist = ((x / scalefactor - imgBoxs(i).Left) ^ 2) + ((y / scalefactor - imgBoxs(i).Top) ^ 2)
                        If itemDist < nearestDist Then
                            tmpEdit = i
                            nearestDist = itemDist
                        End If
                    End If
                Next i
                ' While imgEditChk is -2 an image is being carried to a new spot, so the selection
                ' is frozen here. That way the second click in picbox1_ClickAt places the same item
                ' that the first click picked up. With no item in range the last highlighted one
                ' stays highlighted.
                If tmpEdit <> -1 And tmpEdit <> imgEdit And imgEditChk <> -2 Then
                    imgEdit = tmpEdit
                    picbox1.Refresh()
                    RefreshPreviewBox.BackgroundImage = imgBoxs(imgEdit).Image
                    RefreshPreviewBox.Invalidate()
                    ' The overlay is laid over the highlighted item by scaling label units with
                    ' _effectiveDpi. For example, a Left of 1.5 at 100 gives 150 pixels right of
                    ' picbox1's left edge.
                    RefreshPreviewBox.Left = picbox1.Left + CInt(imgBoxs(imgEdit).Left * _effectiveDpi)
                    RefreshPreviewBox.Top = (picbox1.Top + CInt(imgBoxs(imgEdit).Top * _effectiveDpi))
                    RefreshPreviewBox.Width = imgBoxs(imgEdit).Width * _effectiveDpi
                    RefreshPreviewBox.Height = imgBoxs(imgEdit).Height * _effectiveDpi
                    RefreshPreviewBox.Visible = True
                    ' Redraws happen only when the highlight changes, not on every movement.
                    ScreenUpdate()
                End If
            End If

            If tsbtnEraseBC.Checked Or tsbtnEditBC.Checked Or tsbtnMoveBC.Checked Then
                Dim tmpEdit As Integer = -1
                ' Barcodes use the same 100 threshold on squared distance to the top-left corner
                ' as images.
                nearestDist = 100
                For i = 0 To bcCnt - 1
                    If bcodes(i).col = isignCol And bcodes(i).row = isignRow Then
                        itemDist = ((x / scalefactor - bcodes(i).Left) ^ 2) + ((y / scalefactor - bcodes(i).Top) ^ 2)
                        If itemDist < nearestDist Then
                            tmpEdit = i
                            nearestDist = itemDist
                        End If
                    End If
                Next i
                If tmpEdit <> -1 And tmpEdit <> bcEdit And bcEditChk <> -2 Then
                    bcEdit = tmpEdit
                    picbox1.Refresh()
                    RefreshPreviewBox.BackgroundImage = bcodes(tmpEdit).Image
                    RefreshPreviewBox.Invalidate()
                    RefreshPreviewBox.Left = picbox1.Left + CInt(bcodes(bcEdit).Left * _effectiveDpi)
                    RefreshPreviewBox.Top = (picbox1.Top + CInt(bcodes(bcEdit).Top * _effectiveDpi))
                    RefreshPreviewBox.Width = bcodes(bcEdit).Width * _effectiveDpi
                    RefreshPreviewBox.Height = bcodes(bcEdit).Height * _effectiveDpi
                    RefreshPreviewBox.Visible = True
                    ScreenUpdate()
                End If
            End If
            If tsbtnEraseRtf.Checked Or tsbtnEditRtf.Checked Or tsbtnMoveRtf.Checked Then
                Dim tmpEdit As Integer = -1
                ' Text regions use the same threshold and the same freeze while rtfEditChk is -2.
                nearestDist = 100
                For i = 0 To rtfCnt - 1
                    If rtfs(i).col = isignCol And rtfs(i).row = isignRow Then
                        itemDist = ((x / scalefactor - rtfs(i).Left) ^ 2) + ((y / scalefactor - rtfs(i).Top) ^ 2)
                        If itemDist < nearestDist Then
                            tmpEdit = i
                            nearestDist = itemDist
                        End If
                    End If
                Next i

                If tmpEdit <> -1 And tmpEdit <> rtfEdit And rtfEditChk <> -2 Then
                    rtfEdit = tmpEdit
                    RefreshPreviewBox.BackgroundImage = rtfs(tmpEdit).Image
                    RefreshPreviewBox.Invalidate()
                    RefreshPreviewBox.Left = picbox1.Left + CInt(rtfs(rtfEdit).Left * _effectiveDpi)
                    RefreshPreviewBox.Top = (picbox1.Top + CInt(rtfs(rtfEdit).Top * _effectiveDpi))
                    RefreshPreviewBox.Width = rtfs(rtfEdit).Width * _effectiveDpi
                    RefreshPreviewBox.Height = rtfs(rtfEdit).Height * _effectiveDpi
                    RefreshPreviewBox.Visible = True
                    ScreenUpdate()
                End If
            End If
            ' The rubber band grows from its anchored corner to the cursor. For example, with an
            ' anchor at e.X 50 and picbox1.Left 10 the overlay's Left is 60, so a cursor at x 130
            ' gives width 130 - 60 + 10 = 80.
            If (tsbtnRTF.Checked And x1tmpRTF <> 0) Then
                RefreshPreviewBox.Width = x - RefreshPreviewBox.Left + picbox1.Left
                RefreshPreviewBox.Height = y - RefreshPreviewBox.Top + picbox1.Top
            End If
            If (tsbtnImage.Checked And x1tmpImage <> 0) Then
                RefreshPreviewBox.Width = x - RefreshPreviewBox.Left + picbox1.Left
                RefreshPreviewBox.Height = y - RefreshPreviewBox.Top + picbox1.Top
            End If
            If (tsbtnPlaceBC.Checked And x1tmpBC <> 0) Then
                RefreshPreviewBox.Width = x - RefreshPreviewBox.Left + picbox1.Left
                RefreshPreviewBox.Height = y - RefreshPreviewBox.Top + picbox1.Top
            End If
            ' While an item is carried (flag -2), the overlay's top-left corner follows the cursor
            ' 2 pixels right of and below it.
            If RefreshPreviewBox.Visible Then
                If tsbtnMoveBC.Checked And bcEditChk = -2 Then
                    RefreshPreviewBox.Left = x + picbox1.Left + 2
                    RefreshPreviewBox.Top = y + picbox1.Top + 2
                End If
                If tsbtnMoveRtf.Checked And rtfEditChk = -2 Then
                    RefreshPreviewBox.Left = x + picbox1.Left + 2
                    RefreshPreviewBox.Top = y + picbox1.Top + 2

                End If
                If tsbtnMoveImage.Checked And imgEditChk = -2 Then
                    RefreshPreviewBox.Left = x + picbox1.Left + 2
                    RefreshPreviewBox.Top = y + picbox1.Top + 2

                End If
            End If
        End If
    End Sub

End Class
