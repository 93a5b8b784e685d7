''' <summary>
''' Checks whole-design operations on the main form: saving and reopening, refusing a malformed
''' file, and copying one label's items onto the rest of the sheet. MakeDesign builds a design
''' holding each kind of item, puts a second barcode on label 2, and returns to label 1. Items are
''' read back through reflection on the form's item arrays and their count fields, and the reopened
''' form is compared field by field with the one that saved.
''' </summary>
Public Class DesignTests
    ''' <summary>The text design (Shelf tag, a text region on label 1) with a barcode and a picture on label 1 and a barcode on label 2.</summary>
    Private Shared Function MakeDesign() As EZPrint.frmMain
        Dim f = OpenMain()
        TextTests.OpenDesign(f, TextTests.TextDesign)
        BarcodeTests.Place(f, "EZ-1")
        ImageTests.Place(f)
        f.tsbtnNext.PerformClick()
        BarcodeTests.Place(f, "EZ-2")
        ' Returning to label 1 makes it the current label, which the copy test relies on.
        f.tsbtnPrev.PerformClick()
        Return f
    End Function

    Private Shared Function Png(ByVal img As Image) As Byte()
        Using ms As New MemoryStream
            ' Images are compared as PNG bytes, since two loaded bitmaps are separate objects even
            ' when their pixels match.
            img.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray
        End Using
    End Function

    <Fact>
    Public Sub SavedDesignOpensAgainWithEveryItem()
        Dim file As String = Path.Combine(Path.GetTempPath, "ezprint-test.sp")
        ' Deleting first means the later Exists check can only see this run's save.
        IO.File.Delete(file)
        Dim f = MakeDesign()
        Dim g As EZPrint.frmMain = Nothing
        Try
            ' This is queued before the save click, which blocks in the modal save dialog.
            AnswerFile(f.sfDlg, file)
            f.tsbtnSaveSign.PerformClick()
            Assert.True(IO.File.Exists(file))
            g = OpenMain()
            TextTests.OpenDesign(g, file)
            Assert.Equal("Grocery", g.tscbDepts.Text)
            Assert.Equal("Shelf tag", g.tscbTemplates.Text)
            For Each items As String In {"bcodes", "rtfs", "imgBoxs"}
                Dim saved = CType(Field(f, items), Array)
                Dim opened = CType(Field(g, items), Array)
                ' Maps each array name to its count field; for example, "rtfs" becomes "rtfCnt".
                Dim count As String = items.Replace("bcodes", "bcCnt").Replace("rtfs", "rtfCnt").Replace("imgBoxs", "imgCnt")
                Assert.Equal(Field(f, count), Field(g, count))
                ' Only the first count entries are compared, since the arrays may hold more slots
                ' than items.
                For i As Integer = 0 To CInt(Field(f, count)) - 1
                    ' Every public field of each item is compared, so any field the file does not
                    ' carry fails the test.
                    For Each fi In saved.GetValue(i).GetType.GetFields
                        If fi.Name = "Image" Then
                            Assert.Equal(Png(CType(fi.GetValue(saved.GetValue(i)), Image)), Png(CType(fi.GetValue(opened.GetValue(i)), Image)))
                        Else
                            Assert.Equal(fi.GetValue(saved.GetValue(i)), fi.GetValue(opened.GetValue(i)))
                        End If
                    Next
                Next
            Next
            ' There are two barcodes in all: one on label 1 and one on label 2.
            Assert.Equal(2, Field(g, "bcCnt"))
        Finally
            CloseMain(f)
            If g IsNot Nothing Then CloseMain(g)
        End Try
    End Sub

    <Fact>
    Public Sub AFileWithImpossibleCountsIsRefused()
        Dim file As String = Path.Combine(Path.GetTempPath, "ezprint-bad.sp")
        ' Two length-prefixed strings name the department and template, followed by three counts,
        ' the first far too large.
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write("Grocery")
            w.Write("Price card")
            w.Write(1000)
            w.Write(0)
            w.Write(0)
        End Using
        Dim f = OpenMain()
        Try
            ImageTests.Place(f)
            ' Clearing the modified flag stops the unsaved-work prompt, so the only message is the
            ' refusal. The image placed beforehand must survive it.
            SetField(f, "ismodified", False)
            AnswerMsg("OK")
            TextTests.OpenDesign(f, file)
            Assert.Equal("This file is not a valid ezprint file", Messages.Single)
            Assert.Equal(0, Field(f, "bcCnt"))
            Assert.Equal(1, Field(f, "imgCnt"))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub CopyAllGivesEveryOtherLabelTheCurrentLabelsItems()
        Dim f = MakeDesign()
        Try
            AnswerMsg("Yes")
            f.tsbtnCopyAll.PerformClick()
            Assert.Equal("Are you sure you want to copy over all other labels?", Messages.Last)
            For Each items As String In {"bcodes", "rtfs", "imgBoxs"}
                ' Only the first eight entries are checked, and each must sit at a different row
                ' and column.
                Dim all = CType(Field(f, items), Array).Cast(Of Object).Take(8).ToList
                Dim cells = all.Select(Function(o) CStr(o.GetType.GetField("row").GetValue(o)) & "," & CStr(o.GetType.GetField("col").GetValue(o)))
                Assert.Equal(8, cells.Distinct.Count)
            Next
            Assert.Equal(8, Field(f, "bcCnt"))
            Assert.Equal(8, Field(f, "rtfCnt"))
            Assert.Equal(8, Field(f, "imgCnt"))
            ' Label 2's "EZ-2" is overwritten by label 1's barcode.
            Assert.True(CType(Field(f, "bcodes"), EZPrint.frmMain.bcode()).Take(8).All(Function(b) b.Value = "EZ-1"))
        Finally
            CloseMain(f)
        End Try
    End Sub

    <Fact>
    Public Sub CopyAllOnASingleLabelStockSaysSo()
        Dim f = OpenMain()
        Try
            f.tscbDepts.Text = "Shipping"
            f.tscbTemplates.Text = "Shipping label 4x6"
            AnswerMsg("OK")
            f.tsbtnCopyAll.PerformClick()
            Assert.Equal("this is the only label on this stock", Messages.Single)
        Finally
            CloseMain(f)
        End Try
    End Sub
End Class
