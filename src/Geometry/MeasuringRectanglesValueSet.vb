' Holds the data and computed answers for one measuring-rectangles exercise. Raw base sizes come
' from the editor or from XML. SetDimensions snaps them to a pixel grid for the chosen measuring
' unit and expresses width and height as unit counts. Those counts are either whole numbers or
' mixed fractions whose denominator is the number of sub-steps per inch. CalculatePerimeterArea
' then derives the perimeter and area from those two fractions, so it must follow SetDimensions.
' Only the base sizes are written to XML.
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Geometry
Public Class MeasuringRectanglesValueSet
    Implements ICloneable

#Region "Internal values set from external constructor"
    ''' <summary>
    ''' Raw pixel sizes as entered. They are not snapped to any unit.
    ''' </summary>
    Private _baseWidth As Integer
    Private _baseHeight As Integer
#End Region

#Region "Internal values computed"
    ''' <summary>
    ''' Pixel sizes after snapping to whole unit steps and applying the minimum. These values are
    ''' what get drawn.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
#End Region

#Region "Non constructor values"
    ''' <summary>
    ''' Chooses the case in SetDimensions. A value matching no case leaves every computed value
    ''' unchanged.
    ''' </summary>
    Private _measureToNearest As String
#End Region

#Region "Calculated solution"
    Private _solutionWidth As Fraction
    Private _solutionHeight As Fraction
    Private _solutionPerimeter As Fraction
    Private _solutionArea As Fraction
#End Region

#Region "Measurements"
    ''' <summary>
    ''' Display text for the unit. The inch cases set it to a double-quote character.
    ''' </summary>
    Private _unit As String = String.Empty
#End Region

#Region "Perimeter, Area"
    ''' <summary>
    ''' Both answers are shown by default.
    ''' </summary>
    Private _perimeter As Boolean = True
    Private _area As Boolean = True
#End Region

#Region "Base properties"
    Public Property BaseWidth() As Integer
        Get
            Return _baseWidth
        End Get
        Set(ByVal value As Integer)
            _baseWidth = value
        End Set
    End Property
    Public Property BaseHeight() As Integer
        Get
            Return _baseHeight
        End Get
        Set(ByVal value As Integer)
            _baseHeight = value
        End Set
    End Property
#End Region

#Region "Measure to nearest properties"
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
    Public Property MeasureToNearest() As String
        Get
            Return _measureToNearest
        End Get
        Set(ByVal value As String)
            _measureToNearest = value
        End Set
    End Property
#End Region

#Region "Solution properties"
    Public Property SolutionWidth() As Fraction
        Get
            Return _solutionWidth
        End Get
        Set(ByVal value As Fraction)
            _solutionWidth = value
        End Set
    End Property
    Public Property SolutionHeight() As Fraction
        Get
            Return _solutionHeight
        End Get
        Set(ByVal value As Fraction)
            _solutionHeight = value
        End Set
    End Property
    Public Property SolutionPerimeter() As Fraction
        Get
            Return _solutionPerimeter
        End Get
        Set(ByVal value As Fraction)
            _solutionPerimeter = value
        End Set
    End Property
    Public Property SolutionArea() As Fraction
        Get
            Return _solutionArea
        End Get
        Set(ByVal value As Fraction)
            _solutionArea = value
        End Set
    End Property
    Public Property Unit() As String
        Get
            Return _unit
        End Get
        Set(ByVal value As String)
            _unit = value
        End Set
    End Property
#End Region

#Region "Perimeter, Area"
    Public Property Perimeter() As Boolean
        Get
            Return _perimeter
        End Get
        Set(ByVal value As Boolean)
            _perimeter = value
        End Set
    End Property
    Public Property Area() As Boolean
        Get
            Return _area
        End Get
        Set(ByVal Value As Boolean)
            _area = Value
        End Set
    End Property
#End Region

#Region "Other methods"
    ''' <summary>
    ''' Each case passes the minimum pixel size, the pixels per counted step and the sub-steps per
    ''' whole unit. Inch cases use 100 px per inch, so "1/8" counts steps of 12.5 px in eighths.
    ''' Centimeters and millimeters count whole units (0 sub-steps) at 39.37 and 3.937 px.
    ''' </summary>
    Public Sub SetDimensions()
        Select Case MeasureToNearest
            Case "cm"
                'Pixels per unit: 39.37
                Me.CalculateDimensions(39, 39.37D, 0)
                Me.Unit = "cm"
            Case "mm"
                'Pixels per unit: 3.937
                Me.CalculateDimensions(28, 3.937D, 0)
                Me.Unit = "mm"
            ' The case strings end in an escaped double quote, the inch mark.
            Case "1"""
                Me.CalculateDimensions(100, 100, 0)
                Me.Unit = """"
            Case "1/2"""
                Me.CalculateDimensions(50, 50, 2)
                Me.Unit = """"
            Case "1/4"""
                Me.CalculateDimensions(25, 25, 4)
                Me.Unit = """"
            Case "1/8"""
                Me.CalculateDimensions(25, 12.5D, 8)
                Me.Unit = """"
            Case "1/16"""
                Me.CalculateDimensions(25, 6.25D, 16)
                Me.Unit = """"
        End Select
    End Sub
    ''' <summary>
    ''' Perimeter is 2(w + h) and area is w × h, each normalized. For example, w = 1 1/2 and h = 1
    ''' give P = 5 and A = 1 1/2. Both read the current solution fractions, so SetDimensions must
    ''' run first.
    ''' </summary>
    Public Sub CalculatePerimeterArea()
        Me.SolutionPerimeter = SolutionWidth + SolutionHeight + SolutionWidth + SolutionHeight
        Me.SolutionPerimeter.Normalize(True)
        Me.SolutionArea = Me.SolutionWidth * Me.SolutionHeight
        Me.SolutionArea.Normalize(True)
    End Sub
