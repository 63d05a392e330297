' Holds the data for one conversion exercise: a mixed number and a flag for which way the
' conversion runs. WriteXml stores the flag as an attribute next to the fraction, and ReadXml
' restores both. Clone gives copies that share no fraction.
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports System.Xml.XPath

Namespace Fractions
Public Class MixedToImproperValueSet
    Implements ICloneable

    Private _mixedNumber As Fraction
    Private _mixedToImproper As Boolean

    Public Property MixedNumber() As Fraction
        Get
            Return _mixedNumber
        End Get
        Set(ByVal value As Fraction)
            _mixedNumber = value
        End Set
    End Property

    Public Property MixedToImproper() As Boolean
        Get
            Return Me._mixedToImproper
        End Get
        Set(ByVal value As Boolean)
            Me._mixedToImproper = value
        End Set
    End Property


    ''' <summary>
    ''' The mixed number is written with its direction as an attribute, so a reopened set asks
    ''' the same way.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("mixedToImproper", CStr(Me.MixedToImproper))
            writer = Me.MixedNumber.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Only the first child element is read; MixedToImproper comes from the valueSet's attribute
    ''' (False when absent). A null iterator leaves the set unchanged.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Compares the attribute with "True", which is the text CStr writes for a True flag in
            ' WriteXml.
            Me.MixedToImproper = (iterator.Current.GetAttribute("mixedToImproper", String.Empty) = "True")
            Dim childIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            childIterator.MoveNext()
            Me.MixedNumber = ReadFraction(childIterator)
        End If
    End Sub

    ''' <summary>
    ''' Reads the first three attributes of the current element by position, taking them as whole
    ''' number, numerator and denominator, then moves back to the element.
    ''' </summary>
    Private Shared Function ReadFraction(ByVal iterator As XPathNodeIterator) As Fraction
        iterator.Current.MoveToFirstAttribute()
        Dim wholeNumber As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim numerator As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim denominator As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()
        Dim fraction As New Fraction(numerator, denominator, wholeNumber)
        Return fraction
    End Function

    ''' <summary>
    ''' The flag is copied by MemberwiseClone, and the fraction is cloned so the copy and the
    ''' original do not share it.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim convert As MixedToImproperValueSet = CType(MemberwiseClone, MixedToImproperValueSet)
        convert.MixedNumber = CType(MixedNumber.Clone, Fraction)
        Return convert
    End Function

End Class 'end class - MixedToImproperValueSet
End Namespace
