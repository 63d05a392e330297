' Provides helpers for loading equation files and for laying out and drawing algebra expressions.
' A module checks file paths, loads XML documents, builds a fixed list of expression patterns, and
' tests whether a loaded file's Info element names a given activity. ComponentGroup keeps a
' fraction's numerator, denominator and non-fractional DisplayComponents in three lists and
' positions them around a fraction line. Callers are expected to run Refresh, then CalculateWidth
' and CalculateHeight, then SetLocationLeft and SetLocationTop, before Draw. The later steps read
' widths, heights and _componentHeight that the earlier steps store.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Reflection
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Algebra

''' <summary>
''' Friend, so these helpers are visible only inside this assembly.
''' </summary>
Friend Module EquationsIUtilities

    ''' <summary>
    ''' Returns the path unchanged when it names an existing file, otherwise String.Empty; in Visual
    ''' Basic a Nothing path also equals String.Empty here, so it too yields String.Empty.
    ''' </summary>
    Public Function VerifyFilePath(ByVal filePath As String) As String
        If filePath = String.Empty Then
            Return String.Empty
        Else
            If Not (File.Exists(filePath)) Then
                Return String.Empty
            End If
        End If
        Return filePath
    End Function

    ''' <summary>
    ''' Opens the file read-only and parses it, returning Nothing instead of throwing when the path
    ''' is bad, the file cannot be opened, or the content is not well-formed XML.
    ''' </summary>
    Public Function GetXmlDocument(ByVal filePath As String) As XmlDocument
        Dim document As New XmlDocument

        Dim fStream As FileStream
        ' The more specific exceptions are caught before their base types (ArgumentException,
        ' IOException), so each Catch is reachable; every open failure returns Nothing.
        Try
            ' FileShare.None opens the file exclusively, so a file already held open by another
            ' process raises IOException and gives Nothing.
            fStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch argNullEx As ArgumentNullException
            Return Nothing
        Catch argOutOfRangeEx As ArgumentOutOfRangeException
            Return Nothing
        Catch argEx As ArgumentException
            Return Nothing
        Catch uaEx As UnauthorizedAccessException
            Return Nothing
        Catch notSupportedEx As NotSupportedException
            Return Nothing
        Catch dirNFEx As DirectoryNotFoundException
            Return Nothing
        Catch pathEx As PathTooLongException
            Return Nothing
        Catch fileNFEx As FileNotFoundException
            Return Nothing
        Catch ioEx As IOException
            Return Nothing
        End Try

        Try
            ' On an XmlException the stream is closed before returning Nothing, so a malformed
            ' file is not left locked.
            document.Load(fStream)
        Catch exXml As XmlException
            fStream.Close()
            Return Nothing
        End Try

        ' Closing after a successful Load is safe because the XmlDocument keeps the parsed tree in
        ' memory.
        fStream.Close()

        Return document

    End Function

    ''' <summary>
    ''' Builds a new list of 48 PatternItems on every call, in a fixed order; callers can change the
    ''' returned list without touching later calls.
    ''' </summary>
    Public Function GetDefaultPatterns() As TCollection(Of PatternItem)
        Dim patterns As New TCollection(Of PatternItem)
        Dim pattern As PatternItem

        ' Only the first four patterns are marked Active; every later item keeps whatever Active
        ' value a new PatternItem starts with.
        pattern = New PatternItem
        pattern.Value = "v + n"
        pattern.Active = True
        patterns.Add(pattern)

        ' The same variable is reused, but each New creates a separate item, so the list holds
        ' distinct objects.
        pattern = New PatternItem
        pattern.Value = "v - n"
        pattern.Active = True
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + v"
        pattern.Active = True
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n - v"
        pattern.Active = True
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v + n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v - n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + n * v"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + v * n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v + v"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v - v"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * (n + v)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * (n - v)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v + d"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "d * v + d"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "v + d + n * v"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v + n * v - n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v + n - n * v"
        patterns.Add(pattern)


        pattern = New PatternItem
        pattern.Value = "n * v + n * v + n * v"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v - n + n * v"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + (n * v + n)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * v + n + (n * v - n)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * (n * v - n) + n * (n + v)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "(n * v + n) + (n * v - n)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "(n * v + n) + (n * v + n)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + (n * v + n) - n + (n * v)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "(n + n * v) + (n * v - n) - (n + n * v)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "ne + ve"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "ve + v - n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n * ve + n * ve"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "(ve + n) - n * (n + v)"
        patterns.Add(pattern)




        ' Additional patterns to match custom equations.

        pattern = New PatternItem
        pattern.Value = "nv + n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "v(n + v)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n(vn)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "(vn)(nv)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n / v + n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "(vn)e"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n / v"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "v / n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n / (v + n)"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "(v + n) / n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "{n + v} / {v + n}"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "{n + n } / {v + n}"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + {n} / {v} + ne"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + {n + v} / {v * n} - n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "{n} / {v}"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "{v} / {n}"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "{v} / {n} + n"
        patterns.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "n + {v} / {n}"
        patterns.Add(pattern)


        ' The first 30 entries are the standard patterns and the final 18 come from the additional
        ' block.
        Return patterns
    End Function

    ''' <summary>
    ''' Returns True only when the first Info element in the document, in the namespace given below,
    ''' has an "activity" child whose text equals matchFileType.
    ''' </summary>
    Public Function FileIsMatch(ByVal navigator As XPathNavigator, ByVal matchFileType As String) As Boolean
        Dim iterator As XPathNodeIterator
        'TRUE for all pages
        iterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)

        ' No Info element anywhere under the navigator means the file cannot match.
        If Not iterator.MoveNext() Then Return False

        ' Only element children of the first Info element are examined; deeper descendants are
        ' ignored.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        Dim activity As String = String.Empty


        If iterator.Count > 0 Then
            While iterator.MoveNext = True
                ' Name is the qualified name, so a prefixed "activity" element would not be
                ' matched by this Case.
                Select Case iterator.Current.Name()

                    Case "activity"
                        ' If several activity elements exist, the last one read wins because each
                        ' assignment overwrites the previous.
                        activity = iterator.Current.Value()

                End Select
            End While
        End If

        ' Compares the whole activity text with matchFileType, so a partial match returns False.
        If Not (activity = matchFileType) Then Return False
        Return True
    End Function

End Module


''' <summary>
''' Lays out one expression group: non-fractional components on a single line, or numerator and
''' denominator components stacked around a fraction line, all measured and placed in unzoomed
''' coordinates.
''' </summary>
Public Class ComponentGroup
    Implements ICloneable

    ''' <summary>
    ''' Set by CalculateHeight to the height of the last non-empty list checked (denominator, else
    ''' numerator, else non-fractional), and read by SetLocationTop to place the fraction line.
    ''' </summary>
    Dim _componentHeight As Integer
    ''' <summary>
    ''' These three widths are stored by CalculateWidth and later used by SetLocationLeft to centre
    ''' the numerator and denominator.
    ''' </summary>
    Dim _nonFractionalWidth As Integer
    Dim _numeratorWidth As Integer
    Dim _denominatorWidth As Integer

    ''' <summary>
    ''' Its Width is added to the denominator height and top offset, and its ends are set by the
    ''' location methods.
    ''' </summary>
    Dim _fractionLine As New XLine
    Dim _nonFractionalComponents As New TCollection(Of DisplayComponent)
    Dim _numeratorComponents As New TCollection(Of DisplayComponent)
    Dim _denominatorComponents As New TCollection(Of DisplayComponent)

    Dim _left, _width, _height, _top As Integer

    Public ReadOnly Property NonFractionalComponents() As TCollection(Of DisplayComponent)
        Get
            Return _nonFractionalComponents
        End Get
    End Property
    Public ReadOnly Property NumeratorComponents() As TCollection(Of DisplayComponent)
        Get
            Return _numeratorComponents
        End Get
    End Property
    Public ReadOnly Property DenominatorComponents() As TCollection(Of DisplayComponent)
        Get
            Return _denominatorComponents
        End Get
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    ''' <summary>
    ''' Measures every component with the given font and color, except exponents, which get a font
    ''' at 60 percent of the size; for example, a 10 pt font gives exponents 6 pt.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)
        Dim component As DisplayComponent

        ' Adjust font for exponents.
        Dim lowerFontSize As Single = CSng(font.Size * 0.6)
        Dim lowerFont As New Font(font.Name, lowerFontSize, font.Style)

        ' Refresh and calculate dimensions.
        For Each component In NonFractionalComponents
            If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                component.Refresh(lowerFont, color)
            Else
                component.Refresh(font, color)
            End If
        Next
        For Each component In NumeratorComponents
            If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                component.Refresh(lowerFont, color)
            Else
                component.Refresh(font, color)
            End If
        Next
        For Each component In DenominatorComponents
            If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                component.Refresh(lowerFont, color)
            Else
                component.Refresh(font, color)
            End If
        Next

        lowerFont.Dispose()
    End Sub

    ''' <summary>
    ''' The group width is the widest of the three rows; for example, a 40-wide numerator, a 60-wide
    ''' denominator and no non-fractional part give 60.
    ''' </summary>
    Public Function CalculateWidth() As Integer
        _nonFractionalWidth = AcquireWidth(NonFractionalComponents)
        _numeratorWidth = AcquireWidth(NumeratorComponents)
        _denominatorWidth = AcquireWidth(DenominatorComponents)

        Dim componentWidth As Integer
        componentWidth = _denominatorWidth
        If _numeratorWidth > componentWidth Then
            componentWidth = _numeratorWidth
        End If
        If _nonFractionalWidth > componentWidth Then
            componentWidth = _nonFractionalWidth
        End If
        Width = componentWidth
        Return componentWidth
    End Function

    ''' <summary>
    ''' Sums the widths plus the padding that SetComponentsLocationLeft inserts, so measured width
    ''' and placement agree: 8 extra per symbol and 2 per exponent.
    ''' </summary>
    Private Shared Function AcquireWidth(ByVal components As TCollection(Of DisplayComponent)) As Integer
        Dim totalWidth As Integer
        Dim component As DisplayComponent
        For Each component In components
            ' Symbol is tested first, so a component that is both a symbol and an exponent gets
            ' only the 8-pixel symbol padding.
            If component.Symbol = True Then
                totalWidth += component.Width + 8
            Else
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    totalWidth += component.Width + 2
                Else
                    totalWidth += component.Width
                End If
            End If
        Next
        Return totalWidth
    End Function

    ''' <summary>
    ''' Takes each row's height from its first component only, and returns the larger of numerator
    ''' plus denominator and the non-fractional height.
    ''' </summary>
    Public Function CalculateHeight() As Integer
        Dim nonFractionalHeight, numeratorHeight, denominatorHeight As Integer

        If NonFractionalComponents.Count > 0 Then
            nonFractionalHeight = NonFractionalComponents(0).Height
            _componentHeight = nonFractionalHeight
        End If

        If NumeratorComponents.Count > 0 Then
            numeratorHeight = NumeratorComponents(0).Height
            _componentHeight = numeratorHeight
        End If
        If DenominatorComponents.Count > 0 Then
            ' The denominator row includes the fraction line's Width; for example, rows 20 high
            ' with a line width of 2 give 20 + 22 = 42 for the group.
            denominatorHeight = DenominatorComponents(0).Height + _fractionLine.Width
            _componentHeight = denominatorHeight
        End If

        Dim groupHeight As Integer
        ' When every list is empty, all heights stay zero and the group height is zero.
        If numeratorHeight + denominatorHeight > nonFractionalHeight Then
            groupHeight = numeratorHeight + denominatorHeight
        Else
            groupHeight = nonFractionalHeight
        End If
        Height = groupHeight
        Return groupHeight
    End Function

    ''' <summary>
    ''' Requires CalculateWidth to have run first, because it centres the rows using Width and the
    ''' stored row widths.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Dim numeratorStartLeft, denominatorStartLeft As Integer

        Me.Left = left
        SetComponentsLocationLeft(left, NonFractionalComponents)

        ' For example, left 100, Width 60 and a numerator 40 wide give 100 + 30 - 20 = 110; a
        ' 60-wide denominator starts at 100.
        numeratorStartLeft = (left + (Width \ 2)) - (_numeratorWidth \ 2)
        denominatorStartLeft = (left + (Width \ 2)) - (_denominatorWidth \ 2)

        SetComponentsLocationLeft(numeratorStartLeft, NumeratorComponents)
        SetComponentsLocationLeft(denominatorStartLeft, DenominatorComponents)

        ' The line runs from the group's left edge to 3 pixels past its width, while the
        ' non-fractional row starts at left without centring.
        _fractionLine.X1 = left
        _fractionLine.X2 = left + Width + 3
    End Sub

    ''' <summary>
    ''' Walks left to right, adding 4 pixels on each side of a symbol and 2 before an exponent, then
    ''' advancing by the component's width.
    ''' </summary>
    Private Shared Sub SetComponentsLocationLeft(ByVal left As Integer, ByVal components As TCollection(Of DisplayComponent))
        Dim runningLeft As Integer = left
        For Each component As DisplayComponent In components
            If component.Symbol = True Then
                runningLeft += 4
                component.Left = runningLeft
                runningLeft += 4
            Else
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    runningLeft += 2
                    component.Left = runningLeft
                Else
                    component.Left = runningLeft
                End If
            End If
            runningLeft += component.Width
        Next
    End Sub

    ''' <summary>
    ''' Requires CalculateHeight to have run first, because it places the rows around half of
    ''' _componentHeight.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Dim numeratorStartTop, denominatorStartTop As Integer

        Me.Top = top
        ' Integer division binds before addition; for example, top 50 and _componentHeight 22 give
        ' numerator top 39 and denominator start 61.
        numeratorStartTop = (top + _componentHeight \ 2) - _componentHeight
        denominatorStartTop = top + _componentHeight \ 2

        For Each component As DisplayComponent In NonFractionalComponents
            component.Top = top
        Next
        For Each component As DisplayComponent In NumeratorComponents
            component.Top = numeratorStartTop
        Next
        For Each component As DisplayComponent In DenominatorComponents
            ' Denominator components sit below the line by its Width, so they do not overlap it.
            component.Top = denominatorStartTop + _fractionLine.Width
        Next

        ' The fraction line is horizontal at the denominator's starting top.
        _fractionLine.Y1 = denominatorStartTop
        _fractionLine.Y2 = denominatorStartTop
    End Sub

    ''' <summary>
    ''' Shifts the group, every component and the line by the same amount without measuring again,
    ''' so the relative layout is kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment

        For Each component As DisplayComponent In NumeratorComponents
            component.Left = component.Left + leftAdjustment
        Next
        For Each component As DisplayComponent In DenominatorComponents
            component.Left = component.Left + leftAdjustment
        Next
        For Each component As DisplayComponent In NonFractionalComponents
            component.Left = component.Left + leftAdjustment
        Next
        _fractionLine.X1 += leftAdjustment
        _fractionLine.X2 += leftAdjustment
    End Sub
    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft; it moves everything by topAdjustment and keeps
    ''' relative positions.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment

        For Each component As DisplayComponent In NumeratorComponents
            component.Top = component.Top + topAdjustment
        Next
        For Each component As DisplayComponent In DenominatorComponents
            component.Top = component.Top + topAdjustment
        Next
        For Each component As DisplayComponent In NonFractionalComponents
            component.Top = component.Top + topAdjustment
        Next
        _fractionLine.Y1 += topAdjustment
        _fractionLine.Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' Changes only colors; sizes and positions stay as they were, so no new layout is needed.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
        For Each component As DisplayComponent In NumeratorComponents
            component.Color = color
        Next
        For Each component As DisplayComponent In DenominatorComponents
            component.Color = color
        Next
        For Each component As DisplayComponent In NonFractionalComponents
            component.Color = color
        Next
        _fractionLine.Color = color
    End Sub

    ''' <summary>
    ''' Only numerator components receive the caller's drawKey value; denominator and non-fractional
    ''' components always get False.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Draw components.
        For Each component As DisplayComponent In NumeratorComponents
            component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        For Each component As DisplayComponent In DenominatorComponents
            component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False)
        Next
        For Each component As DisplayComponent In NonFractionalComponents
            component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False)
        Next

        'fraction line
        If DenominatorComponents.Count > 0 Then
            ' The line is drawn only when a denominator exists, so a non-fractional group shows no
            ' line.
            _fractionLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    ''' <summary>
    ''' Clone for duplicating in the UI
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim groupClone As ComponentGroup
        ' MemberwiseClone copies the integer layout fields but shares references, so the next
        ' lines replace the three lists and the line with their own Clone results.
        groupClone = CType(MemberwiseClone(), ComponentGroup)
        groupClone._nonFractionalComponents = CType(NonFractionalComponents.Clone, TCollection(Of DisplayComponent))
        groupClone._numeratorComponents = CType(NumeratorComponents.Clone, TCollection(Of DisplayComponent))
        groupClone._denominatorComponents = CType(DenominatorComponents.Clone, TCollection(Of DisplayComponent))
        groupClone._fractionLine = CType(_fractionLine.Clone(), XLine)
        Return groupClone
    End Function
