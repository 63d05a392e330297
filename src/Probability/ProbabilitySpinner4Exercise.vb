' Draws one spinner exercise and reports its size to the base exercise layout.
' RefreshStructureFormat stores the font and colour and sizes the spinner, and CalculateDimensions
' sets the inner and outer widths. Draw paints the exercise number and then the spinner at the
' given offset and zoom, and the exercise keeps a reference to the value set it was created from.
Imports System.Drawing
Imports System.Math

Namespace Probability
Public Class ProbabilitySpinner4Exercise
    Inherits Items.Exercise

    Private m_spinner As Spinner

    ''' <summary>
    ''' Starts as an empty value set. The two-argument constructor replaces it with the set passed
    ''' in, so the exercise and the parent's ValueSets share that object.
    ''' </summary>
    Friend Property ValueSet() As ProbabilitySpinner4ValueSet = New ProbabilitySpinner4ValueSet

    Public Sub New()
    End Sub

    Public Sub New(ByVal valueSet As ProbabilitySpinner4ValueSet, ByVal operation As Integer)
        Me.ValueSet = valueSet
    End Sub

#Region "Methods"
#Region "Methods:Other"

    Public Overrides Sub CreateStructure()

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, _
                                      ByVal color As Color, _
                                      ByVal keyColor As Color, _
                                      ByVal diameter As Integer)
        ' A missing font falls back to 12-point regular Arial from FontUtilities. The font and
        ' colour are then stored on the base exercise.
        If font Is Nothing Then
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        End If
        Me.m_spinner.Height = 200
        Me.m_spinner.Width = 200
        Me.Font = font
        Me.Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

#Region "Methods"
    ''' <summary>
    ''' innerWidth is only declared, so it is 0 and the outer width equals the numbering area width
    ''' alone, for example 0 + 40 = 40.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim innerWidth As Integer
        MyBase.InnerWidth = innerWidth

        MyBase.OuterWidth = innerWidth + MyBase.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>Returns 0 as this item does not have seperate answer label</summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer

    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
    End Sub

    ''' <summary>
    ''' The base sets the top position first, so the inner locations can be worked out from it.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        SetInnerLocations()
    End Sub

    Private Sub SetInnerLocations()
    End Sub

    ''' <summary>
    ''' Converts an angle, measured counter-clockwise from the positive x-axis, and a radius into a
    ''' point. Y is subtracted because screen Y grows downward, so 90 degrees with radius 100 around
    ''' (150, 150) gives cos 0 and sin 1, which is (150, 50).
    ''' </summary>
    Private Shared Function GetPoint(ByVal Degrees As Double, _
                                     ByVal Radius As Double, _
                                     ByVal Center As Point) As Point
        Dim radians As Double = Degrees * (PI / 180)
        Dim returnPoint As New Point
        returnPoint.X = CInt(Center.X + Round(Radius * Cos(radians)))
        returnPoint.Y = CInt(Center.Y - Round(Radius * Sin(radians)))
        Return returnPoint
    End Function

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
    End Sub

    Public Overrides Function Edit() As Boolean
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        MyBase.Color = newColor
    End Sub
#End Region

#Region "Methods:Adjust Location"
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
    End Sub
#End Region

    ''' <summary>
    ''' Shallow copy: the clone shares the same ValueSet and spinner objects.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return CType(Me.MemberwiseClone, ProbabilitySpinner4Exercise)
    End Function
#End Region
#End Region

#Region "Draw"
    ''' <summary>
    ''' The exercise number is drawn before the argument checks, then the spinner at the same
    ''' offsets and zoom.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean)
        ' draws exercise number 
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Me.m_spinner.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)

        If drawKey = True Then
        End If

    End Sub
#End Region

#Region "Read and Write"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

#Region "ResetContent"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    End Sub
#End Region

End Class
End Namespace
