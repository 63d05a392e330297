' Holds one line-measuring exercise. A raw length is snapped to a whole number of steps of the
' chosen measuring unit, and the snapped length, the answer and the unit label are derived from
' it. MeasureToNearest selects the step, and CalculateSolution fills LineLength, Solution and Unit
' from RawLineLength through CalculateLineLength. Only RawLineLength goes through WriteXml and
' ReadXml, so CalculateSolution has to run again after reading to rebuild the other values.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Namespace Geometry

    Public Class MeasuringLinesValueSet : Implements ICloneable

        Private _rawLineLength As Integer
        ''' <summary>
        ''' Snapped length set by CalculateSolution: a whole multiple of the step, rounded to whole
        ''' raw units, and never below the minimum of the matched case.
        ''' </summary>
        Private _lineLength As Integer
        ''' <summary>
        ''' Must equal one of the Select Case strings in CalculateSolution exactly; any other value
        ''' leaves LineLength, Solution and Unit as they were.
        ''' </summary>
        Private _measureToNearest As String 'what unit is being measured to?
        ''' <summary>
        ''' Mixed-number answer; Nothing until CalculateSolution matches a case.
        ''' </summary>
        Private _solution As Fraction
        ''' <summary>
        ''' Empty from the constructor until a case sets it; every inch case sets a single
        ''' double-quote character.
        ''' </summary>
        Private _unit As String

#Region "Properties"


        Public Property RawLineLength() As Integer
            Get
                Return _rawLineLength
            End Get
            Set(ByVal value As Integer)
                _rawLineLength = value
            End Set
        End Property


        Public Property LineLength() As Integer
            Get
                Return _lineLength
            End Get
            Set(ByVal value As Integer)
                _lineLength = value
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


        Public Property Solution() As Fraction
            Get
                Return _solution
            End Get
            Set(ByVal value As Fraction)
                _solution = value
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


        '######
        Public Sub New()
            _unit = String.Empty
        End Sub
        '######


        '******************************************************************
        Public Sub CalculateSolution()

            ' Minimum snapped length for the matched case, passed to CalculateLineLength as its
            ' floor.
            Dim n As Integer
            Dim unitLength As Decimal
            Dim wholeNumberUnits As Integer
            Dim wholeNumberUnitsIncrement As Integer
            Dim wholeNumberSolution As Integer

            '        39.37 = 1 cm

            Select Case Me.MeasureToNearest
                ' Raw 200: 200 / 39.37 rounds to 5, and 5 * 39.37 = 196.85 rounds to a LineLength
                ' of 197. Dividing 197 / 39.37 rounds back to 5, so the answer is 5 cm with no
                ' fraction part.
                Case "cm"
                    n = 39
                    unitLength = 39.37D
                    Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, n)
                    wholeNumberUnits = CType(Me.LineLength / unitLength, Integer)
                    Me.Solution = New Fraction(0, 0, wholeNumberUnits)
                    Me.Unit = "cm"

                Case "mm"
                    n = 28
                    unitLength = 3.937D
                    Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, n)
                    wholeNumberUnits = CType(Me.LineLength / unitLength, Integer)
                    Me.Solution = New Fraction(0, 0, wholeNumberUnits)
                    Me.Unit = "mm"

                ' The inch cases use 100 raw units per inch, so each step is 100 divided by the
                ' fraction's denominator: 50, 25, 12.5 and 6.25.
                Case "1"""
                    n = 100
                    unitLength = 100
                    Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, n)
                    wholeNumberUnits = CType(Me.LineLength / unitLength, Integer)
                    Me.Solution = New Fraction(0, 0, wholeNumberUnits)
                    Me.Unit = """"

                Case "1/2"""
                    n = 50
                    unitLength = 50
                    Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, n)
                    ' Dividing the snapped length by the step gives the step count, because the
                    ' snapped length is already a multiple of it up to integer rounding.
                    wholeNumberUnitsIncrement = CType(Me.LineLength / unitLength, Integer) 'in halves
                    wholeNumberUnits = wholeNumberUnitsIncrement \ 2 'number of whole inches
                    wholeNumberSolution = CType(wholeNumberUnitsIncrement Mod 2, Integer) 'remaining halves
                    Me.Solution = New Fraction(wholeNumberSolution, 2, wholeNumberUnits)
                    Me.Solution.Normalize(True)
                    Me.Unit = """"

                ' Raw 137 snaps to 125, which is 5 quarters. 5 \ 4 gives 1 whole inch and 5 Mod 4
                ' leaves 1 quarter, so the Fraction receives 1, 4 and 1 before Normalize.
                Case "1/4"""
                    n = 25
                    unitLength = 25
                    Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, n)
                    wholeNumberUnitsIncrement = CType(Me.LineLength / unitLength, Integer) 'in quarters
                    wholeNumberUnits = wholeNumberUnitsIncrement \ 4 'number of whole inches
                    wholeNumberSolution = CType(wholeNumberUnitsIncrement Mod 4, Integer) 'remaining quarters
                    Me.Solution = New Fraction(wholeNumberSolution, 4, wholeNumberUnits)
                    Me.Solution.Normalize(True)
                    Me.Unit = """"

                ' Eighths and sixteenths keep a minimum of 25, so a very short raw length becomes
                ' 25 units, that is 2 eighths or 4 sixteenths.
                Case "1/8"""
                    n = 25
                    unitLength = 12.5D
                    Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, n)
                    wholeNumberUnitsIncrement = CType(Me.LineLength / unitLength, Integer) 'in eighths
                    wholeNumberUnits = wholeNumberUnitsIncrement \ 8 'number of whole inches
                    wholeNumberSolution = CType(wholeNumberUnitsIncrement Mod 8, Integer) 'remaining eighths
                    Me.Solution = New Fraction(wholeNumberSolution, 8, wholeNumberUnits)
                    Me.Solution.Normalize(True)
                    Me.Unit = """"

                Case "1/16"""
                    n = 25
                    unitLength = 6.25D
                    Me.LineLength = CalculateLineLength(Me.RawLineLength, unitLength, n)
                    wholeNumberUnitsIncrement = CType(Me.LineLength / unitLength, Integer) 'in sixteenths
                    wholeNumberUnits = wholeNumberUnitsIncrement \ 16 'number of whole inches
                    wholeNumberSolution = CType(wholeNumberUnitsIncrement Mod 16, Integer) 'remaining sixteenths
                    Me.Solution = New Fraction(wholeNumberSolution, 16, wholeNumberUnits)
                    Me.Solution.Normalize(True)
                    Me.Unit = """"

            End Select

        End Sub
        '******************************************************************


        '******************************************************************
        Private Shared Function CalculateLineLength(ByVal rawLineLength As Integer, ByVal unitLength As Decimal, ByVal minLineLength As Integer) As Integer

            Dim wholeNumberUnits As Integer
            Dim finalLineLength As Integer

            ' Integer / Decimal divides as Decimal, and CType to Integer rounds half to even. With
            ' a step of 50, raw 137 (2.74) gives 3, raw 75 (1.5) gives 2, and raw 125 (2.5) also
            ' gives 2.
            wholeNumberUnits = CType(rawLineLength / unitLength, Integer)
            ' Multiplying back lands on the nearest step boundary, rounded again to whole raw
            ' units. For a step of 12.5, three steps give 37.5 and then 38.
            finalLineLength = CType(wholeNumberUnits * unitLength, Integer)
            ' A raw length under half a step rounds to 0 steps; the floor keeps the result from
            ' being zero or shorter than the case minimum.
            If finalLineLength < minLineLength Then
                finalLineLength = minLineLength
            End If

            Return finalLineLength

        End Function
        '******************************************************************


        '******************************************************************
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

            ' A Nothing writer writes nothing and is returned unchanged. Only the raw length is
            ' stored; everything else is derived again later from the MeasureToNearest in force at
            ' that time.
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                ' Invariant culture keeps the number free of locale formatting, so ReadXml parses
                ' it the same way everywhere.
                writer.WriteAttributeString("rawLineLength", Me.RawLineLength.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If

            Return writer

        End Function
        '******************************************************************


        '******************************************************************
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

            ' Expects Current to sit on the valueSet element. The value of its first attribute is
            ' taken as the raw length, which matches WriteXml writing rawLineLength as its only
            ' attribute.
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Me.RawLineLength = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If

        End Sub
        '******************************************************************


        '############
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies fields one by one, so the copy shares the original's Fraction
            ' object in Solution until CalculateSolution assigns a new one.
            Return Me.MemberwiseClone()
        End Function
        '############

    End Class
End Namespace
