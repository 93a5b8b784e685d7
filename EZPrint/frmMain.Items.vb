' Defines three value types (a barcode, a picture and a rich-text block), each placed by row and
' column with Single position and size and carrying an Image; because they are structures, edits
' to a copy must be written back.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds layout size as Single and the pixel size of the rendered Image as separate Integer
    ''' fields beside DPI, and nothing here keeps them consistent.
    ''' </summary>
    Public Structure bcode
        Public row As Short
        Public col As Short
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Height As Single
        Public imgWidth As Integer
        Public imgHeight As Integer
        Public isLabeled As Boolean
        Public Value As String
        Public bcType As BarcodeLib.TYPE
        Public rotType As RotateFlipType
        Public Align As Integer
        Public lblLoc As Integer
        Public FontName As String
        Public FontSize As Single
        Public FontStyle As FontStyle
        Public Image As Image
        Public DPI As Integer
    End Structure

    Public Structure imgbox
        Public row As Short
        Public col As Short
        Public Top As Single
        Public Left As Single
        Public Height As Single
        Public Width As Single
        Public Image As Image
    End Structure

    Public Structure rtfBox
        Public row As Short
        Public col As Short
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Height As Single
        ''' <summary>
        ''' The text is kept as an RTF string next to its Image.
        ''' </summary>
        Public rtf As String
        Public Image As Image
    End Structure
End Class
