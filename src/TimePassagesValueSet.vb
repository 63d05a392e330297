' Holds one time-passage problem: a start time, an elapsed number of hours and minutes, a task
' direction and a clock face. It also holds the derived result time and question.
' CalculateSolution uses Task to pick AddTime or SubtractTime, which compute the result on a
' 12-hour dial, and then it builds the question wording. WriteXml and ReadXml exchange only the
' inputs, as attributes of a valueSet element. The result and the question come from
' CalculateSolution after loading.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml

Public Class TimePassagesValueSet
    Implements ICloneable

#Region "Class Level Declarations"
    Private _task As TimePassagesTaskEnumeration
    Private _currentMinutes As Integer
    Private _currentHours As Integer
    Private _nextMinutes As Integer
    Private _nextHours As Integer
    ''' <summary>
    ''' Together with _resultHours, this is written only by AddTime and SubtractTime.
    ''' </summary>
    Private _resultMinutes As Integer
    Private _resultHours As Integer
    Private _clockFace As Integer
    ''' <summary>
    ''' Set by CalculateSolution from the elapsed amounts.
    ''' </summary>
    Private _question As String
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Properties"
    Public Property Task() As TimePassagesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As TimePassagesTaskEnumeration)
            _task = value
        End Set
    End Property

    Public Property CurrentMinutes() As Integer
        Get
            Return _currentMinutes
        End Get
        Set(value As Integer)
            _currentMinutes = value
        End Set
    End Property

    Public Property CurrentHours() As Integer
        Get
            Return _currentHours
        End Get
        Set(value As Integer)
            _currentHours = value
        End Set
    End Property

    Public Property NextMinutes() As Integer
        Get
            Return _nextMinutes
        End Get
        Set(value As Integer)
            _nextMinutes = value
        End Set
    End Property

    Public Property NextHours() As Integer
        Get
            Return _nextHours
        End Get
        Set(value As Integer)
            _nextHours = value
        End Set
    End Property

    Public Property ResultMinutes() As Integer
        Get
            Return _resultMinutes
        End Get
        Set(value As Integer)
            _resultMinutes = value
        End Set
    End Property

    Public Property ResultHours() As Integer
        Get
            Return _resultHours
        End Get
        Set(value As Integer)
            _resultHours = value
        End Set
    End Property

    Public Property ClockFace() As Integer
        Get
            Return _clockFace
        End Get
        Set(value As Integer)
            _clockFace = value
        End Set
    End Property

    Public Property Question() As String
        Get
            Return _question
        End Get
        Set(value As String)
            _question = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Sub CalculateSolution()

        Dim NextHoursText As String = String.Empty
        Dim NextMinutesText As String = String.Empty

        ' Only exactly 1 is singular, so zero reads as "0 minutes".
        If NextHours = 1 Then NextHoursText = " hour " Else NextHoursText = " hours "
        If NextMinutes = 1 Then NextMinutesText = " minute" Else NextMinutesText = " minutes"

        ' A Task value outside these two cases leaves the results and the question unchanged.
        Select Case Task
            Case TimePassagesTaskEnumeration.TimeFuture
                AddTime()
                If NextHours = 0 Then
                    ' Zero hours drops the hour part, as in "in 45 minutes?". Two hours and no
                    ' minutes reads "in 2 hours 0 minutes?".
                    Question = "What time will it be in " & CStr(NextMinutes) & NextMinutesText & "?"
                Else
                    Question = "What time will it be in " & CStr(NextHours) & NextHoursText & CStr(NextMinutes) & NextMinutesText & "?"
                End If
            Case TimePassagesTaskEnumeration.TimePast
                SubtractTime()
                If NextHours = 0 Then
                    Question = "What time was it " & CStr(NextMinutes) & NextMinutesText & " ago?"
                Else
                    Question = "What time was it " & CStr(NextHours) & NextHoursText & CStr(NextMinutes) & NextMinutesText & " ago?"
                End If
        End Select

    End Sub

    Public Sub AddTime()
        ' For 3:50 plus 1 h 25 m, the minutes total 75, which becomes 15 with a carry of 1. The
        ' hours are then 3 + 1 + 1 = 5, giving 5:15.
        ResultMinutes = CurrentMinutes + NextMinutes
        Dim carryOver As Integer
        If ResultMinutes > 59 Then
            carryOver = 1
            ResultMinutes -= 60
        End If
        ResultHours = CurrentHours + NextHours + carryOver
        ' A single subtraction of 12 wraps the hour. For 11:30 plus 2 h 40 m, the hours come to 11
        ' + 2 + 1 = 14, which becomes 2. A result of exactly 12 is kept as 12.
        If ResultHours > 12 Then ResultHours -= 12
    End Sub

    Public Sub SubtractTime()
        Dim carryOver As Integer
        If CurrentMinutes >= NextMinutes Then
            ResultMinutes = CurrentMinutes - NextMinutes
        Else
            ' This is a borrow. For 4:10 minus 25 minutes, 60 − 15 = 45 and one hour is carried.
            ResultMinutes = 60 - (NextMinutes - CurrentMinutes)
            carryOver = 1
        End If

        If CurrentHours >= (NextHours + carryOver) Then
            ResultHours = CurrentHours - NextHours - carryOver
        Else
            ' This wraps past 12 o'clock. For 1:00 minus 3 h, the hour is 12 − 2 − 0 = 10, giving
            ' 10:00.
            ResultHours = 12 - (NextHours - CurrentHours) - carryOver
        End If

        ' An exact landing on zero is shown as 12. For example, 5:00 minus 5 h gives 0, which
        ' becomes 12.
        If ResultHours = 0 Then ResultHours = 12
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("currentHours", CurrentHours.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("currentMinutes", CurrentMinutes.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextHours", NextHours.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextMinutes", NextMinutes.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("task", CStr(CInt(Task)))
            writer.WriteAttributeString("clockFace", ClockFace.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, not by name. They must therefore come in WriteXml's
            ' order: currentHours, currentMinutes, nextHours, nextMinutes, task, clockFace.
            iterator.Current.MoveToFirstAttribute()
            CurrentHours = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            CurrentMinutes = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            NextHours = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            NextMinutes = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' Task is parsed with CInt rather than the invariant helper used for the other
            ' attributes.
            Task = CType(CInt(iterator.Current.Value), TimePassagesTaskEnumeration)
            iterator.Current.MoveToNextAttribute()
            ClockFace = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is independent here, because every field is an Integer, an enum or an
        ' immutable String.
        Return MemberwiseClone()
    End Function

#End Region

End Class
