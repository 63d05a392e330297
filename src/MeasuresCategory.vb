Imports System.Xml.XPath

''' <summary>
''' One US customary category (Weight, Liquid Volume, Dry Volume, Linear or Cooking) and its
''' units, smallest first. Checked and IsExpanded mirror the category node of the selector tree.
''' </summary>
Public Class MeasuresCategory
    Inherits MeasuresCategoryBase(Of MeasuresUnit)

    ''' <summary>
    ''' The iterator is positioned on a category element. The saved units are applied to Units by
    ''' position; saved units beyond Units are ignored and missing ones leave the defaults.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        ReadCategory(iterator)
    End Sub

End Class
