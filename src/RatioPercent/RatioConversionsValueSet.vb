Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace RatioPercent

	''' <summary>
	''' Holds one RatioValue for each worksheet row, in the same order the table shows them.
	''' </summary>
	Public Class RatioConversionsValueSet
		Implements ICloneable
		' Responsible for holding all of the values for this worksheet.

#Region " Constructor "

		Public Sub New()

		End Sub

#End Region

#Region " Attributes "

		Private _ratioValues As New TCollection(Of RatioValue)()
		Public ReadOnly Property RatioValues() As TCollection(Of RatioValue)
			Get
				Return _ratioValues
			End Get
		End Property

#End Region

#Region " Public Methods "

		Public Sub CalculateSolution(ByVal ratioAs As RatioConversionsRatioAsEnumeration)
			For x As Integer = 0 To RatioValues.Count - 1
				' Positions passed in are 1-based, matching the table rows that come after the
				' header row.
				RatioValues(x).CalculateConversions(x + 1, ratioAs)
			Next
		End Sub

		Public Sub HideValues(ByVal displayedValues As RatioConversionsDisplayedValuesEnumeration)
			For Each ratio As RatioValue In RatioValues
				ratio.HideValues(displayedValues)
			Next
		End Sub

		''' <summary>
		''' Returns the values in XML format so that they can be saved within the parent XML file
		''' </summary>
		''' <param name="writer">XmlTextWriter of the parent document</param>
		''' <returns>XmlTextWriter of the parent document with the value information added</returns>
		Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
			' With no writer nothing is written, and Nothing is returned.
			If writer Is Nothing Then
				' Do Nothing
			Else
				' The output is a valueSet element containing a ratioValuesCollection element,
				' with one child element written for each ratio. ReadXml expects this same
				' nesting.
				writer.WriteStartElement("valueSet")

				writer.WriteStartElement("ratioValuesCollection")
				For Each ratio As RatioValue In RatioValues
					writer = ratio.WriteXml(writer)
				Next
				writer.WriteEndElement()
				writer.WriteEndElement()
			End If
			Return writer
		End Function

		''' <summary>
		''' Reads the value XML data into a worksheet
		''' </summary>
		''' <param name="iterator">Xml Node iterator</param>
		Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
			If iterator Is Nothing Then
				' Skip
			Else
				' The iterator must be positioned on valueSet. This step moves to its first child
				' element, which is expected to be ratioValuesCollection.
				iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
				iterator.MoveNext()
				Dim j As XPathNodeIterator = CType(iterator.Current.SelectChildren(XPathNodeType.Element), XPathNodeIterator)
				If j.Count > 0 Then
					While j.MoveNext()
						Dim i As XPathNodeIterator = CType(j.Current.SelectChildren(XPathNodeType.Element), XPathNodeIterator)
						Dim ratio As RatioValue = New RatioValue()
						ratio.ReadXml(i)
						' Read values are added after any already in the collection. The
						' collection is not cleared first.
						Me.RatioValues.Add(ratio)
					End While
				End If
			End If
		End Sub

		''' <summary>
		''' Deep clone
		''' </summary>
		''' <returns>Returns the cloned object of value set.</returns>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Return Me.MemberwiseClone()
		End Function

#End Region

	End Class

End Namespace
