' Stand-in for the BarcodeLib library, which no package registry here serves: the members that
' EZPrint calls. The bars themselves are encoded by ZXing.Net; the label under or over them, the
' alignment and the rotation are drawn here with System.Drawing.
Imports ZXing
Imports ZXing.Common

''' <summary>The encodings this library can make; value n is item n of the encoding list.</summary>
Public Enum TYPE
    UPCA
    CODE128
    CODE39
    CODE93
    EAN13
    EAN8
    Interleaved2of5
    Codabar
    UPCE
End Enum

Public Enum AlignmentPositions
    CENTER
    LEFT
    RIGHT
End Enum

Public Enum LabelPositions
    TOPLEFT
    TOPCENTER
    TOPRIGHT
    BOTTOMLEFT
    BOTTOMCENTER
    BOTTOMRIGHT
End Enum

Public Class Barcode
    Private Shared ReadOnly Formats() As BarcodeFormat = {BarcodeFormat.UPC_A, BarcodeFormat.CODE_128, BarcodeFormat.CODE_39,
        BarcodeFormat.CODE_93, BarcodeFormat.EAN_13, BarcodeFormat.EAN_8, BarcodeFormat.ITF, BarcodeFormat.CODABAR, BarcodeFormat.UPC_E}

    Public Property Alignment As AlignmentPositions = AlignmentPositions.CENTER
    Public Property EncodedType As TYPE = TYPE.CODE128
    Public Property Width As Integer = 300
    Public Property Height As Integer = 150
    Public Property IncludeLabel As Boolean
    Public Property LabelPosition As LabelPositions = LabelPositions.BOTTOMCENTER
    Public Property RotateFlipType As RotateFlipType = RotateFlipType.RotateNoneFlipNone
    Public Property RawData As String = ""
    Public Property LabelFont As Font = New Font(FontFamily.GenericSansSerif, 10)

    ''' <summary>
    ''' Draws data in the given encoding on a w x h picture. Data that the encoding cannot take
    ''' throws an ArgumentException that says why.
    ''' </summary>
    Public Function Encode(ByVal iType As TYPE, ByVal data As String, ByVal w As Integer, ByVal h As Integer) As Image
        If String.IsNullOrEmpty(data) Then Throw New ArgumentException("There is no value to encode.")
        EncodedType = iType
        RawData = data
        Width = w
        Height = h
        ' A quarter turn is drawn on the swapped sides and then turned into place.
        If CInt(RotateFlipType) Mod 2 = 1 Then
            w = Height
            h = Width
        End If
        Dim lblHeight As Integer = If(IncludeLabel, LabelFont.Height, 0)
        If h - lblHeight < 1 Then Throw New ArgumentException("The picture is too small for the barcode.")
        ' One pixel a module, widened below by a whole number so the bars stay sharp.
        Dim writer As New BarcodeWriter With {.Format = Formats(iType),
            .Options = New EncodingOptions With {.Width = 1, .Height = h - lblHeight, .PureBarcode = True, .Margin = 0}}
        Dim bars As Bitmap = writer.Write(data)
        If bars.Width > w Then Throw New ArgumentException("The barcode needs a picture at least " & bars.Width & " pixels across.")
        Dim barsWidth As Integer = bars.Width * (w \ bars.Width)
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
            Dim x As Integer = 0
            If Alignment = AlignmentPositions.CENTER Then x = (w - barsWidth) \ 2
            If Alignment = AlignmentPositions.RIGHT Then x = w - barsWidth
            Dim onTop As Boolean = LabelPosition <= LabelPositions.TOPRIGHT
            g.DrawImage(bars, x, If(onTop, lblHeight, 0), barsWidth, h - lblHeight)
            If IncludeLabel Then
                ' Near, Center and Far (0, 1, 2) are the left, centre and right positions.
                Dim sf As New StringFormat With {.Alignment = CType(CInt(LabelPosition) Mod 3, StringAlignment)}
                g.DrawString(data, LabelFont, Brushes.Black, New RectangleF(0, If(onTop, 0, h - lblHeight), w, lblHeight), sf)
            End If
        End Using
        bars.Dispose()
        bmp.RotateFlip(RotateFlipType)
        Return bmp
    End Function
End Class
