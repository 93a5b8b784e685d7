' Handles mouse movement over the page picture box and a few other form events. On each move it
' shows the cursor position in page units, drags the floating text box, and, while an erase, edit
' or move tool is on, highlights the placed image, barcode or RTF item nearest the cursor in the
' selected cell by showing it in a preview box. The chosen item is kept in imgEdit, bcEdit or
' rtfEdit, and an EditChk value of -2 turns that preview into one that follows the cursor. A
' nonzero starting x value for a placement tool makes the preview grow toward the cursor instead.
' The print handler sets the printer hard margins before each page.
Option Strict On
Option Explicit On

Imports System.Drawing.Printing

#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' in Form
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub picbox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picbox1.MouseMove
        Dim i, tmpI As Integer
        ' While allowEvents is False the handler does nothing, so even the coordinate readout
        ' stops updating.
        If Not allowEvents Then Exit Sub
        ' Dividing by scalefactor turns pixels into page units: with scalefactor 4, e.X 200 shows
        ' as 50.00.
        stlblone.Text = Format(e.X / scalefactor, "0.00") + "," + Format(e.Y / scalefactor, "0.00")
        ' These keep raw pixel positions, not the scaled page units shown above.
        x2tmpRTF = e.X : y2tmpRTF = e.Y
        If tbtest.Visible Then
            ' The text box follows the cursor on each axis only while its far edge stays inside
            ' picbox1. Otherwise it stays at its last position on that axis.
            If e.X + picbox1.Left + tbtest.Width < picbox1.Right Then
                tbtest.Left = e.X + picbox1.Left
            End If
            If e.Y + picbox1.Top + tbtest.Height < picbox1.Bottom Then
                tbtest.Top = e.Y + picbox1.Top
            End If
        End If
        'Check if inserted image on cell to PlaceHolder
        If tsbtnEraseImage.Checked Or tsbtnEditImage.Checked Or tsbtnMoveImage.Checked Then
            ' nearestDist and itemDist hold squared distances. Starting at 100 means only items
            ' whose top-left lies under 10 page units from the cursor count. An item 6 across and
            ' 8 down scores 36 + 64 = 100, which does not beat 100, so it is not picked.
            nearestDist = 100 : tmpI = -1
            ' Only items in the selected cell (isignCol, isignRow) are candidates. Because the
            ' test is strict, equal distances keep the lower index.
            For i = 0 To imgCnt - 1
                If imgBoxs(i).col = isignCol And imgBoxs(i).row = isignRow Then
                    ' Distance is measured to the item's top-left corner in page units, not to its
                    ' center.
                    itemDist = CSng((e.X / scalefactor - imgBoxs(i).Left) ^ 2 + (e.Y / scalefactor - imgBoxs(i).Top) ^ 2)
                    If itemDist < nearestDist Then
                        tmpI = i : nearestDist = itemDist
                    End If
                End If
            Next
            ' An EditChk value of -2 freezes the highlighted index. The move code at the end uses
            ' the same value to make the preview follow the cursor. With no item in range the
            ' last highlighted one stays highlighted.
            If tmpI <> -1 And tmpI <> imgEdit And imgEditChk <> -2 Then
                imgEdit = tmpI
                ' Redrawing the page before the preview is placed clears the previous highlight.
                picbox1.Refresh()
                'to erase
                RefreshPreviewBox.BackgroundImage = imgBoxs(tmpI).Image
                RefreshPreviewBox.Invalidate()
                ' The item's page position is scaled by _effectiveDpi and offset by picbox1's
                ' place on the form. For example, Left 1.5 with _effectiveDpi 96 gives 144 pixels
                ' past picbox1.Left.
                RefreshPreviewBox.Left = picbox1.Left + CInt(imgBoxs(imgEdit).Left * _effectiveDpi)
                RefreshPreviewBox.Top = picbox1.Top + CInt(imgBoxs(imgEdit).Top * _effectiveDpi)
                RefreshPreviewBox.Width = CInt(imgBoxs(imgEdit).Width * _effectiveDpi)
                RefreshPreviewBox.Height = CInt(imgBoxs(imgEdit).Height * _effectiveDpi)
                RefreshPreviewBox.Visible = True
                ScreenUpdate()
            End If
        End If
        'Check if inserted Barcode on cell to PlaceHolder
        If tsbtnEraseBC.Checked Or tsbtnEditBC.Checked Or tsbtnMoveBC.Checked Then
            nearestDist = 100 : tmpI = -1
            For i = 0 To bcCnt - 1
                If bcodes(i).col = isignCol And bcodes(i).row = isignRow Then
                    itemDist = CSng((e.X / scalefactor - bcodes(i).Left) ^ 2 + (e.Y / scalefactor - bcodes(i).Top) ^ 2)
                    If itemDist < nearestDist Then
                        tmpI = i : nearestDist = itemDist
                    End If
                End If
            Next
            ' This follows the same rules as the image branch, using bcEdit and bcEditChk.
            If tmpI <> -1 And tmpI <> bcEdit And bcEditChk <> -2 Then
                bcEdit = tmpI
                picbox1.Refresh()
                'to erase
                RefreshPreviewBox.BackgroundImage = bcodes(tmpI).Image
                RefreshPreviewBox.Invalidate()
                RefreshPreviewBox.Left = picbox1.Left + CInt(bcodes(bcEdit).Left * _effectiveDpi)
                RefreshPreviewBox.Top = picbox1.Top + CInt(bcodes(bcEdit).Top * _effectiveDpi)
                RefreshPreviewBox.Width = CInt(bcodes(bcEdit).Width * _effectiveDpi)
                RefreshPreviewBox.Height = CInt(bcodes(bcEdit).Height * _effectiveDpi)
                RefreshPreviewBox.Visible = True
                ScreenUpdate()
            End If
        End If
        'Check if inserted RTB on cell to PlaceHolder
        If tsbtnEraseRtf.Checked Or tsbtnEditRtf.Checked Or tsbtnMoveRtf.Checked Then
            nearestDist = 100 : tmpI = -1
            For i = 0 To rtfCnt - 1
                If rtfs(i).col = isignCol And rtfs(i).row = isignRow Then
                    itemDist = CSng((e.X / scalefactor - rtfs(i).Left) ^ 2 + (e.Y / scalefactor - rtfs(i).Top) ^ 2)
                    If itemDist < nearestDist Then
                        tmpI = i : nearestDist = itemDist
                    End If
                End If
            Next
            ' Unlike the image and barcode branches, this one does not refresh picbox1 before
            ' showing the preview.
            If tmpI <> -1 And tmpI <> rtfEdit And rtfEditChk <> -2 Then
                rtfEdit = tmpI
                RefreshPreviewBox.BackgroundImage = rtfs(tmpI).Image
                RefreshPreviewBox.Invalidate()
                RefreshPreviewBox.Left = picbox1.Left + CInt(rtfs(rtfEdit).Left * _effectiveDpi)
                RefreshPreviewBox.Top = picbox1.Top + CInt(rtfs(rtfEdit).Top * _effectiveDpi)
                RefreshPreviewBox.Width = CInt(rtfs(rtfEdit).Width * _effectiveDpi)
                RefreshPreviewBox.Height = CInt(rtfs(rtfEdit).Height * _effectiveDpi)
                RefreshPreviewBox.Visible = True
                ScreenUpdate()
            End If
        End If
        If tsbtnRTF.Checked And x1tmpRTF <> 0 Then
            ' The right and bottom edges track the cursor. With picbox1.Left 10, a preview Left of
            ' 60 and e.X 150, the width is 150 - 60 + 10 = 100.
            RefreshPreviewBox.Width = e.X - RefreshPreviewBox.Left + picbox1.Left
            RefreshPreviewBox.Height = e.Y - RefreshPreviewBox.Top + picbox1.Top
        End If
        If tsbtnImage.Checked And x1tmpImage <> 0 Then
            RefreshPreviewBox.Width = e.X - RefreshPreviewBox.Left + picbox1.Left
            RefreshPreviewBox.Height = e.Y - RefreshPreviewBox.Top + picbox1.Top
        End If
        If tsbtnPlaceBC.Checked And x1tmpBC <> 0 Then
            RefreshPreviewBox.Width = e.X - RefreshPreviewBox.Left + picbox1.Left
            RefreshPreviewBox.Height = e.Y - RefreshPreviewBox.Top + picbox1.Top
        End If
        If RefreshPreviewBox.Visible = True Then
            ' In move mode the preview's top-left sits 2 pixels right of and below the cursor.
            ' This runs after the placement sizing above, so it only moves the box and never
            ' resizes it.
            If tsbtnMoveBC.Checked And bcEditChk = -2 Then
                RefreshPreviewBox.Left = e.X + picbox1.Left + 2 : RefreshPreviewBox.Top = e.Y + picbox1.Top + 2
            End If
            If tsbtnMoveRtf.Checked And rtfEditChk = -2 Then
                RefreshPreviewBox.Left = e.X + picbox1.Left + 2 : RefreshPreviewBox.Top = e.Y + picbox1.Top + 2
            End If
            If tsbtnMoveImage.Checked And imgEditChk = -2 Then
                RefreshPreviewBox.Left = e.X + picbox1.Left + 2 : RefreshPreviewBox.Top = e.Y + picbox1.Top + 2
            End If
        End If
    End Sub


    Private Sub tsbtnPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnPrefs.Click
        ' ShowDialog is modal, so the main form waits until the preferences dialog closes.
        dlgPrefs.ShowDialog()
    End Sub

    Private Sub tsbtnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnAbout.Click
        dlgAbout.ShowDialog()
    End Sub

    Private Sub prntDoc_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles prntDoc.QueryPageSettings
        Dim pd As PrintDocument = CType(sender, PrintDocument)
        Dim HWStandardsMarginLeft, HWStandardsMarginTop As Single
        ' HardMarginX and HardMarginY are in hundredths of an inch, so multiplying by 0.01 gives
        ' inches: 25 becomes 0.25.
        HWStandardsMarginLeft = 0.01F * e.PageSettings.HardMarginX
        HWStandardsMarginTop = 0.01F * e.PageSettings.HardMarginY
        ' Only real printing uses the device's hard margins. A preview sets them to zero.
        If Not pd.PrintController.IsPreview Then
            HWMarginLeft = HWStandardsMarginLeft
            HWMarginTop = HWStandardsMarginTop
        Else
            HWMarginLeft = 0
            HWMarginTop = 0
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose runs even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' in Form
