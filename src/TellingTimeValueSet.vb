''' <summary>
''' Holds the values for one telling-time exercise; every property is a value type, so the
''' MemberwiseClone in Clone gives a fully independent copy.
''' </summary>
Public Class TellingTimeValueSet
    Implements ICloneable

#Region "   Properties  "

    Public Property Minutes As Integer                                          'this property stores the number of minutes past the current hour
    Public Property Hour As Integer                                             'this property stores the current hour
    Public Property Conversion As Integer                                       'this property stores the type of converstion
    Public Property ClockFace As Integer                                        'this property stores the clock face flags
    Public Property ClockType As TimeClockEnumeration                           'this property stores the clock type (analog or digital)
    Public Property Format24Hour As TimeFormat24HourEnumeration                 'this property stores how to format digital clock display (AM/pm, military, etc.)

#End Region

#Region " XML Writing methods   "

    ''' <summary>
    ''' Attributes are written in a fixed order that ReadXml depends on; enumerations are stored
    ''' as their integer values.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        'validate
        If writer Is Nothing Then GoTo err

        'start new element
        writer.WriteStartElement("valueSet")

        'write values
        writer.WriteAttributeString("conversion", Me.Conversion.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("hour", Me.Hour.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("minutes", Me.Minutes.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("clockFace", Me.ClockFace.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("clockType", CStr(CInt(Me.ClockType)))
        writer.WriteAttributeString("format24Hour", CStr(CInt(Me.Format24Hour)))

        'end element
        writer.WriteEndElement()

' A Nothing writer skips all writing and is handed back unchanged.
err:        Return writer

    End Function

#End Region

#Region " XML Reading methods   "

    ''' <summary>
    ''' Attributes are read by position, not by name, so they must come in the order WriteXml
    ''' writes them: conversion, hour, minutes, clockFace, clockType, format24Hour.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

        'validate iterator
        If iterator Is Nothing Then GoTo err

        'move to first attribute and read
        iterator.Current.MoveToFirstAttribute()
        Me.Conversion = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Me.Hour = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Me.Minutes = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Me.ClockFace = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        ' These two values go through CInt and are cast to their enumerations without checking
        ' that the number is a defined member.
        Me.ClockType = CType(CInt(iterator.Current.Value), TimeClockEnumeration)
        iterator.Current.MoveToNextAttribute()
        Me.Format24Hour = CType(CInt(iterator.Current.Value), TimeFormat24HourEnumeration)

err:        Exit Sub

    End Sub

#End Region

#Region "   Clone   "

    Public Function Clone() As Object Implements System.ICloneable.Clone

        'variable declaration
        Dim tts As TellingTimeValueSet

        'create instance of object
        tts = MyBase.MemberwiseClone

        'Return
        Return tts

    End Function

#End Region

End Class
