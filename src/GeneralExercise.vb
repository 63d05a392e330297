'This calss serves as the base of all miscellaneous exercises
Public MustInherit Class GeneralExercise
    Inherits Items.Exercise

#Region "Properties"

#Region "Public"

    ''' <summary>
    ''' Returns the lines collection
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Lines() As Components.XLineCollection
        Get
            Return _lines
        End Get
    End Property

    ''' <summary>
    ''' Returns the label collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Labels() As Components.XLabelCollection
        Get
            Return _labels
        End Get
    End Property

#End Region

#End Region

#Region "Member Variables"

    ''' <summary>
    ''' Stores the lines in the exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private _lines As New Components.XLineCollection

    ''' <summary>
    ''' Stores the lables in the exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private _labels As New Components.XLabelCollection

#End Region

#Region "Methods"

#Region "Construction and Destruction"

    ''' <summary>
    ''' Creates a new general exercise
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
    End Sub

#End Region

#Region "Public"


    ''' <summary>
    ''' Refresh the format of the structure
    ''' </summary>
    ''' <param name="font">The font to use</param>
    ''' <param name="color">The color to use</param>
    ''' <remarks>
    ''' The font and color can change as the user changes 
    ''' the number of sigfigs, turns on or off scientific notation
    ''' or changes the worksheet font settings.
    ''' </remarks>
    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

    ''' <summary>
    ''' Returns the answer track 
    ''' </summary>
    ''' <returns>The width of the answer track</returns>
    ''' <remarks></remarks>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' The derived structure must contain a label keyed "answer".
        Return Labels("answer").Width
    End Function

    ''' <summary>
    ''' Sets the autoanswer line label
    ''' </summary>
    ''' <param name="visible">Visible</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' Lines with any other key keep their visibility.
        For Each line As Components.XLine In Lines
            Select Case line.Key

                ' "answerLine" and "answerLine1" are treated alike, so one-line exercises and the
                ' first of two lines both follow this setting.
                Case "answerLine", "answerLine1"
                    'A one line exercise
                    line.Visible = visible

                ' This is the second line of a two-line exercise.
                Case "answerLine2"
                    line.Visible = visible


            End Select

        Next
    End Sub


    ''' <summary>
    ''' Applies the font color change
    ''' </summary>
    ''' <param name="newColor">The new color</param>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        ' The answer label keeps its own color. Every other label and every line takes the new
        ' color.
        For Each label As Components.XLabel In Labels
            'The answer label should not be recolored here
            If label.Key <> "answer" Then
                label.Color = newColor
            End If
        Next
        For Each line As Components.XLine In Lines
            line.Color = newColor
        Next
    End Sub


    ''' <summary>
    ''' Adjusts the left location by the given amount.
    ''' </summary>
    ''' <param name="leftAdjustment">The amount to adjust the X1 by</param>
    ''' <remarks>
    ''' This occurs when when sharing exercise dimensions are
    ''' enabled.  In this instance, only the X1 is set.  There is 
    ''' no need to reset the height.
    ''' </remarks>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        'First adjust lefts
        MyBase.AdjustLocationLeft(leftAdjustment)

        'Now adjust the lefts of all the objects in the 
        'exercise
        For Each label As Components.XLabel In Labels
            'Labels
            label.Left += leftAdjustment
        Next

        'lines
        For Each line As Components.XLine In Lines
            ' Both ends move, so each line keeps its length.
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Adjusts the Top position of the exercise
    ''' </summary>
    ''' <param name="topAdjustment">The amout to adjust by.</param>
    ''' <remarks>
    ''' This happens when the user changes the style.  We don't
    ''' want to go through the trouble of calculating the dimensions when we already
    ''' calculated it to be the same before plus. This way, we can change
    ''' the top adjustment without having to recalculate the dimensions thus taking up
    ''' less memory
    ''' </remarks>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        'First adjust tops
        MyBase.AdjustLocationTop(topAdjustment)

        'Now adjust the tops of all the objects in the 
        'exercise

        'labels
        For Each label As Components.XLabel In Labels
            ' Only stored tops move, and dimensions are not recalculated.
            label.Top += topAdjustment
        Next

        'lines
        For Each line As Components.XLine In Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Draws the exercise
    ''' </summary>
    ''' <param name="graphics">The graphics object to draw to</param>
    ''' <param name="offsetLeft">The left offset of the drawing</param>
    ''' <param name="offsetTop">The top offset of the drawing</param>
    ''' <param name="zoom">THe zoom</param>
    ''' <remarks>
    ''' The graphics object could be another graphics object
    ''' to allow multiple drawing objects.  If so, this offests 
    ''' by the given left and top positions
    ''' </remarks>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        'Draw the number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)


        'Draw the labels; the answer is drawn only when the key is drawn
        For Each label As Components.XLabel In Labels
            ' The answer appears only on the key. All other labels are always drawn, with drawKey
            ' passed along.
            If label.Key = "answer" Then
                'Draw it if the key is true
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

        'Drwa the lines
        For Each line As Components.XLine In Lines
            ' Visibility is set through SetAnswerLineVisibility, and lines are drawn over the
            ' labels.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clones the object and returns a deep copy.
    ''' </summary>
    ''' <param name="clonedExercise">The object to clone into</param>
    ''' <returns>The cloned object</returns>
    ''' <remarks>
    ''' Must pass an object to clone into.
    ''' This allows for inherticane of the clone method. 
    ''' Note, that the passed object must inherit from
    ''' the current object.
    ''' </remarks>
    Public Overloads Function Clone(ByVal clonedExercise As GeneralExercise) As GeneralExercise

        ' The argument is checked before any member of the target is touched.
        If clonedExercise Is Nothing Then
            Throw New ArgumentNullException("clonedExercise")
        End If

        ' Only labels, lines and the exercise number are copied here. ExerciseNumber must be set,
        ' or its Clone call raises a NullReferenceException.
        clonedExercise._labels = CType(_labels.Clone, Components.XLabelCollection)
        clonedExercise._lines = CType(_lines.Clone, Components.XLineCollection)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)

        Return clonedExercise

    End Function

#End Region

#End Region


End Class
