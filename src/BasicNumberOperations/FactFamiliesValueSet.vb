' Holds two operands, a result and a type flag for one fact family, and can fill in the result,
' save itself as XML, load itself back and copy itself. CalculateSolution adds the operands when
' the type is 0 and multiplies them otherwise. WriteXml writes the four values as attributes of
' one valueSet element. ReadXml reads them back by position rather than by name, so the two
' methods must keep the same attribute order.
Namespace BasicNumberOperations
    Public Class FactFamiliesValueSet : Implements ICloneable

        Public Property Value1 As Integer
        Public Property Value2 As Integer
        Public Property ValueResult As Integer
        Public Property FactFamilyType As Integer

        ''' <summary>
        ''' Any type other than 0, negatives included, means multiplication: 3 and 4 give 7 for type
        ''' 0 and 12 for type 1.
        ''' </summary>
        Public Sub CalculateSolution()
            If FactFamilyType = 0 Then
                ValueResult = Value1 + Value2
            Else
                ValueResult = Value1 * Value2
            End If
        End Sub

        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' A Nothing writer is returned unchanged and nothing is written.
            If (writer IsNot Nothing) Then

                writer.WriteStartElement("valueSet")

                writer.WriteAttributeString("value1", CStr(Value1))
                writer.WriteAttributeString("value2", CStr(Value2))
                writer.WriteAttributeString("valueResult", CStr(ValueResult))
                writer.WriteAttributeString("factFamilyType", CStr(FactFamilyType))

                writer.WriteEndElement() 'close valueSet
            End If
            Return writer
        End Function

        ''' <summary>
        ''' The iterator must be positioned on a valueSet element, and its attributes must come in
        ''' the order value1, value2, valueResult, factFamilyType. CInt throws if an attribute's
        ''' text is not a number.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If (iterator IsNot Nothing) Then
                iterator.Current.MoveToFirstAttribute() 'move to the first attribute of the valueSet element
                Value1 = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Value2 = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                ValueResult = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                FactFamilyType = CInt(iterator.Current.Value)
            End If
        End Sub

        ''' <summary>
        ''' All four members are integers, so the memberwise copy shares nothing with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MyBase.MemberwiseClone()
        End Function

    End Class

End Namespace
