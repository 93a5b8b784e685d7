''' <summary>
''' Imports a database built from data/import/import.sql with the sqlite3 tool. It then opens a
''' fresh main form to read back the departments, templates and descriptions the import wrote, and
''' the background picture it copied. The shipped ezprint.mdb is kept in memory and written back
''' afterwards, and the copied pictures are deleted, so other tests see the original data.
''' </summary>
Public Class ImportTests
    <Fact>
    Public Sub ImportReplacesByKeyCopiesThePicturesAndSkipsAMissingOne()
        Dim dir As String = Path.Combine(Application.StartupPath, "data", "import")
        Dim source As String = Path.Combine(dir, "import.mdb")
        ' Removing the old file makes sqlite3 build it from scratch.
        File.Delete(source)
        Process.Start(New ProcessStartInfo("sh", "-c ""sqlite3 '" & source & "' < import.sql""") With {
                      .UseShellExecute = False, .WorkingDirectory = dir}).WaitForExit()
        Dim db As String = Path.Combine(Application.StartupPath, "ezprint.mdb")
        Dim kept As Byte() = File.ReadAllBytes(db)
        Dim f = OpenMain()
        Dim g As EZPrint.frmMain = Nothing
        Try
            AnswerFile(f.ofDlg, source)
            ' Two messages follow in order: the skipped missing picture, then the count of
            ' imported items.
            AnswerMsg("OK")
            AnswerMsg("OK")
            f.tsbtnImport.PerformClick()
            Assert.EndsWith("missing.jpg does not exist! Record not copied.", Messages(0))
            Assert.Equal("Imported 2 items!", Messages(1))
            ' A second form reloads its lists from the updated database.
            g = OpenMain()
            Assert.Equal({"Grocery", "Pharmacy", "Shipping and receiving"}, g.tscbDepts.Items.Cast(Of String))
            g.tscbDepts.Text = "Pharmacy"
            Assert.Equal({"Pill label"}, g.tscbTemplates.Items.Cast(Of String))
            g.tscbTemplates.Text = "Pill label"
            Assert.Equal("1 of 20", g.lblSign.Text)
            g.tscbDepts.Text = "Shipping and receiving"
            g.tscbTemplates.Text = "Address label"
            Assert.Equal("Grey address labels", g.stlbldescr.Text)
            Assert.Equal(File.ReadAllBytes(Path.Combine(dir, "bgimages", "address2.jpg")), File.ReadAllBytes(Path.Combine(Application.StartupPath, "bgimages", "address2.jpg")))
        Finally
            CloseMain(f)
            If g IsNot Nothing Then CloseMain(g)
            File.WriteAllBytes(db, kept)
            File.Delete(Path.Combine(Application.StartupPath, "bgimages", "pill.jpg"))
            File.Delete(Path.Combine(Application.StartupPath, "bgimages", "address2.jpg"))
        End Try
    End Sub
End Class
