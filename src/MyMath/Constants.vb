Namespace MyMath
''' <summary>
''' Constants shared by the property classes. They are Const so that attributes can use them.
''' </summary>
Public NotInheritable Class Constants

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The text the property grid shows for both values of a checkbox property, the same as
    ''' PropertyValueDisplayedAs("", "").
    ''' </summary>
    Public Const SSmartPropertyGridEmptyString As String = ""

End Class
End Namespace