End Class

''' <summary>
''' Holds one piece of an expression, with its text, its type, whether it is a symbol, and its
''' measured size and position, which ComponentGroup reads and sets during layout.
''' </summary>
Public Class DisplayComponent
    Implements ICloneable

    Dim _displaytype As AlgebraComponentTypeEnumeration
    Dim _symbol As Boolean
    Dim _value As String = String.Empty

    Dim _displayValue As String = String.Empty
    Dim _font As Font
    Dim _color As Color
    Dim _width As Integer
    Dim _height As Integer
    Dim _left As Integer
    Dim _top As Integer

    ''' <summary>
    ''' Group and Level are only stored and returned here; the layout and drawing code shown does
    ''' not read them.
    ''' </summary>
    Dim _group As Integer
    Dim _level As Integer


    Public Property DisplayType() As AlgebraComponentTypeEnumeration
        Get
            Return _displaytype
        End Get
        Set(ByVal value As AlgebraComponentTypeEnumeration)
            _displaytype = value
        End Set
    End Property
    Public Property Symbol() As Boolean
        Get
            Return _symbol
        End Get
        Set(ByVal value As Boolean)
            _symbol = value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property
    Public Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal value As String)
            _displayValue = value
        End Set
    End Property
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Group() As Integer
        Get
            Return _group
        End Get
        Set(ByVal value As Integer)
            _group = value
        End Set
    End Property
    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets type and text only; Width and Height stay zero until Refresh measures the component.
    ''' </summary>
    Public Sub New(ByVal type As AlgebraComponentTypeEnumeration, ByVal value As String)
        Me.DisplayType = type
        Me.Value = value
    End Sub

    ''' <summary>
    ''' Stores the font and color before measuring, because CalculateDimensions reads Me.Font and
    ''' Me.Value.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)
        Me.Font = font
        Me.Color = color

        CalculateDimensions()



    End Sub

    ''' <summary>
    ''' Width must be computed first, because the height call uses twice the width as an argument.
    ''' </summary>
    Private Sub CalculateDimensions()
        Me.Width = GetStringWidthExact(Me.Value, Me.Font)
        Me.Height = GetStringHeight(Me.Value, Me.Font, Me.Width * 2)
    End Sub

    ''' <summary>
    ''' Draws Value at the zoomed position; position and font size are multiplied by zoom, while the
    ''' offsets are subtracted afterwards in screen units.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If


        Dim myBrush As SolidBrush = New SolidBrush(Me.Color)
        Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        ' For example, Left 100, zoom 1.5 and offsetLeft 20 give x = 100 * 1.5 - 20 = 130.
        Dim x As Single = Me.Left * zoom - offsetLeft
        Dim y As Single = Me.Top * zoom - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom
        Dim rectf As New RectangleF(x, y, width, height)


        ' Works on a copy so the caller's StringFormat keeps its own alignment settings.
        Dim copyformat As StringFormat = CType(myStringFormat.Clone, StringFormat)
        copyformat.Alignment = StringAlignment.Near
        copyformat.LineAlignment = StringAlignment.Near

        ' With Near alignment on both axes, the text's top-left corner sits at (x, y).
        graphics.DrawString(Me.Value, myFont, myBrush, x, y, copyformat)
        myBrush.Dispose()
        myFont.Dispose()
        copyformat.Dispose()

    End Sub

    ''' <summary>
    ''' MemberwiseClone is a shallow copy, so the clone shares the same Font object with the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim dCopy As DisplayComponent
        dCopy = CType(MemberwiseClone(), DisplayComponent)
        Return dCopy
    End Function

End Class

End Namespace
