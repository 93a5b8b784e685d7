''' <summary>
''' Checks what a new main form shows: the departments and templates it lists, the first template
''' chosen with its picture, the label counter, and the label and stock sizes.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartListsDepartmentsAndShowsTheFirstTemplate()
        Dim f = OpenMain()
        Try
            Assert.Equal({"Grocery", "Shipping"}, f.tscbDepts.Items.Cast(Of String))
            Assert.Equal({"Price card", "Shelf tag"}, f.tscbTemplates.Items.Cast(Of String))
            Assert.Equal("Price card", f.tscbTemplates.Text)
            Assert.NotNull(f.picbox1.Image)
            Assert.Equal("1 of 4", f.lblSign.Text)
            Assert.Equal("label size: 3,2", f.stlbllocation.Text)
            Assert.Equal("stock size: 6,4", f.stlblstocksize.Text)
        Finally
            CloseMain(f)
        End Try
    End Sub
End Class
