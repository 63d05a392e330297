' Describes a named person used in word problems: a name, a gender, an active flag and three
' pronouns derived from the gender. SetPronouns fills the pronoun fields from Gender. WriteXml and
' ReadXml persist only the active flag, the name and the gender, as attributes of a shopper
' element. Pronouns must therefore be rebuilt with SetPronouns after loading.
Imports System.Globalization
Imports System.Xml

Namespace WordProblems
Public Class ProblemName
    Implements ICloneable

#Region "Class Level Declarations"
    Private _index As Integer
    Private _name As String
    Private _gender As String
    Private _active As Boolean
    Private _objectivePronoun As String
    Private _subjectivePronoun As String
    Private _possessivePronoun As String
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Properties"
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(value As Integer)
            _index = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Gender() As String
        Get
            Return _gender
        End Get
        Set(ByVal value As String)
            _gender = value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Public Property ObjectivePronoun() As String
        Get
            Return _objectivePronoun
        End Get
        Set(ByVal value As String)
            _objectivePronoun = value
        End Set
    End Property

    Public Property SubjectivePronoun() As String
        Get
            Return _subjectivePronoun
        End Get
        Set(ByVal value As String)
            _subjectivePronoun = value
        End Set
    End Property

    Public Property PossessivePronoun() As String
        Get
            Return _possessivePronoun
        End Get
        Set(ByVal value As String)
            _possessivePronoun = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Sub SetPronouns()
        ' Gender must be set before this call, because ToLower on Nothing throws. The comparison
        ' is case-insensitive, so "Female" matches.
        Select Case Gender.ToLower(CultureInfo.InvariantCulture)
            Case "female"
                ObjectivePronoun = "her"
                SubjectivePronoun = "she"
                ' The possessive is stored in its standalone form, "hers".
                PossessivePronoun = "hers"
            Case "male"
                ObjectivePronoun = "him"
                SubjectivePronoun = "he"
                PossessivePronoun = "his"
            ' Any other value, including an empty string, gets the same pronouns as "male".
            Case Else
                ObjectivePronoun = "him"
                SubjectivePronoun = "he"
                PossessivePronoun = "his"
        End Select
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("shopper")
            ' CStr turns the Boolean into "True" or "False", which CBool in ReadXml reads back.
            writer.WriteAttributeString("active", CStr(Active))
            writer.WriteAttributeString("name", Name)
            ' Gender is lowercased both on write and on read, so stored values compare
            ' consistently.
            writer.WriteAttributeString("gender", Gender.ToLower(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, so they must stay in WriteXml's order: active,
            ' name, gender.
            iterator.Current.MoveToFirstAttribute()
            Active = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Name = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Gender = iterator.Current.Value.ToLower(CultureInfo.InvariantCulture)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is independent, because the fields are value types or immutable strings.
        Return MemberwiseClone()
    End Function

#End Region

End Class
End Namespace
