' Holds one counting sequence, made of a start value, a step, a count and a direction, from which
' CalculateSolution fills Values and sets CountTo. The settings and the hint flags round-trip
' through WriteXml and ReadXml. Values and CountTo are not written, so they come back only by
' calling CalculateSolution again. SetHints passes NumberOfCounts on to the Hints object, so the
' count must be set before it is called. Clone gives a copy with its own Values collection and a
' cloned Hints.
Option Explicit On
Option Strict On
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MySystem
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Xml.XPath
Imports System.Xml
Imports System.Math

Namespace Numeration
  Public Class CountUpDownValueSet
    Implements ICloneable

#Region " Private Members "

    Private _numberOfCounts As Integer
    Private _countBy As Integer
    Private _countFrom As Integer
    Private _countTo As Integer
    ''' <summary>
    ''' Filled only by CalculateSolution, which clears it first; the read-only property hands out
    ''' this same collection object.
    ''' </summary>
    Private _values As New TCollection(Of Integer)
    ''' <summary>
    ''' In CalculateSolution, 0 counts up and 1 counts down; any other value leaves Values empty.
    ''' </summary>
    Private _direction As Integer
    Private _hints As New Hints

#End Region

#Region " Exposed Properties "

    Public Property NumberOfCounts() As Integer
      Get
        Return _numberOfCounts
      End Get
      Set(ByVal Value As Integer)
        _numberOfCounts = Value
      End Set
    End Property

    Public Property CountBy() As Integer
      Get
        Return _countBy
      End Get
      Set(ByVal Value As Integer)
        _countBy = Value
      End Set
    End Property

    Public Property CountFrom() As Integer
      Get
        Return _countFrom
      End Get
      Set(ByVal Value As Integer)
        _countFrom = Value
      End Set
    End Property

    Public Property CountTo() As Integer
      Get
        Return _countTo
      End Get
      Set(ByVal Value As Integer)
        _countTo = Value
      End Set
    End Property

    Public ReadOnly Property Values() As TCollection(Of Integer)
      Get
        Return _values
      End Get
    End Property

    Public Property Direction() As Integer
      Get
        Return _direction
      End Get
      Set(ByVal Value As Integer)
        _direction = Value
      End Set
    End Property

    Public Property Hints() As Hints
      Get
        Return _hints
      End Get
      Set(ByVal value As Hints)
        _hints = value
      End Set
    End Property

#End Region

#Region " Public Methods "

    ' CALCULATE VALUES
    Public Sub CalculateSolution()
      ' Value starts at 0, so with NumberOfCounts of 0 or less, or a Direction other than 0 or 1,
      ' the loops never run and CountTo ends up 0.
      Dim Value As Integer
      Dim i As Integer

      Values.Clear()

      ' Example: CountFrom 5, CountBy 3 and NumberOfCounts 4 give 5, 8, 11, 14 with Direction 0,
      ' and 5, 2, -1, -4 with Direction 1. A negative CountBy turns each sequence the other way.
      Select Case Direction
        Case 0
          For i = 0 To NumberOfCounts - 1
            If i = 0 Then
              Value = CountFrom
            Else
              Value = Value + CountBy
            End If
            Values.Add(Value)
          Next
        Case 1
          For i = 0 To NumberOfCounts - 1
            If i = 0 Then
              Value = CountFrom
            Else
              Value = Value - CountBy
            End If
            Values.Add(Value)
          Next
      End Select

      ' Overwritten with the last value added, which is 14 or -4 in the example above.
      CountTo = Value
    End Sub

    ' SET HINTS
    Public Sub SetHints(ByVal countingHints As CountingHintsEnumeration)

      Hints.GetRandomCountingHints(NumberOfCounts, countingHints)

    End Sub

    ' WRITE XML ELEMENT
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
      If writer IsNot Nothing Then
        Dim hintItem As Hint

        With writer
          ' Attributes must stay in this order because ReadXml reads them by position, not by
          ' name.
          .WriteStartElement("valueSet")
          .WriteAttributeString("countBy", CStr(CountBy))
          .WriteAttributeString("startAt", CStr(CountFrom))
          .WriteAttributeString("numberOfCounts", CStr(NumberOfCounts))
          .WriteAttributeString("direction", CStr(Direction))

          .WriteStartElement("hints")
          For Each hintItem In Hints.Items
            .WriteElementString("hint", CStr(hintItem.Active))
          Next

        End With

        ' The first call closes hints and the second closes valueSet.
        writer.WriteEndElement()
        writer.WriteEndElement()
      End If

      Return writer
    End Function

    ' READ XML ELEMENT
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
      If iterator IsNot Nothing Then
        ' The current node must be the valueSet element. Attributes are taken as countBy, startAt,
        ' numberOfCounts, direction in that order, so a reordered or extra attribute shifts values
        ' into the wrong properties.
        iterator.Current.MoveToFirstAttribute()
        CountBy = CInt(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        CountFrom = CInt(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        NumberOfCounts = CInt(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Direction = CInt(iterator.Current.Value)
        iterator.Current.MoveToParent()

        ' After MoveNext the current node is treated as the hints element. Each of its element
        ' children becomes one Hint, and its text must convert with CBool.
        iterator.MoveNext()

        Dim it As XPathNodeIterator
        Dim hintItem As Hint

        Hints.Items.Clear()
        it = iterator.Current.SelectChildren(XPathNodeType.Element)
        If it.Count > 0 Then
          While it.MoveNext()
            hintItem = New Hint
            hintItem.Active = CBool(it.Current.Value)
            Hints.Items.Add(hintItem)
          End While
        End If
      End If
    End Sub

    ' CLONE METHOD
    Public Function Clone() As Object Implements ICloneable.Clone
      Dim valueset As CountUpDownValueSet

      ' MemberwiseClone leaves _values and _hints pointing at the original's objects. Both are
      ' replaced below: Values with a new collection holding the same integers, and Hints with the
      ' result of Hints.Clone.
      valueset = CType(MemberwiseClone(), CountUpDownValueSet)
      valueset._values = New TCollection(Of Integer)
      For Each item As Integer In Values
        valueset._values.Add(item)
      Next
      valueset.Hints = CType(Hints.Clone, Hints)

      Return valueset
    End Function

#End Region

  End Class
End Namespace
