' Holds the settings of one counting pattern (start, step, count and direction), generates its
' number sequence and instruction text, and saves or loads the settings and hint flags as XML.
' CalculateSolution must run before SetPatternInstructions, because the instruction text uses the
' CountTo value it sets. Values, Direction and CountTo are not written to XML; only the step,
' start, count, instructions and hints are.
Imports System.Xml
Imports System.Globalization
Imports System.Math

Namespace Numeration
Public Class CountingPatternsValueSet
    Implements System.ICloneable
#Region "Private Declarations"
    Private _numberOfCounts As Integer
    Private _countBy As Integer
    Private _countFrom As Integer
    Private _countTo As Integer
    Private _values As New MyCollections.TCollection(Of Integer)
    Private _direction As CountingPatternsDirectionEnumeration
    Private _hints As New MySystem.Hints
    Private _instructions As String = String.Empty
#End Region
#Region "Public Properties"
    Public Property NumberOfCounts() As Integer
        Get
            Return _numberOfCounts
        End Get
        Set(ByVal value As Integer)
            _numberOfCounts = value
        End Set
    End Property
    Public Property CountBy() As Integer
        Get
            Return _countBy
        End Get
        Set(ByVal value As Integer)
            _countBy = value
        End Set
    End Property
    Public Property CountFrom() As Integer
        Get
            Return _countFrom
        End Get
        Set(ByVal value As Integer)
            _countFrom = value
        End Set
    End Property
    Public Property CountTo() As Integer
        Get
            Return _countTo
        End Get
        Set(ByVal value As Integer)
            _countTo = value
        End Set
    End Property
    Friend Property Values() As MyCollections.TCollection(Of Integer)
        Get
            Return _values
        End Get
        Set(ByVal value As MyCollections.TCollection(Of Integer))
            _values = value
        End Set
    End Property
    Public Property Direction() As CountingPatternsDirectionEnumeration
        Get
            Return _direction
        End Get
        Set(ByVal value As CountingPatternsDirectionEnumeration)
            _direction = value
        End Set
    End Property
    Public Property Hints() As MySystem.Hints
        Get
            Return _hints
        End Get
        Set(ByVal value As MySystem.Hints)
            _hints = value
        End Set
    End Property
    Public Property Instructions() As String
        Get
            Return _instructions
        End Get
        Set(ByVal value As String)
            _instructions = value
        End Set
    End Property
#End Region
#Region "CalculateSolution Method"
    ''' <summary>
    ''' Fills Values with NumberOfCounts terms that start at CountFrom and step by CountBy, up or
    ''' down, then sets CountTo to the last term. From 5 by 3 with 4 counts gives 5, 8, 11, 14 and
    ''' CountTo 14 when ascending, and 5, 2, −1, −4 when descending. With no counts, or a Direction
    ''' that matches neither case, Values is empty and CountTo becomes 0.
    ''' </summary>
    Public Sub CalculateSolution()
        Values.Clear()
        Dim answer As Integer
        Select Case Direction
            Case CountingPatternsDirectionEnumeration.Ascend
                For index As Integer = 0 To NumberOfCounts - 1
                    If index = 0 Then
                        answer = CountFrom
                    Else
                        answer += CountBy
                    End If
                    Values.Add(answer)
                Next
            Case CountingPatternsDirectionEnumeration.Descend
                For index As Integer = 0 To NumberOfCounts - 1
                    If index = 0 Then
                        answer = CountFrom
                    Else
                        answer -= CountBy
                    End If
                    Values.Add(answer)
                Next
        End Select
        CountTo = answer
    End Sub
#End Region
#Region "SetPatternInstructions Method"
    Public Sub SetPatternInstructions()
        ' Reads CountTo, so CalculateSolution must run first or the text shows an outdated end
        ' value.
        _instructions = "Count by " & CountBy & " from " & CountFrom & " to " & CountTo
    End Sub
#End Region
#Region "SetHints Method"
    Public Sub SetHints(ByVal hints As Enumerations.HintsEnumeration)
        ' The hint list is generated from NumberOfCounts, so NumberOfCounts must be set before
        ' this call.
        Me.Hints.GetRandomHints(Me.NumberOfCounts, hints)
    End Sub
#End Region
#Region "WriteXml Method"
    ''' <summary>
    ''' The attribute order here must match the positional reads in ReadXml. Each hint is written as
    ''' the text of its Boolean and read back with CBool. A Nothing writer is returned without
    ''' anything being written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("countBy", Me.CountBy.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("startAt", Me.CountFrom.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("numberOfCounts", Me.NumberOfCounts.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("instructions", Me.Instructions)
            writer.WriteStartElement("hints")
            For Each hint As MySystem.Hint In Me.Hints.Items
                writer.WriteElementString("hint", CStr(hint.Active))
            Next
            writer.WriteEndElement() ' hints
            writer.WriteEndElement() ' valueSet
        End If
        Return writer
    End Function
#End Region
#Region "ReadXml Method"
    ''' <summary>
    ''' Reads the attributes by position, not by name, in this order: countBy, startAt,
    ''' numberOfCounts, instructions. The iterator must start on the valueSet element, and its next
    ''' node must be the hints element, whose child elements become the new hint list. Existing
    ''' hints are cleared first, so an empty hints element leaves none.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.CountBy = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.CountFrom = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.NumberOfCounts = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Instructions = iterator.Current.Value
            ' Returns to the element after reading the attributes, then advances the outer
            ' iterator to the hints element.
            iterator.Current.MoveToParent()
            iterator.MoveNext()
            Me.Hints.Items.Clear()
            Dim interator2 As XPath.XPathNodeIterator
            Dim hint As MySystem.Hint
            interator2 = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If interator2.Count > 0 Then
                Do Until interator2.MoveNext() = False
                    hint = New MySystem.Hint
                    hint.Active = CBool(interator2.Current.Value)
                    Me.Hints.Items.Add(hint)
                Loop
            End If
        End If
    End Sub
#End Region
#Region "Clone Method"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim iClone As CountingPatternsValueSet = CType(MemberwiseClone(), CountingPatternsValueSet)
        ' TCollection.Clone keeps only ICloneable items, so the Integers are copied one by one.
        iClone.Values = New MyCollections.TCollection(Of Integer)
        For Each value As Integer In Values
            iClone.Values.Add(value)
        Next
        ' Hints gets its own clone instead of the reference it would otherwise share through
        ' MemberwiseClone.
        iClone.Hints = CType(Hints.Clone(), MySystem.Hints)
        Return iClone
    End Function
#End Region
End Class
End Namespace
