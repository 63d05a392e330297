Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

''' <summary>
''' Exercises that write a number in scientific notation: 45,200 = 4.52 × 10 to the 4th. Each
''' number is a coefficient from 1 up to 10 with CoefficientDecimalPlaces decimals (the last one
''' not zero) times a power of ten from ExponentLow to ExponentHigh.
''' </summary>
Public Class ScientificNotation
    Inherits ValueSetOperations(Of ScientificNotationValueSet)

#Region " Constructor "

    Public Sub New()
        ElementName = "ScientificNotation"
        Name = "Scientific Notation"
        Instructions.Text = "Write each number in scientific notation."
        HasAnswerBank = True
    End Sub

#End Region

#Region " Implemented "

    ''' <summary>
    ''' Each exercise gets up to 1001 draws to avoid a number already in the set; after that the
    ''' repeat is kept and counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim low As Integer = Utilities.CheckMinValue(ExponentLow, ExponentHigh)
        Dim high As Integer = ExponentHigh
        Dim places As Integer = CoefficientDecimalPlaces
        ' The coefficient is drawn as a whole number of places + 1 digits, from 10^places to
        ' 10^(places + 1) - 1, and then scaled.
        Dim digitsLow As Integer = CInt(Math.Pow(10, places))
        Dim digitsHigh As Integer = CInt(Math.Pow(10, places + 1)) - 1

        ValueSets.Clear()
        DuplicateCount = 0

        For x As Integer = 0 To NumberOfExercises - 1
            Dim number As Decimal
            For current As Integer = 0 To 1000
                Dim digits As Integer
                Do
                    digits = MyRandom.Next(digitsLow, digitsHigh + 1)
                Loop While places > 0 AndAlso digits Mod 10 = 0
                number = ScaleByPowerOfTen(digits, MyRandom.Next(low, high + 1) - places)
                If Not IsDuplicate(number) Then Exit For
                If current = 1000 Then DuplicateCount += 1
            Next

            Dim valueSet As New ScientificNotationValueSet
            valueSet.Number = number
            valueSet.DecimalPlaces = places
            valueSet.CalculateSolution()
            ValueSets.Add(valueSet)
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub
    Public Overrides Sub ExerciseSetUpdate()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    Public Overrides Sub CreateExercises()
        ' ExerciseIndex is the exercise's position in ValueSets, which EditItem uses as the
        ' answer bank index.
        Items.Clear()
        Dim exercise As ScientificNotationExercise
        For i As Integer = 0 To ValueSets.Count - 1
            exercise = New ScientificNotationExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub
    Protected Overrides Function ReadValueSet(ByVal iterator As XPathNodeIterator) As ScientificNotationValueSet
        Dim valueSet As New ScientificNotationValueSet
        valueSet.ReadXml(iterator)
        valueSet.CalculateSolution()
        Return valueSet
    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' The -10 to 15 limit, applied by the grid's validator, keeps every number inside the range
    ''' and precision of Decimal.
    ''' </summary>
    Private _exponentHigh As Integer = 6
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -10, 15)> _
    Public Property ExponentHigh() As Integer
        Get
            Return _exponentHigh
        End Get
        Set(ByVal value As Integer)
            _exponentHigh = value
        End Set
    End Property

    Private _exponentLow As Integer = -4
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -10, 15)> _
    Public Property ExponentLow() As Integer
        Get
            Return _exponentLow
        End Get
        Set(ByVal value As Integer)
            _exponentLow = value
        End Set
    End Property

    Private _coefficientDecimalPlaces As Integer = 2
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 6)> _
    Public Property CoefficientDecimalPlaces() As Integer
        Get
            Return _coefficientDecimalPlaces
        End Get
        Set(ByVal value As Integer)
            _coefficientDecimalPlaces = value
        End Set
    End Property

#End Region

#Region " Overrides "

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim catGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim property1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        catGeneral = GetSecondaryProperties(propGrid)

        Dim exponentValues As String = _
            (-10).ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            15.ToString("N0", CultureInfo.CurrentCulture)

        property1 = propGrid.AppendProperty(catGeneral, GetType(Integer), "Exponent High", Me, "ExponentHigh", "")
        property1.Property.Comment = "Sets the highest power of ten. Valid values: " & exponentValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catGeneral, GetType(Integer), "Exponent Low", Me, "ExponentLow", "")
        property1.Property.Comment = "Sets the lowest power of ten. Valid values: " & exponentValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        property1 = propGrid.AppendProperty(catGeneral, GetType(Integer), "Decimal Places", Me, "CoefficientDecimalPlaces", "")
        property1.Property.Comment = "Sets the number of decimal places in the coefficient. Valid values: 0 to 6"
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " Methods - Private "

    ''' <summary>
    ''' Multiplies or divides by ten one step at a time, which Decimal does exactly: 452 with a
    ''' power of -5 gives 0.00452.
    ''' </summary>
    Private Shared Function ScaleByPowerOfTen(ByVal value As Decimal, ByVal power As Integer) As Decimal
        For i As Integer = 1 To Math.Abs(power)
            If power > 0 Then
                value *= 10D
            Else
                value /= 10D
            End If
        Next
        Return value
    End Function

    Private Function IsDuplicate(ByVal number As Decimal) As Boolean
        For Each valueSet As ScientificNotationValueSet In ValueSets
            If valueSet.Number = number Then Return True
        Next
        Return False
    End Function

#End Region

End Class
