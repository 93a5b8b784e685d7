Imports ZXing

''' <summary>
''' Exercises the barcode tools on a live main form. Each test places a barcode through the shared
''' Place helper, then drives the edit, move or erase tool. It checks both the stored item and, by
''' decoding the rendered image, what was actually drawn. Answers for dialogs and message boxes are
''' queued before the click that opens them, because that click blocks in the modal loop until the
''' queued answer runs.
''' </summary>
Public Class BarcodeTests
    Private Shared Function Decode(ByVal img As Image) As Result
        ' ZXing decodes straight from the bitmap, so the assertions check the drawn bars and not
        ' only the stored value.
        Return New BarcodeReader().Decode(CType(img, Bitmap))
    End Function

    ''' <summary>Drags a barcode region from (1, 0.5) to (2.5, 1.25) inches on the label and answers the dialog.</summary>
    Friend Shared Sub Place(ByVal f As EZPrint.frmMain, ByVal value As String)
        ' The answer is queued before the drag because releasing the mouse opens the modal dialog.
        ' The drag spans 1.5 by 0.75 inches, which the dialog must show as its width and height.
        Answer(Of EZPrint.dlgMkBarCode)(Sub(d)
                                             Assert.Equal(1.5D, Math.Round(d.nudWidth.Value, 2))
                                             Assert.Equal(0.75D, Math.Round(d.nudHeight.Value, 2))
                                             d.tbValue.Text = value
                                             d.btnOK.PerformClick()
                                         End Sub)
        Drag(f, f.tsbtnPlaceBC, 1.5, 0.75)
    End Sub

    <Fact>
    Public Sub PlaceDrawsTheEncodedValue()
        Dim f = OpenMain()
        Try
            Place(f, "EZ-12345")
            Assert.Equal(1, Field(f, "bcCnt"))
            Dim bc = First(f)
            Assert.Equal("EZ-12345", bc.Value)
            Assert.Equal(450, bc.Image.Width)
            Dim r = Decode(bc.Image)
            Assert.Equal("EZ-12345", r.Text)
            Assert.Equal(BarcodeFormat.CODE_128, r.BarcodeFormat)
        Finally
            CloseMain(f)
        End Try
    End Sub

    Private Shared Function First(ByVal f As EZPrint.frmMain) As EZPrint.frmMain.bcode
        ' The first placed barcode sits at index 0 of the bcodes array.
        Return CType(Field(f, "bcodes"), EZPrint.frmMain.bcode())(0)
    End Function

    <Fact>
    Public Sub EditOpensWithItsSettingsAndRedraws()
        Dim f = OpenMain()
        Try
            Place(f, "EZ-12345")
            ' Highlighting at (1.01, 0.51) inches lands just inside the barcode placed at (1,
            ' 0.5).
            Highlight(f, f.tsbtnEditBC)
            Answer(Of EZPrint.dlgMkBarCode)(Sub(d)
                                                 Assert.Equal("EZ-12345", d.tbValue.Text)
                                                 Assert.Equal("CODE128", d.cbEncoding.Text)
                                                 Assert.Equal(4, d.cbLabelLocation.SelectedIndex)
                                                 d.cbEncoding.Text = "EAN8"
                                                 d.tbValue.Text = "12345670"
                                                 d.btnOK.PerformClick()
                                             End Sub)
            ' Clicking the highlight box is what opens the edit dialog queued above.
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            Assert.Equal("12345670", First(f).Value)
            Assert.Equal(BarcodeLib.TYPE.EAN8, First(f).bcType)
            Dim r = Decode(First(f).Image)
            Assert.Equal("12345670", r.Text)
            Assert.Equal(BarcodeFormat.EAN_8, r.BarcodeFormat)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub MoveDrawsItAtTheSecondClick()
        Dim f = OpenMain()
        Try
            Place(f, "EZ-12345")
            Highlight(f, f.tsbtnMoveBC)
            ' The first click picks the highlighted barcode. The second, at (0.25, 1) inches, sets
            ' its new top left corner and unchecks the tool.
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            MouseAt(f, "MouseClick", 0.25, 1)
            Assert.Equal(0.25, First(f).Left, 2)
            Assert.Equal(1, First(f).Top, 2)
            Assert.False(f.tsbtnMoveBC.Checked)
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAsksAndRemovesIt()
        Dim f = OpenMain()
        Try
            Place(f, "EZ-12345")
            Highlight(f, f.tsbtnEraseBC)
            ' Leaving the label keeps the highlight, so the click on it below still targets the
            ' barcode and raises the confirmation.
            MoveFarOff(f)
            AnswerMsg("Yes")
            Mouse(f.RefreshPreviewBox, "MouseClick", 2, 2)
            Assert.Equal("Are you sure you wish to delete this barcode?", Messages.Single)
            Assert.Equal(0, Field(f, "bcCnt"))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub AValueTheEncodingCannotTakeIsRefused()
        Dim f = OpenMain()
        Try
            Answer(Of EZPrint.dlgMkBarCode)(Sub(d)
                                                 d.cbEncoding.Text = "EAN13"
                                                 d.tbValue.Text = "ABC"
                                                 d.btnOK.PerformClick()
                                             End Sub)
            ' The refusal message is answered OK, and then the barcode dialog is cancelled, so the
            ' drag returns with nothing placed.
            AnswerMsg("OK")
            Answer(Of EZPrint.dlgMkBarCode)(Sub(d) d.btnCancel.PerformClick())
            Drag(f, f.tsbtnPlaceBC, 1.5, 0.75)
            Assert.StartsWith("This value cannot be encoded as EAN13", Messages.Single)
            Assert.Equal(0, Field(f, "bcCnt"))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub ToolsSayWhenThereIsNoBarcodeToWorkOn()
        Dim f = OpenMain()
        Try
            ' With no barcode yet, clicking edit shows its message at once. The barcode is then
            ' placed on label 1, and Next moves to label 2, which has none, so move and erase
            ' report for that label.
            AnswerMsg("OK")
            f.tsbtnEditBC.PerformClick()
            Place(f, "EZ-1")
            f.tsbtnNext.PerformClick()
            AnswerMsg("OK")
            f.tsbtnMoveBC.PerformClick()
            AnswerMsg("OK")
            f.tsbtnEraseBC.PerformClick()
            Assert.Equal({"No barcodes to edit", "no barcodes to move on this label", "no barcodes to erase on this label"}, Messages)
            ' None of the three tools may stay armed after refusing.
            Assert.False(f.tsbtnEditBC.Checked Or f.tsbtnMoveBC.Checked Or f.tsbtnEraseBC.Checked)
        Finally
            CloseMain(f)
        End Try
    End Sub
End Class
