''' <summary>
''' Holds one angle exercise's base, sweep and task, and builds the answer text from them in
''' CalculateSolution. WriteXml and ReadXml store and restore base, sweep and solution as attributes
''' of a valueSet element, in that order; Task is not among them. Clone gives an independent copy
''' because every field is a value type or an immutable string.
''' </summary>
Public Class AnglesValueSet
	Implements ICloneable

#Region " member variables "

    Private _angleBase As Integer
	Private _angleSweep As Integer
	Private _solution As String

    Private _task As AnglesTaskEnumeration

#End Region

#Region " properties "

    Public Property AngleBase() As Integer
		Get
			Return _angleBase

		End Get
		Set(ByVal value As Integer)
			_angleBase = value
		End Set
	End Property

    Public Property AngleSweep() As Integer
		Get
			Return _angleSweep
		End Get
		Set(ByVal value As Integer)
			_angleSweep = value
		End Set
	End Property

	Public Property Solution() As String
		Get
			Return _solution
		End Get
		Set(ByVal value As String)
			_solution = value
		End Set
	End Property

    Public Property Task() As AnglesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As AnglesTaskEnumeration)
            _task = value
        End Set
    End Property

#End Region

#Region " methods "

    ''' <summary>
    ''' Classifies the sweep in case order: 90 is Right, anything below 90 (zero and negatives
    ''' included) Acute, 91 to 179 Obtuse, 180 Straight, above 180 Reflex. For example a sweep of
    ''' 135 with task ClassifyAndMeasure gives "135", Chr(186), a space and "Obtuse". A task
    ''' matching none of the three cases leaves Solution unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim typeString As String = String.Empty
        Select Case Me.AngleSweep
            Case 90
                typeString = "Right"
            Case Is < 90
                typeString = "Acute"
            Case 91 To 179
                typeString = "Obtuse"
            Case 180
                typeString = "Straight"
            Case Is > 180
                typeString = "Reflex"
        End Select

        Select Case Me.Task
            Case AnglesTaskEnumeration.Classify
                Solution = typeString
            Case AnglesTaskEnumeration.Measure
                Solution = AngleSweep & Chr(186)
            Case AnglesTaskEnumeration.ClassifyAndMeasure
                Solution = AngleSweep & Chr(186) & " " & typeString
        End Select


    End Sub

    ''' <summary>
    ''' Nothing is written for a Nothing writer, which is returned as given.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("angleBase", Me.AngleBase.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("angleSweep", Me.AngleSweep.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Me.Solution)
            writer.WriteEndElement()
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, so it relies on the order WriteXml writes them:
    ''' base, sweep, then solution. Nothing is read when the iterator is Nothing.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then

            iterator.Current.MoveToFirstAttribute()
            Me.AngleBase = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.AngleSweep = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Solution = iterator.Current.Value

        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

#End Region

End Class