#End Region

#Region "Helpers"
    Private Sub CalculateDimensions(ByVal minDimension As Integer, ByVal unitLength As Decimal, ByVal secondaryUnits As Integer)
        CalculateWidth(minDimension, unitLength, secondaryUnits)
        CalculateHeight(minDimension, unitLength, secondaryUnits)
    End Sub
    ''' <summary>
    ''' Snaps the width, then counts steps in it. Converting to Integer rounds to the nearest value,
    ''' with ties to even. For example, with "1/4" and a base of 130, the snapped width is 125,
    ''' giving 5 steps. That makes cardinal 1 with remainder 1 over 4, so the answer is 1 1/4. With
    ''' 0 sub-steps, the numerator and denominator stay 0 and the step count is the whole part. The
    ''' same happens when units is 0.
    ''' </summary>
    Private Sub CalculateWidth(ByVal minDimension As Integer, ByVal unitLength As Decimal, ByVal secondaryUnits As Integer)
        Me.Width = MeasuringRectanglesValueSet.CalculateDimension(BaseWidth, unitLength, minDimension)
        Dim theDenominator As Integer, theNumerator As Integer
        Dim units As Integer = CType(Me.Width / unitLength, Integer)
        Dim cardinal As Integer
        If secondaryUnits > 0 Then
            cardinal = units \ secondaryUnits
            If units - cardinal > 0 Then
                theNumerator = units Mod secondaryUnits
                theDenominator = secondaryUnits
            End If
        Else
            cardinal = units
        End If
        Me.SolutionWidth = New Fraction(theNumerator, theDenominator, cardinal)
        Me.SolutionWidth.Normalize(True)
    End Sub
    ''' <summary>
    ''' Same steps as CalculateWidth, applied to the base height.
    ''' </summary>
    Private Sub CalculateHeight(ByVal minDimension As Integer, ByVal unitLength As Decimal, ByVal secondaryUnits As Integer)
        Me.Height = MeasuringRectanglesValueSet.CalculateDimension(BaseHeight, unitLength, minDimension)
        Dim theDenominator As Integer, theNumerator As Integer
        Dim units As Integer = CType(Me.Height / unitLength, Integer)
        Dim cardinal As Integer
        If secondaryUnits > 0 Then
            cardinal = units \ secondaryUnits
            If units - cardinal > 0 Then
                theNumerator = units Mod secondaryUnits
                theDenominator = secondaryUnits
            End If
        Else
            cardinal = units
        End If
        Me.SolutionHeight = New Fraction(theNumerator, theDenominator, cardinal)
        Me.SolutionHeight.Normalize(True)
    End Sub
    ''' <summary>
    ''' Rounds to the nearest whole step, then applies the minimum. For example, in "mm", a base of
    ''' 10 gives 10 / 3.937 ≈ 2.54, which rounds to 3. That gives 11.811, which rounds to 12 and is
    ''' raised to 28. Because 28 is not a whole multiple of 3.937, the later unit count rounds
    ''' again, to 7.
    ''' </summary>
    Private Shared Function CalculateDimension(ByVal rawDimension As Integer, ByVal unitLength As Decimal, ByVal minDimension As Integer) As Integer
        'Round the width to nearest unit width.
        Dim units As Integer = CType(rawDimension / unitLength, Integer)
        CalculateDimension = CType(units * unitLength, Integer)
        If CalculateDimension < minDimension Then CalculateDimension = minDimension
    End Function
#End Region

#Region "XML methods"
    ''' <summary>
    ''' Writes only the two base sizes, in invariant culture. Snapped sizes, unit choice, flags and
    ''' solutions are not written here. A null writer is returned as is, with nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")

            'Attributes.
            writer.WriteAttributeString("baseWidth", Me.BaseWidth.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("baseHeight", Me.BaseHeight.ToString(CultureInfo.InvariantCulture))

            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Reads attributes by position, not name: the first becomes the width and the second the
    ''' height. This matches the order WriteXml uses. The iterator's current node is left on the
    ''' last attribute.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            'Read attributes.
            iterator.Current.MoveToFirstAttribute()
            Me.BaseWidth = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.BaseHeight = IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub
#End Region

#Region "IClone"
    ''' <summary>
    ''' Copies the fields member by member. The Fraction values get no further copying here.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim result As MeasuringRectanglesValueSet = Me.MemberwiseClone
        Return result
    End Function
#End Region

End Class
End Namespace
