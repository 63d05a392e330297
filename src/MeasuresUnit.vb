Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One US customary unit: its name in the selector, its symbol, whether it is selected, its
''' level, the name of its category ("Weight", "Liquid Volume", "Dry Volume", "Linear" or
''' "Cooking"; USMeasureValueSet picks its conversion table by it) and, in a value set, the
''' amount.
''' </summary>
Public Class MeasuresUnit
    Inherits MeasuresUnitBase

    Private _category As String = String.Empty
    Public Property Category() As String
        Get
            Return _category
        End Get
        Set(ByVal value As String)
            _category = value
        End Set
    End Property

    Protected Overrides Sub WriteMoreAttributes(ByVal writer As XmlTextWriter)
        writer.WriteAttributeString("category", Category)
    End Sub

    Protected Overrides Sub ReadMoreAttributes(ByVal navigator As XPathNavigator)
        Category = navigator.GetAttribute("category", String.Empty)
    End Sub

End Class
