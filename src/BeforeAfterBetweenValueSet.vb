' Holds three integers and an activity type label, and moves them to and from a "valueSet" XML
' element, with the numbers written as culture-invariant text. WriteXml emits the attributes in
' the order value1, value2, value3, activityType. ReadXml reads them back by position, so it
' relies on that same order. SetActivityType picks the label at random from a supplied list, and
' Answer stays in memory only, since neither XML method touches it.
Imports System.Xml.XPath
Imports System.Xml

Public Class BeforeAfterBetweenValueSet
  Implements ICloneable

#Region "Fields"

  Private _value1 As Int32
  Private _value2 As Int32
  Private _value3 As Int32
  ''' <summary>
  ''' ActivityType starts as an empty string, so an unset label is written as an empty attribute
  ''' rather than left out, while _answer starts as Nothing.
  ''' </summary>
  Private _activityType As String = String.Empty
  Private _answer As String


#End Region
#Region "Public Properties"

  Public Property Value1() As Int32
    Get
      Return Me._value1
    End Get
    Set(ByVal Value As Int32)
      Me._value1 = Value
    End Set
  End Property
  Public Property Value2() As Int32
    Get
      Return Me._value2
    End Get
    Set(ByVal Value As Int32)
      Me._value2 = Value
    End Set
  End Property
  Public Property Value3() As Int32
    Get
      Return Me._value3
    End Get
    Set(ByVal Value As Int32)
      Me._value3 = Value
    End Set
  End Property
  Public Property ActivityType() As String
    Get
      Return Me._activityType
    End Get
    Set(ByVal Value As String)
      Me._activityType = Value
    End Set
  End Property
  Public Property Answer() As String
    Get
      Return Me._answer
    End Get
    Set(ByVal Value As String)
      Me._answer = Value
    End Set
  End Property

#End Region
#Region "Public Methods"
  Public Sub SetActivityType(ByVal activityTypes As ArrayList)
    If activityTypes Is Nothing Then
      Throw New ArgumentNullException("activityTypes")
    End If

    Dim randomActivityTypeNumber As Integer = MyMath.Utilities.GetRandomInteger(0, activityTypes.Count)
    ' The element is turned into text with ToString, so the list may hold any object type.
    Me.ActivityType = activityTypes(randomActivityTypeNumber).ToString
  End Sub

  ''' <summary>
  ''' A null writer is handed back untouched with nothing written; otherwise the same writer is
  ''' returned, so calls can be chained.
  ''' </summary>
  Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
    If writer IsNot Nothing Then
      writer.WriteStartElement("valueSet")
      writer.WriteAttributeString("value1", Me.Value1.ToString(System.Globalization.CultureInfo.InvariantCulture))
      writer.WriteAttributeString("value2", Me.Value2.ToString(System.Globalization.CultureInfo.InvariantCulture))
      writer.WriteAttributeString("value3", Me.Value3.ToString(System.Globalization.CultureInfo.InvariantCulture))
      writer.WriteAttributeString("activityType", Me.ActivityType)
      writer.WriteEndElement()
    End If

    Return writer
  End Function
  Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
    If iterator IsNot Nothing Then
      ' Current is the iterator's navigator itself, so each move leaves it on an attribute rather
      ' than the element, and values are taken by position, not name.
      iterator.Current.MoveToFirstAttribute()
      Me.Value1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

      iterator.Current.MoveToNextAttribute()
      Me.Value2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

      iterator.Current.MoveToNextAttribute()
      Me.Value3 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

      iterator.Current.MoveToNextAttribute()
      Me.ActivityType = iterator.Current.Value
    End If
  End Sub

#End Region
#Region " ICLoneable Members"

  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim clonedInstance As BeforeAfterBetweenValueSet

    ' MemberwiseClone copies every field, and the strings it shares are immutable, so changing
    ' either copy leaves the other unchanged.
    clonedInstance = CType(Me.MemberwiseClone, BeforeAfterBetweenValueSet)

    Return clonedInstance
  End Function

#End Region

End Class
