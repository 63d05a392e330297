Imports System.ComponentModel

Namespace Properties.TypeConverters
    ''' <summary>
    ''' For String properties whose value is picked in a drop-down or modal editor, such as the
    ''' pipe lists of decimals or denominators. The text is passed through unchanged and no
    ''' standard values are offered.
    ''' </summary>
    Public Class ConverterGeneric
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

    End Class
End Namespace
