' Holds one unit-conversion problem between metric and US customary or imperial units, and
' computes its answer. A caller sets the two unit symbols, the value, ConversionDirection and
' ConversionType, then calls CalculateSolution. CalculateSolution picks length, mass or volume
' from the source unit symbol and hands off to one private converter, filling ValueConversion,
' FormattedQuestion and FormattedSolution. Each converter multiplies two table factors: one scales
' the source unit to a common base, the other scales from that base to the target. WriteXml and
' ReadXml persist only the two units and the value, relying on attribute order.
Namespace MetricConversion
    Public Class MetricConversionValueSet
        Implements ICloneable


#Region "Private Class Level Variables"
        ''' <summary>
        ''' Both unit symbols start empty, so an unset unit matches no Select Case branch and no
        ''' conversion runs.
        ''' </summary>
        Private _unitMetric As String = String.Empty
        Private _unitUS As String = String.Empty
        ''' <summary>
        ''' _valueConvert is the input amount in the source unit; _valueConversion is the amount in
        ''' the target unit, which stays stale until CalculateSolution runs.
        ''' </summary>
        Private _valueConvert As Decimal
        Private _valueConversion As Decimal
        ''' <summary>
        ''' Stays Nothing until CalculateSolution builds it, and then holds only the rounded number,
        ''' with no unit symbol appended.
        ''' </summary>
        Private _formattedSolution As String

        Private _formattedQuestion As String
        ''' <summary>
        ''' Defaults to 0, so unless it is set the solution is rounded to a whole number; Math.Round
        ''' rejects values outside 0 to 28.
        ''' </summary>
        Private _maxDecimalPlaces As Integer
        ''' <summary>
        ''' Compared against ConversionDirectionEnum.MetricToUS: 0 converts metric to US, and any
        ''' other value converts US to metric.
        ''' </summary>
        Private _conversionDirection As Integer
        ''' <summary>
        ''' 0 selects US customary factors and any other value selects imperial ones, both for
        ''' volume and for the ton.
        ''' </summary>
        Private _conversionType As Integer

#End Region

