Imports System.Xml.XPath

''' <summary>
''' One metric category (Length, Mass or Capacity) and its units, smallest first. Checked and
''' IsExpanded mirror the category node of the selector tree.
''' </summary>
Public Class MetricMeasuresCategory
    Inherits MeasuresCategoryBase(Of MetricMeasuresUnit)

    ''' <summary>
    ''' The iterator is positioned on a category element. The saved units are applied to Units by
    ''' position; saved units beyond Units are ignored and missing ones leave the defaults.
    ''' </summary>
    Public Sub ReadMeasuresXml(ByVal iterator As XPathNodeIterator)
        ReadCategory(iterator)
    End Sub

End Class
