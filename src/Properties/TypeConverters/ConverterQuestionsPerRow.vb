Imports System.ComponentModel

Namespace Properties.TypeConverters
    ''' <summary>
    ''' Offers "Auto" and "1" to "10" for ExercisesPerRow. Other whole numbers may be typed, since
    ''' ExerciseSet.CalculateExercisesPerRow accepts "Auto" or any integer.
    ''' </summary>
    Public Class ConverterQuestionsPerRow
        Inherits StringConverter

        ''' <summary>
        ''' The highest number offered after "Auto".
        ''' </summary>
        Protected Overridable ReadOnly Property MaximumPerRow() As Integer
            Get
                Return 10
            End Get
        End Property

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
            Dim values As New List(Of String)
            values.Add("Auto")
            For perRow As Integer = 1 To MaximumPerRow
                values.Add(perRow.ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            Return New StandardValuesCollection(values)
        End Function

    End Class

    ''' <summary>
    ''' Only "Auto", "1" or "2", for exercises too wide for more than two per row.
    ''' </summary>
    Public Class ConverterQuestionsPerRowLimited2
        Inherits ConverterQuestionsPerRow

        Protected Overrides ReadOnly Property MaximumPerRow() As Integer
            Get
                Return 2
            End Get
        End Property

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Only "Auto" and "1" to "4".
    ''' </summary>
    Public Class ConverterQuestionsPerRowLimited4
        Inherits ConverterQuestionsPerRow

        Protected Overrides ReadOnly Property MaximumPerRow() As Integer
            Get
                Return 4
            End Get
        End Property

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class
End Namespace
