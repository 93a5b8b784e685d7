' Hosts a WPF RichTextBox, mainRTB, under a toolbar, and wraps it for a host program. Formatting
' calls and properties act on the current selection. RTF comes in through rtfStr when the control
' is initialized and loaded, and goes out through getRTF. The image methods render the box into
' PNG streams. Spelling uses WPF spell checking plus a custom dictionary file set by setDictPath.
' The context menu is rebuilt each time it opens, and its Add to Dictionary item appends the word
' held in cmTR to that file.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Public Class wpfRtb


    ''' <summary>
    ''' One menu instance is shared: Initialized attaches it to mainRTB, and the ContextMenuOpening
    ''' handler empties and refills it on every opening.
    ''' </summary>
    Dim cm As New ContextMenu()

    ''' <summary>
    ''' Raised from mainRTB's PreviewKeyDown with the KeyEventArgs as e, so a handler can cast e and
    ''' set Handled to keep the key from reaching the box.
    ''' </summary>
    Public Event pkeyDown As EventHandler

    ''' <summary>
    ''' RTF text loaded into the document in both Initialized and Loaded; Nothing leaves the
    ''' document as it is.
    ''' </summary>
    Public rtfStr As String
    Public borderw As Short
    Dim dictpath As String
    ''' <summary>
    ''' Span of the misspelled word at the caret, set each time the menu shows a spelling error and
    ''' read later by addtodictionarysub.
    ''' </summary>
    Public cmTR As TextRange
    ''' <summary>
    ''' Multiplied by the dpi argument in geo; for example, 8.5 x 11 with dpi 96 sizes mainRTB to
    ''' 816 x 1056.
    ''' </summary>
    Public imgSize As Size
    Public strFontName As String = "Courier"
    Public dblFontSize As Double = 16.0
    Public isNew As Boolean = False

    Public Sub scaleit()
    End Sub

    Public Sub fInit(ByVal sFontName As String, ByVal dFontSize As Double)
        ' Selecting everything first makes the two calls below format the whole document instead
        ' of only the caret; the selection stays on all text afterward.
        mainRTB.SelectAll()
        Call chgFontName(sFontName)
        Call chgFontSize(dFontSize)
    End Sub
    Public Sub geo(ByVal dpi As Short)
        mainRTB.Width = imgSize.Width * dpi
        mainRTB.Height = imgSize.Height * dpi
        'get whatever the available or input size is (img or file based as orig size or 
        'user defined, then use results from imgcommon to set this rtb thing.
    End Sub
    ''' <summary>
    ''' Returns the element's desired size in device pixels by scaling it with the DPI transform; at
    ''' 144 DPI the matrix scales by 1.5, so a desired 100 x 40 becomes 150 x 60.
    ''' </summary>
    Public Function GetElementPixelSize(element As UIElement) As Size
        Dim mtx As Matrix
        Dim source = PresentationSource.FromVisual(element)
        If Not IsNothing(source) Then
            mtx = source.CompositionTarget.TransformToDevice
        Else
            ' An element not yet in a window has no PresentationSource. A new HwndSource supplies
            ' the system DPI matrix instead, and its window is destroyed once that is read.
            Using hwnd As New HwndSource(New HwndSourceParameters())
                mtx = hwnd.CompositionTarget.TransformToDevice
            End Using
        End If

        ' An all-zero DesiredSize means no measure pass has run; measuring with unlimited space
        ' gives the element's natural size.
        If element.DesiredSize = New Size() Then
            element.Measure(New Size(Double.PositiveInfinity, Double.PositiveInfinity))
        End If

        ' Transforming a Vector applies only the matrix scale and not any translation, which is
        ' what a size needs.
        Return CType(mtx.Transform(CType(element.DesiredSize, Vector)), Size)
    End Function
    ''' <summary>
    ''' At 96 DPI one device-independent unit is one pixel, so a box laid out at 400 x 300 yields a
    ''' 400 x 300 image.
    ''' </summary>
    Public Function getimg() As MemoryStream
        ' ActualWidth and ActualHeight are zero until layout has run, and a zero-sized
        ' RenderTargetBitmap throws. Call this only after the control has been shown. AtOrigin
        ' paints mainRTB from (0,0), so the toolbar above it does not shift it.
        Dim bmp = New RenderTargetBitmap(mainRTB.ActualWidth, mainRTB.ActualHeight, 96, 96, PixelFormats.Pbgra32)
        bmp.Render(AtOrigin(mainRTB))

        Dim pngEncoder = New PngBitmapEncoder()
        pngEncoder.Frames.Add(BitmapFrame.Create(bmp))

        ' Save leaves the stream positioned at its end, so a caller must seek to 0 before reading
        ' the PNG back.
        Dim stream As New MemoryStream()
        VisualTreeHelper.GetDpi(mainRTB)
        pngEncoder.Save(stream)
        Return stream
    End Function
    Public Function getUIImg() As MemoryStream
        Return UIImg(mainRTB)
    End Function
    ''' <summary>
    ''' Does the same as getimg for any laid-out element, with the element's ActualWidth and
    ''' ActualHeight giving the pixel size at 96 DPI.
    ''' </summary>
    Public Function UIImg(ByVal elemnt As FrameworkElement) As MemoryStream
        Dim width As Double = elemnt.ActualWidth
        Dim height As Double = elemnt.ActualHeight

        Dim bmp = New RenderTargetBitmap(width, height, 96, 96, PixelFormats.Default)
        bmp.Render(AtOrigin(elemnt))

        Dim pngEncoder = New PngBitmapEncoder()
        pngEncoder.Frames.Add(BitmapFrame.Create(bmp))

        Dim stream As New MemoryStream()
        ' As in getimg, the returned stream's position is at its end after Save.
        pngEncoder.Save(stream)
        Return stream
    End Function
    ''' <summary>
    ''' The element painted through a VisualBrush from (0,0) at its own size, for
    ''' RenderTargetBitmap.Render, which would otherwise draw it at its offset inside its parent.
    ''' </summary>
    Private Function AtOrigin(ByVal elemnt As FrameworkElement) As DrawingVisual
        Dim visual = New DrawingVisual()
        Using context = visual.RenderOpen()
            ' A null pen draws no outline, so only the brush fill of the element lands in the
            ' bitmap.
            context.DrawRectangle(New VisualBrush(elemnt), Nothing, New Rect(New Size(elemnt.ActualWidth, elemnt.ActualHeight)))
        End Using
        Return visual
    End Function
    Public Function newimg() As MemoryStream
        ' The bitmap is sized to the viewport rather than to ActualWidth and ActualHeight, while
        ' AtOrigin draws the element at its full actual size, so anything past the viewport's
        ' width or height is cut off.
        Dim bmp = New RenderTargetBitmap(mainRTB.ViewportWidth, mainRTB.ViewportHeight, 96, 96, PixelFormats.Pbgra32)
        ' Painted from (0,0), as in getimg, so the toolbar does not shift it.
        bmp.Render(AtOrigin(mainRTB))

        Dim pngEncoder = New PngBitmapEncoder()
        pngEncoder.Frames.Add(BitmapFrame.Create(bmp))

        Dim stream As New MemoryStream()
        VisualTreeHelper.GetDpi(mainRTB)
        pngEncoder.Save(stream)


        ' Besides the returned PNG stream, the same bitmap is written as a quality-90 JPEG to
        ' newimg.jpg in the temp folder. File.Create overwrites it on each call, and Using closes
        ' the file even if encoding throws.
        Using stm As Stream = File.Create(Path.Combine(Path.GetTempPath(), "newimg.jpg"))
            Dim jpgEncoder As New JpegBitmapEncoder
            jpgEncoder.QualityLevel = 90
            jpgEncoder.Frames.Add(BitmapFrame.Create(bmp))
            jpgEncoder.Save(stm)
        End Using

        Return stream

    End Function

    ''' <summary>
    ''' Only Hidden reads as False, so a toolbar collapsed elsewhere reports True. Hidden keeps the
    ''' toolbar's layout space, so toggling does not move mainRTB.
    ''' </summary>
    Property ShowToolbar() As Boolean
        Get
            If Me.mainToolBar.Visibility = Windows.Visibility.Hidden Then
                ShowToolbar = False
            Else
                ShowToolbar = True
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Me.mainToolBar.Visibility = Windows.Visibility.Visible
            Else
                Me.mainToolBar.Visibility = Windows.Visibility.Hidden
            End If
        End Set
    End Property


    Private Sub btnStrikeThrough_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnStrikeThrough.Click

        ' A range with text gets the value directly. With an empty selection, applying to
        ' mainRTB.Selection sets the formatting for text typed next at the caret.
        Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
        Dim obj As Object

        If tr.Text.Length > 0 Then
            obj = tr.GetPropertyValue(Inline.TextDecorationsProperty)
            ' A selection whose parts differ returns a value that is not a collection. It is
            ' replaced by Strikethrough here, so the toggle below treats it as already struck
            ' through.
            If obj.GetType.ToString <> "System.Windows.TextDecorationCollection" Then
                obj = TextDecorations.Strikethrough
            End If
        Else        'tr.text.length is 0
            obj = mainRTB.Selection.GetPropertyValue(Inline.TextDecorationsProperty)
        End If

        ' This is a toggle. Anything other than Strikethrough, including Nothing, turns
        ' strikethrough on, and a value equal to Strikethrough is replaced by an empty collection,
        ' which removes all decorations.
        If (IsNothing(obj)) Or (Not obj.Equals(TextDecorations.Strikethrough)) Then
            obj = TextDecorations.Strikethrough
        Else
            obj = New TextDecorationCollection
        End If

        'dont understand but this seems to work render checking, value setting
        'old method too tedious and clunky
        If tr.Text.Length > 0 Then
            tr.ApplyPropertyValue(Inline.TextDecorationsProperty, obj)
        Else
            Me.mainRTB.Selection.ApplyPropertyValue(Inline.TextDecorationsProperty, obj)
        End If
    End Sub


    Private Sub wpfRtb_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        ' Attached once here, so the menu exists before the first ContextMenuOpening rebuilds its
        ' items.
        mainRTB.ContextMenu = cm

        ' Initialized fires while the XAML content is set up, so this branch runs only if rtfStr
        ' was already set by then. The StreamWriter encodes the string to bytes, and the stream is
        ' rewound so Load reads from the start.
        If Not IsNothing(rtfStr) Then
            Dim ms As New MemoryStream
            Dim sw As New StreamWriter(ms)
            sw.Write(rtfStr)
            sw.Flush()
            ms.Flush()
            ms.Seek(0, SeekOrigin.Begin)
            Dim rtbRange As New TextRange(mainRTB.Document.ContentStart, mainRTB.Document.ContentEnd)
            ' Loading over a range from ContentStart to ContentEnd replaces all existing document
            ' content.
            rtbRange.Load(ms, DataFormats.Rtf)
        End If
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Spell checking is switched on at every load, overriding a False set through spellchk
        ' before Loaded.
        mainRTB.SpellCheck.IsEnabled = True


        ' Loaded comes after the host has been able to set rtfStr following construction, so a
        ' value set too late for Initialized is picked up here. Each run replaces the current
        ' content with rtfStr.
        If Not IsNothing(rtfStr) Then
            Dim ms As New MemoryStream
            Dim sw As New StreamWriter(ms)
            sw.Write(rtfStr)
            sw.Flush()
            ms.Flush()
            ms.Seek(0, SeekOrigin.Begin)
            Dim rtbRange As New TextRange(mainRTB.Document.ContentStart, mainRTB.Document.ContentEnd)
            rtbRange.Load(ms, DataFormats.Rtf)
        End If
    End Sub

    Public Sub chgFontName(ByVal fname As String)
        Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
        If tr.Text.Length > 0 Then
            tr.ApplyPropertyValue(TextElement.FontFamilyProperty, fname)
        Else
            mainRTB.Selection.ApplyPropertyValue(TextElement.FontFamilyProperty, fname)
        End If
        ' Focus returns to the box after a toolbar click, so typing continues at the same
        ' selection.
        mainRTB.Focus()
    End Sub
    Public Sub chgFontSize(ByVal fsize As Double)
        Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
        If tr.Text.Length > 0 Then
            tr.ApplyPropertyValue(TextElement.FontSizeProperty, fsize)
        Else
            mainRTB.Selection.ApplyPropertyValue(TextElement.FontSizeProperty, fsize)
        End If
        mainRTB.Focus()
    End Sub

    Private curSel As TextRange
    ''' <summary>
    ''' The getter always rebuilds the range from the live selection and overwrites curSel, so a
    ''' value passed to the setter lasts only until the next read.
    ''' </summary>
    Public Property curSelection() As TextRange
        Get
            Dim txtr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
            curSel = txtr
            Return curSel
        End Get
        Set(ByVal value As TextRange)
            curSel = value
        End Set
    End Property
    Public Property spellchk() As Boolean
        Get
            Return mainRTB.SpellCheck.IsEnabled
        End Get
        Set(ByVal value As Boolean)
            mainRTB.SpellCheck.IsEnabled = value
        End Set
    End Property
    Public Property uFontName() As String

        'current selection being displayed
        Get
            Try
                Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
                ' A selection mixing fonts gives a value that is not a FontFamily, the cast
                ' throws, and the getter returns "". FamilyNames.First takes the first language
                ' entry of the family's name table.
                Return CType(tr.GetPropertyValue(TextElement.FontFamilyProperty), FontFamily).FamilyNames.First.Value
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
            If tr.Text.Length > 0 Then
                tr.ApplyPropertyValue(TextElement.FontFamilyProperty, value)
            Else
                mainRTB.Selection.ApplyPropertyValue(TextElement.FontFamilyProperty, value)
            End If
            mainRTB.Focus()
        End Set
    End Property
    Public Property uFontSize() As Double
        Get
            Try
                Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
                ' A selection mixing sizes gives a value that cannot convert to Double, so -1.0 is
                ' returned; a uniform 16-point selection returns 16.0.
                Return tr.GetPropertyValue(TextElement.FontSizeProperty)
            Catch ex As Exception
                Return -1.0
            End Try
        End Get
        Set(ByVal value As Double)
            Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
            If tr.Text.Length > 0 Then
                tr.ApplyPropertyValue(TextElement.FontSizeProperty, value)
            Else
                mainRTB.Selection.ApplyPropertyValue(TextElement.FontSizeProperty, value)
            End If
            mainRTB.Focus()
        End Set
    End Property

    Private Sub mainRTB_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles mainRTB.PreviewKeyDown
        RaiseEvent pkeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Superscript, subscript and normal share one pattern; the normal button sets Baseline, which
    ''' undoes either of the other two.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSuperscript.Click
        Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
        If tr.Text.Length > 0 Then
            tr.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Superscript)
        Else
            mainRTB.Selection.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Superscript)
        End If
        mainRTB.Focus()
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNormal.Click
        Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
        If tr.Text.Length > 0 Then
            tr.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Baseline)
        Else
            mainRTB.Selection.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Baseline)
        End If
        mainRTB.Focus()

    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSubscript.Click
        Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
        If tr.Text.Length > 0 Then
            tr.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Subscript)
        Else
            mainRTB.Selection.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Subscript)
        End If
        mainRTB.Focus()
    End Sub
    ''' <summary>
    ''' dpath must be an absolute path, because the Uri constructor rejects a relative one. It must
    ''' be set before Add to Dictionary is clicked, since addtodictionarysub opens a StreamWriter on
    ''' dictpath.
    ''' </summary>
    Public Sub setDictPath(ByVal dpath As String)
        dictpath = dpath
        mainRTB.SpellCheck.CustomDictionaries.Add(New Uri(dpath))
    End Sub

    Public Function getRTF() As String
        Dim rtfr As New TextRange(mainRTB.Document.ContentStart, mainRTB.Document.ContentEnd)
        Dim ms As New MemoryStream
        rtfr.Save(ms, DataFormats.Rtf)
        ' Save writes RTF bytes, which are decoded one byte per character; any byte above 127
        ' would become '?'.
        getRTF = System.Text.Encoding.ASCII.GetString(ms.ToArray)

    End Function
    ''' <summary>
    ''' The TransformToAncestor results are overwritten below. The rect ends up holding X and Y as
    ''' the screen position of the box's top-left, and Width and Height as the screen coordinates of
    ''' point (Width, Height). A 400 x 300 box at screen (100,50) at 96 DPI gives 100, 50, 500, 350.
    ''' </summary>
    Public Function iLoc2() As Rect
        'same as iloc but has translation calc work
        'taking place to get correct screen dims.
        Dim iRect As New Rect
        Dim ltran As GeneralTransform
        ltran = mainRTB.TransformToAncestor(Me)
        Dim p As Point
        p = ltran.Transform(New Point(0, 0))
        iRect.Location = p

        p = ltran.Transform(New Point(mainRTB.Width, mainRTB.Height))
        iRect.Size = p
        iRect.Height = mainRTB.Height / 96
        iRect.Width = mainRTB.Width / 96

        p.X = mainRTB.Width
        p.Y = mainRTB.Height

        ' PointToScreen needs the box inside a presented window, otherwise it throws
        ' InvalidOperationException. The point uses mainRTB.Width and Height, the explicit sizes
        ' that geo sets.
        iRect.Height = mainRTB.PointToScreen(p).Y
        iRect.Width = mainRTB.PointToScreen(p).X

        p.X = 0
        p.Y = 0

        iRect.X = mainRTB.PointToScreen(p).X
        iRect.Y = mainRTB.PointToScreen(p).Y

        Return iRect
    End Function

    ''' <summary>
    ''' Produces the same final values as iLoc2, computed directly with PointToScreen and without
    ''' the transform step.
    ''' </summary>
    Public Function iLoc() As Rect
        Dim iRect As New Rect
        iRect.Height = mainRTB.Height / 96
        iRect.Width = mainRTB.Width / 96
        Dim pos As New Point
        pos.X = mainRTB.Width
        pos.Y = mainRTB.Height
        iRect.Height = mainRTB.PointToScreen(pos).Y
        iRect.Width = mainRTB.PointToScreen(pos).X
        pos.X = 0
        pos.Y = 0
        iRect.X = mainRTB.PointToScreen(pos).X
        iRect.Y = mainRTB.PointToScreen(pos).Y
        Return iRect
    End Function


    Private Sub mainRTB_ContextMenuOpening(ByVal sender As Object, ByVal e As System.Windows.Controls.ContextMenuEventArgs) Handles mainRTB.ContextMenuOpening
        Dim rowCtr As Integer = 0

        'dynamic rte custom contextmenu 
        mainRTB.ContextMenu = cm

        ' Items are rebuilt from scratch on each opening, so a spelling section or handler from a
        ' previous opening never lingers.
        cm.Items.Clear()
        rowCtr = 0

        ' The lookup uses the caret, not the mouse position, so the spelling items appear only
        ' when the caret sits inside a flagged word.
        Dim errorSpell As SpellingError = mainRTB.GetSpellingError(mainRTB.CaretPosition)
        If Not errorSpell Is Nothing Then

            Dim sep1 As Windows.Controls.Separator
            sep1 = New Windows.Controls.Separator

            cm.Items.Insert(rowCtr, sep1)
            rowCtr += 1

            Dim miAddToDictionary As Windows.Controls.MenuItem
            miAddToDictionary = New Windows.Controls.MenuItem()
            miAddToDictionary.Header = "Add to Dictionary"
            cmTR = mainRTB.GetSpellingErrorRange(mainRTB.CaretPosition)
            ' Clicking runs IgnoreSpellingError, which stops the word being flagged in this box,
            ' and also runs addtodictionarysub, which appends it to the dictionary file.
            miAddToDictionary.Command = EditingCommands.IgnoreSpellingError
            miAddToDictionary.CommandTarget = mainRTB
            AddHandler miAddToDictionary.Click, AddressOf addtodictionarysub
            cm.Items.Insert(rowCtr, miAddToDictionary)
            rowCtr += 1


            Dim suggestion As String
            ' Each suggestion becomes a bold item whose CorrectSpellingError command, with the
            ' suggestion as its parameter, replaces the misspelled word.
            For Each suggestion In errorSpell.Suggestions
                Dim miSuggestion As New MenuItem()

                miSuggestion.Header = suggestion
                miSuggestion.FontWeight = FontWeights.Bold
                miSuggestion.Command = EditingCommands.CorrectSpellingError
                miSuggestion.CommandParameter = suggestion
                miSuggestion.CommandTarget = mainRTB
                cm.Items.Insert(rowCtr, miSuggestion)
                rowCtr += 1
            Next suggestion

            Dim sep3 As Windows.Controls.Separator
            sep3 = New Windows.Controls.Separator
            cm.Items.Insert(rowCtr, sep3)
            rowCtr += 1
            Dim miIgnoreAll As Windows.Controls.MenuItem
            miIgnoreAll = New Windows.Controls.MenuItem()
            miIgnoreAll.Header = "Ignore All"
            miIgnoreAll.Command = EditingCommands.IgnoreSpellingError
            miIgnoreAll.CommandTarget = mainRTB
            cm.Items.Insert(rowCtr, miIgnoreAll)
            rowCtr += 1

            Dim sep4 As Windows.Controls.Separator
            sep4 = New Windows.Controls.Separator
            cm.Items.Insert(rowCtr, sep4)
            rowCtr += 1

        End If


        ' The editing section is always added. A MenuItem given a command and no Header shows the
        ' command's own text and shortcut, and is disabled when the command cannot execute.
        Dim sep2 As Windows.Controls.Separator
        sep2 = New Windows.Controls.Separator
        cm.Items.Insert(rowCtr, sep2)
        rowCtr += 1


        Dim miCut As New MenuItem
        miCut.Command = ApplicationCommands.Cut
        cm.Items.Insert(rowCtr, miCut)
        rowCtr += 1

        Dim miCopy As New MenuItem
        miCopy.Command = ApplicationCommands.Copy
        cm.Items.Insert(rowCtr, miCopy)
        rowCtr += 1

        Dim miPaste As New MenuItem
        miPaste.Command = ApplicationCommands.Paste
        cm.Items.Insert(rowCtr, miPaste)
        rowCtr += 1

        Dim cmsep As New Windows.Controls.Separator
        cm.Items.Insert(rowCtr, cmsep)
        rowCtr += 1

        Dim miDel As New MenuItem
        miDel.Command = ApplicationCommands.Delete
        cm.Items.Insert(rowCtr, miDel)
        rowCtr += 1

        Dim cmsep2 As New Windows.Controls.Separator
        cm.Items.Insert(rowCtr, cmsep2)
        rowCtr += 1

        Dim miSelectAll As New MenuItem
        miSelectAll.Command = ApplicationCommands.SelectAll
        cm.Items.Insert(rowCtr, miSelectAll)
        rowCtr += 1
    End Sub
    Private Sub addtodictionarysub()
        ' Opening with True appends, creating the file if it is missing, so each click adds one
        ' line holding the word captured in cmTR when the menu opened.
        Dim sww As New StreamWriter(dictpath, True)
        sww.WriteLine(cmTR.Text)
        sww.Flush()
        sww.Close()
    End Sub
    Public Sub applyColor(ByVal col As Color)
        Dim g As Brush
        ' A new brush is created on each call, and the same selection rule as the other formatting
        ' calls decides where the colour applies.
        g = New SolidColorBrush(col)
        Dim tr As New TextRange(mainRTB.Selection.Start, mainRTB.Selection.End)
        If tr.Text.Length > 0 Then
            tr.ApplyPropertyValue(TextElement.ForegroundProperty, g)
        Else
            mainRTB.Selection.ApplyPropertyValue(TextElement.ForegroundProperty, g)
        End If
        mainRTB.Focus()
    End Sub


End Class