#Region "Public Class Level Properties"
        Public Property UnitMetric() As String
            Get
                Return _unitMetric
            End Get
            Set(ByVal value As String)
                _unitMetric = value
            End Set
        End Property

        Public Property UnitUS() As String
            Get
                Return _unitUS
            End Get
            Set(ByVal value As String)
                _unitUS = value
            End Set
        End Property

        Public Property ValueConvert() As Decimal
            Get
                Return _valueConvert
            End Get
            Set(ByVal value As Decimal)
                _valueConvert = value
            End Set
        End Property

        Public Property ValueConversion() As Decimal
            Get
                Return _valueConversion
            End Get
            Set(ByVal value As Decimal)
                _valueConversion = value
            End Set
        End Property

        Public Property FormattedSolution() As String
            Get
                Return _formattedSolution
            End Get
            Set(ByVal value As String)
                _formattedSolution = value
            End Set
        End Property

        Public Property FormattedQuestion() As String
            Get
                Return _formattedQuestion
            End Get
            Set(ByVal value As String)
                _formattedQuestion = value
            End Set
        End Property

        Public Property MaxDecimalPlaces() As Integer
            Get
                Return _maxDecimalPlaces
            End Get
            Set(ByVal value As Integer)
                _maxDecimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' Values of ConversionDirection.
        ''' </summary>
        Public Enum ConversionDirectionEnum
            ''' <summary>
            ''' Only the metric-to-US value is named; CalculateSolution treats every other integer
            ''' as the reverse direction.
            ''' </summary>
            MetricToUS = 0
        End Enum

        Public Property ConversionDirection() As Integer
            Get
                Return _conversionDirection
            End Get
            Set(ByVal value As Integer)
                _conversionDirection = value
            End Set
        End Property

        Public Property ConversionType() As Integer
            Get
                Return _conversionType
            End Get
            Set(ByVal value As Integer)
                _conversionType = value
            End Set
        End Property
#End Region

#Region "Public Class Level Functions"
        ''' <summary>
        ''' The category is chosen by the source unit alone; the target unit is only checked inside
        ''' the converter, where an unknown symbol leaves its factor at 0 and the result becomes 0.
        ''' </summary>
        Public Sub CalculateSolution()
            If Me.ConversionDirection = ConversionDirectionEnum.MetricToUS Then
                ' If UnitMetric is in none of the three lists, ValueConversion keeps its previous
                ' value, but the question and solution strings are still rebuilt from it.
                Select Case Me.UnitMetric
                    Case "mm", "cm", "dm", "m", "dam", "hm", "km"
                        Me.ValueConversion = ConvertLengthFromMetricToUS(Me.UnitMetric, Me.UnitUS, Me.ValueConvert)
                    Case "mg", "cg", "dg", "g", "dag", "hg", "kg"
                        ' Mass does not branch on ConversionType here because the mass converter
                        ' reads it itself, and only for the ton.
                        Me.ValueConversion = ConvertMassFromMetricToUS(Me.UnitMetric, Me.UnitUS, Me.ValueConvert)
                    Case "ml", "cl", "dl", "l", "dal", "hl", "kl"
                        If Me.ConversionType = 0 Then
                            'US Customary
                            Me.ValueConversion = ConvertVolumeFromMetricToUS(Me.UnitMetric, Me.UnitUS, Me.ValueConvert)
                        Else
                            'Imperial
                            Me.ValueConversion = ConvertVolumeFromMetricToImperial(Me.UnitMetric, Me.UnitUS, Me.ValueConvert)
                        End If
                End Select

                ' Create the formatted question and solution
                Me.FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(Me.ValueConvert) & " " & Me.UnitMetric
                ' The question shows the unrounded input with its unit; the solution uses
                ' Math.Round's default round-half-to-even rule, so 2.5 at 0 places gives 2, not 3.
                Me.FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(Math.Round(Me.ValueConversion, Me.MaxDecimalPlaces))
            Else
                ' Mirrors the metric branch but keys on UnitUS; "t" is resolved to a US or
                ' imperial ton inside the mass converter.
                Select Case Me.UnitUS
                    Case "in", "ft", "yd", "rd", "mi"
                        Me.ValueConversion = ConvertLengthFromUSToMetric(Me.UnitUS, Me.UnitMetric, Me.ValueConvert)
                    Case "oz", "lb", "t"
                        Me.ValueConversion = ConvertMassFromUSToMetric(Me.UnitUS, Me.UnitMetric, Me.ValueConvert)
                    Case "drop", "dash", "pinch", "tsp", "tbsp", "fl oz", "c", "pt", "qt", "gal"
                        If Me.ConversionType = 0 Then
                            'US Customary
                            Me.ValueConversion = ConvertVolumeFromUSToMetric(Me.UnitUS, Me.UnitMetric, Me.ValueConvert)
                        Else
                            'Imperial
                            Me.ValueConversion = ConvertVolumeFromImperialToMetric(Me.UnitUS, Me.UnitMetric, Me.ValueConvert)
                        End If
                End Select

                ' Create the formatted question and solution
                Me.FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(Me.ValueConvert) & " " & Me.UnitUS
                Me.FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(Math.Round(Me.ValueConversion, Me.MaxDecimalPlaces))
            End If

        End Sub

        ''' <summary>
        ''' Scales the source to kilometres, then to the target: fromUnit gives kilometres per unit
        ''' and toUnit gives target units per kilometre. For 5 m to ft, 0.001 × 3280.8398950131 =
        ''' 3.2808398950131, and times 5 that gives 16.4041994750655.
        ''' </summary>
        Private Function ConvertLengthFromMetricToUS(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            ' A unit missing from either Select leaves its multiplier at the Decimal default of 0,
            ' so the function returns 0 instead of raising an error.
            Select Case fromUnit
                Case "mm"
                    dcmMultiplierFrom = 0.000001D
                Case "cm"
                    dcmMultiplierFrom = 0.00001D
                Case "dm"
                    dcmMultiplierFrom = 0.0001D
                Case "m"
                    dcmMultiplierFrom = 0.001D
                Case "dam"
                    dcmMultiplierFrom = 0.01D
                Case "hm"
                    dcmMultiplierFrom = 0.1D
                Case "km"
                    dcmMultiplierFrom = 1D
            End Select

            Select Case toUnit
                Case "in"
                    dcmMultiplierTo = 39370.078740157D
                Case "ft"
                    dcmMultiplierTo = 3280.8398950131D
                Case "yd"
                    dcmMultiplierTo = 1093.6132983377D
                Case "rd"
                    dcmMultiplierTo = 198.83878151595D
                Case "mi"
                    dcmMultiplierTo = 0.62137119224D
            End Select

            ' Both factors and the value are Decimal, so small factors such as 0.000001 are held
            ' exactly rather than approximated as they would be in Double.
            dcmFactor = dcmMultiplierTo * dcmMultiplierFrom
            dcmOut = dcmFactor * fromValue

            Return dcmOut
        End Function

        ''' <summary>
        ''' Uses the same two-step scaling with the kilogram as base. For 2 kg to lb, 1 ×
        ''' 2.2046226218488 × 2 = 4.4092452436976.
        ''' </summary>
        Private Function ConvertMassFromMetricToUS(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            Select Case fromUnit
                Case "mg"
                    dcmMultiplierFrom = 0.000001D
                Case "cg"
                    dcmMultiplierFrom = 0.00001D
                Case "dg"
                    dcmMultiplierFrom = 0.0001D
                Case "g"
                    dcmMultiplierFrom = 0.001D
                Case "dag"
                    dcmMultiplierFrom = 0.01D
                Case "hg"
                    dcmMultiplierFrom = 0.1D
                Case "kg"
                    dcmMultiplierFrom = 1D
            End Select

            Select Case toUnit
                Case "oz"
                    dcmMultiplierTo = 35.27396194958D
                Case "lb"
                    dcmMultiplierTo = 2.2046226218488D
                Case "t"
                    ' The ton is the only target whose factor depends on ConversionType: 0 gives
                    ' the US short ton, and any other value gives the imperial long ton.
                    Select Case Me.ConversionType
                        Case 0  'US
                            dcmMultiplierTo = 0.0011023113109244D
                        Case Else  'Imperial
                            dcmMultiplierTo = 0.00098420652761106D
                    End Select
            End Select


            dcmFactor = dcmMultiplierTo * dcmMultiplierFrom
            dcmOut = dcmFactor * fromValue

            Return dcmOut
        End Function

        ''' <summary>
        ''' Kilolitres are the common base here. For 1 l to cups, 0.001 × 4226.75283773 =
        ''' 4.22675283773.
        ''' </summary>
        Private Function ConvertVolumeFromMetricToUS(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            Select Case fromUnit
                Case "ml"
                    dcmMultiplierFrom = 0.000001D
                Case "cl"
                    dcmMultiplierFrom = 0.00001D
                Case "dl"
                    dcmMultiplierFrom = 0.0001D
                Case "l"
                    dcmMultiplierFrom = 0.001D
                Case "dal"
                    dcmMultiplierFrom = 0.01D
                Case "hl"
                    dcmMultiplierFrom = 0.1D
                Case "kl"
                    dcmMultiplierFrom = 1D
            End Select

            Select Case toUnit
                Case "drop"
                    dcmMultiplierTo = 12173048.1769855D
                Case "dash"
                    dcmMultiplierTo = 3246146.17947572D
                Case "pinch"
                    dcmMultiplierTo = 1623073.08973786D
                Case "tsp"
                    dcmMultiplierTo = 202884.136209D
                Case "tbsp"
                    dcmMultiplierTo = 67628.0454034573D
                Case "fl oz"
                    dcmMultiplierTo = 33814.022701843D
                Case "c"
                    dcmMultiplierTo = 4226.75283773D
                Case "pt"
                    dcmMultiplierTo = 2113.37641886519D
                Case "qt"
                    dcmMultiplierTo = 1056.68820943259D
                Case "gal"
                    dcmMultiplierTo = 264.172052358148D
            End Select

            dcmFactor = dcmMultiplierTo * dcmMultiplierFrom
            dcmOut = dcmFactor * fromValue

            Return dcmOut
        End Function

        ''' <summary>
        ''' Same shape as the US volume converter but with imperial target factors;
        ''' CalculateSolution calls this one when ConversionType is nonzero.
        ''' </summary>
        Private Function ConvertVolumeFromMetricToImperial(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            Select Case fromUnit
                Case "ml"
                    dcmMultiplierFrom = 0.000001D
                Case "cl"
                    dcmMultiplierFrom = 0.00001D
                Case "dl"
                    dcmMultiplierFrom = 0.0001D
                Case "l"
                    dcmMultiplierFrom = 0.001D
                Case "dal"
                    dcmMultiplierFrom = 0.01D
                Case "hl"
                    dcmMultiplierFrom = 0.1D
                Case "kl"
                    dcmMultiplierFrom = 1D
            End Select

            Select Case toUnit
                Case "drop"
                    dcmMultiplierTo = 10136182.9630489D
                Case "dash"
                    dcmMultiplierTo = 2702982.12311441D
                Case "pinch"
                    dcmMultiplierTo = 1351491.06155721D
                Case "tsp"
                    dcmMultiplierTo = 168936.382694651D
                Case "tbsp"
                    dcmMultiplierTo = 56312.1275645665D
                Case "fl oz"
                    dcmMultiplierTo = 35195.079727854D
                Case "c"
                    dcmMultiplierTo = 3519.507973D
                Case "pt"
                    dcmMultiplierTo = 1759.7539863927D
                Case "qt"
                    dcmMultiplierTo = 879.876993196351D
                Case "gal"
                    dcmMultiplierTo = 219.969248299088D
            End Select

            dcmFactor = dcmMultiplierTo * dcmMultiplierFrom
            dcmOut = dcmFactor * fromValue

            Return dcmOut
        End Function

        ''' <summary>
        ''' The reverse direction uses millimetres as base: fromUnit gives millimetres per unit and
        ''' toUnit converts millimetres to the target. For 3 ft to m, 304.800000000002 × 0.001 × 3 =
        ''' 0.914400000000006, which the MaxDecimalPlaces rounding then trims.
        ''' </summary>
        Private Function ConvertLengthFromUSToMetric(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            ' These source factors carry small trailing digits, so results differ from exact
            ' values in the last places until CalculateSolution rounds them.
            Select Case fromUnit
                Case "in"
                    dcmMultiplierFrom = 25.4000000000003D
                Case "ft"
                    dcmMultiplierFrom = 304.800000000002D
                Case "yd"
                    dcmMultiplierFrom = 914.400000000006D
                Case "rd"
                    dcmMultiplierFrom = 5029.19999999992D
                Case "mi"
                    dcmMultiplierFrom = 1609344.00000001D
            End Select

            Select Case toUnit
                Case "mm"
                    dcmMultiplierTo = 1D
                Case "cm"
                    dcmMultiplierTo = 0.1D
                Case "dm"
                    dcmMultiplierTo = 0.01D
                Case "m"
                    dcmMultiplierTo = 0.001D
                Case "dam"
                    dcmMultiplierTo = 0.0001D
                Case "hm"
                    dcmMultiplierTo = 0.00001D
                Case "km"
                    dcmMultiplierTo = 0.000001D
            End Select

            dcmFactor = dcmMultiplierTo * dcmMultiplierFrom
            dcmOut = dcmFactor * fromValue
            Return dcmOut
        End Function

        ''' <summary>
        ''' Milligrams are the base. For 1 lb to kg, 453592.369999995 × 0.000001 =
        ''' 0.453592369999995.
        ''' </summary>
        Private Function ConvertMassFromUSToMetric(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            Select Case fromUnit
                Case "oz"
                    dcmMultiplierFrom = 28349.5231250003D
                Case "lb"
                    dcmMultiplierFrom = 453592.369999995D
                Case "t"
                    ' As in the forward mass converter, ConversionType 0 picks the US ton factor
                    ' and any other value picks the imperial one.
                    Select Case Me.ConversionType
                        Case 0  ' US
                            dcmMultiplierFrom = 907184739.99999D
                        Case Else  ' Imperial
                            dcmMultiplierFrom = 1016046908.8D
                    End Select
            End Select

            Select Case toUnit
                Case "mg"
                    dcmMultiplierTo = 1D
                Case "cg"
                    dcmMultiplierTo = 0.1D
                Case "dg"
                    dcmMultiplierTo = 0.01D
                Case "g"
                    dcmMultiplierTo = 0.001D
                Case "dag"
                    dcmMultiplierTo = 0.0001D
                Case "hg"
                    dcmMultiplierTo = 0.00001D
                Case "kg"
                    dcmMultiplierTo = 0.000001D
            End Select

            dcmFactor = dcmMultiplierTo * dcmMultiplierFrom
            dcmOut = dcmFactor * fromValue
            Return dcmOut
        End Function

        ''' <summary>
        ''' Millilitres are the base. For 2 tbsp to ml, 14.7867647813 × 1 × 2 = 29.5735295626.
        ''' </summary>
        Private Function ConvertVolumeFromUSToMetric(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            Select Case fromUnit
                Case "drop"
                    dcmMultiplierFrom = 0.0821486932D
                Case "dash"
                    dcmMultiplierFrom = 0.3080575996D
                Case "pinch"
                    dcmMultiplierFrom = 0.6161151992D
                Case "tsp"
                    dcmMultiplierFrom = 4.9289215938D
                Case "tbsp"
                    dcmMultiplierFrom = 14.7867647813D
                Case "fl oz"
                    dcmMultiplierFrom = 29.5735295625D
                Case "c"
                    dcmMultiplierFrom = 236.5882365D
                Case "pt"
                    dcmMultiplierFrom = 473.176473D
                Case "qt"
                    dcmMultiplierFrom = 946.352946D
                Case "gal"
                    dcmMultiplierFrom = 3785.411784D
            End Select

            Select Case toUnit
                Case "ml"
                    dcmMultiplierTo = 1D
                Case "cl"
                    dcmMultiplierTo = 0.1D
                Case "dl"
                    dcmMultiplierTo = 0.01D
                Case "l"
                    dcmMultiplierTo = 0.001D
                Case "dal"
                    dcmMultiplierTo = 0.0001D
                Case "hl"
                    dcmMultiplierTo = 0.00001D
                Case "kl"
                    dcmMultiplierTo = 0.000001D
            End Select

            dcmFactor = dcmMultiplierTo * dcmMultiplierFrom
            dcmOut = dcmFactor * fromValue
            Return dcmOut
        End Function

        ''' <summary>
        ''' Imperial counterpart of the US-to-metric volume converter, with the same millilitre base
        ''' and an identical target table.
        ''' </summary>
        Private Function ConvertVolumeFromImperialToMetric(ByVal fromUnit As String, ByVal toUnit As String, ByVal fromValue As Decimal) As Decimal
            Dim dcmMultiplierFrom As Decimal
            Dim dcmMultiplierTo As Decimal
            Dim dcmFactor As Decimal
            Dim dcmOut As Decimal

            Select Case fromUnit
                Case "drop"
                    dcmMultiplierFrom = 0.098656467D
                Case "dash"
                    dcmMultiplierFrom = 0.3699617513D
                Case "pinch"
                    dcmMultiplierFrom = 0.7399235026D
                Case "tsp"
                    dcmMultiplierFrom = 5.9193880208D
                Case "tbsp"
                    dcmMultiplierFrom = 17.7581640625D
                Case "fl oz"
                    dcmMultiplierFrom = 28.4130625D
                Case "c"
                    dcmMultiplierFrom = 284.130625D
                Case "pt"
                    dcmMultiplierFrom = 568.26125D
                Case "qt"
                    dcmMultiplierFrom = 1136.5225D
                Case "gal"
                    dcmMultiplierFrom = 4546.09D
            End Select

            Select Case toUnit
                Case "ml"
                    dcmMultiplierTo = 1D
                Case "cl"
                    dcmMultiplierTo = 0.1D
                Case "dl"
                    dcmMultiplierTo = 0.01D
                Case "l"
                    dcmMultiplierTo = 0.001D
                Case "dal"
                    dcmMultiplierTo = 0.0001D
                Case "hl"
                    dcmMultiplierTo = 0.00001D
                Case "kl"
                    dcmMultiplierTo = 0.000001D
            End Select

            ' The factors are multiplied in the opposite order to the other converters, which does
            ' not change the product.
            dcmFactor = dcmMultiplierFrom * dcmMultiplierTo
            dcmOut = dcmFactor * fromValue
            Return dcmOut
        End Function

        ''' <summary>
        ''' Writes one valueSet element with three attributes; direction, type, decimal places and
        ''' the computed results are not saved. A Nothing writer writes nothing and is returned as
        ''' Nothing.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If Not writer Is Nothing Then
                ' Set up valueSet tag
                writer.WriteStartElement("valueSet")

                ' Set up attributes
                writer.WriteAttributeString("unitMetric", Me.UnitMetric)
                writer.WriteAttributeString("unitUS", Me.UnitUS)
                ' Invariant culture keeps the decimal separator a period whatever the machine's
                ' locale, which matches the invariant parse in ReadXml.
                writer.WriteAttributeString("valueConvert", Me.ValueConvert.ToString(Globalization.CultureInfo.InvariantCulture))

                ' Close valueSet tag
                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Reads attributes by position, not by name, so it depends on WriteXml's order of
        ''' unitMetric, unitUS, valueConvert; any other order fills the wrong properties. Only these
        ''' three properties change.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                iterator.Current.MoveToFirstAttribute()

                'read attributes
                Me.UnitMetric = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.UnitUS = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.ValueConvert = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone is enough because every field is a string, Decimal or Integer, and
        ''' strings are immutable, so changing the copy never affects the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim cMetricConversionValueSet As MetricConversionValueSet

            ' Do a shallow copy - good enough
            cMetricConversionValueSet = DirectCast(MemberwiseClone(), MetricConversionValueSet)

            Return cMetricConversionValueSet
        End Function

#End Region

    End Class
End Namespace
