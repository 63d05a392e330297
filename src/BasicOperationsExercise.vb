Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.MyMath

    ''' <summary>
    ''' This class represents the base worksheet structure for
    ''' an addition, subtraction, multiplication or division exercise
    ''' </summary>
    ''' <remarks></remarks>
Public MustInherit Class BasicOperationsExercise
    Inherits Items.Exercise


    ''' <summary>Stores the color of the lines in this exercise.  
    ''' This is necessary for an awkward formatting issue involving
    ''' how division problems are displayed.</summary>
    Private m_lineColor As Color

#Region "Properties"

#Region "Public"

    ''' <summary>
    ''' Returns or sets the hidden value in the problem
    ''' </summary>
    ''' <remarks></remarks>
    Public Property HiddenValue() As Integer

    ''' <summary>
    ''' Returns or sets the hidden value style
    ''' </summary>
    ''' <remarks></remarks>
    Public Property HiddenValueStyle() As Integer

    ''' <summary>
    ''' Returns or sets the operation 
    ''' 0=Addition; 1=Subtraction; 2=Multiplication; 3=Division
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Operation() As Integer

    ''' <summary>
    ''' Returns the operands in the equation
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property NumberGroup() As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property

    ''' <summary>
    ''' Returns the lines collection
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    ''' <summary>
    ''' Returns the label collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Labels() As XLabelCollection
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
    Private _lines As New XLineCollection

    ''' <summary>
    ''' Stores the lables in the exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private _labels As New XLabelCollection

    ''' <summary>
    ''' Stores the number group
    ''' </summary>
    ''' <remarks></remarks>
    Private _numberGroup As NumberGroup

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates a new basic operations exercise
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Creates a new basic operations exercise
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

#End Region

#Region "Methods"

#Region "Public"

    ''' <summary>
    ''' Adds the passed number group to the exercise
    ''' </summary>
    ''' <param name="numberGroup">The number group to add</param>
    ''' <remarks></remarks>
    Public Sub AddNumberGroup(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    ''' <summary>
    ''' Creates the structure of the exercise
    ''' </summary>
    ''' <param name="orientation">The orientation of the exercise</param>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)

        'The difference between the vertical and horizontal structure pertains
        'to the labels.  For example, vertical orientated exercises have labels for
        'both the root labels and the solution label.  However, horizontal oriented
        'exercises have only a solution label.
        Me.Orientation = orientation
        ' Both collections are emptied first so that calling CreateStructure again rebuilds the
        ' labels and lines rather than adding a second set under the same keys.
        Labels.Clear()
        Lines.Clear()
        ' The vertical structure adds a "divider" line and no "equals" label, and the horizontal
        ' structure does the reverse. Later code that looks up labels or lines by key must go
        ' through the same Orientation test.
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Creates a new stucture for an exercise with a vertical orientation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateNewStructureVertical()
        'Lable all positioning is as far as possible
        'Value 1
        Dim label As New XLabel
        ' Far alignment right-aligns the digits so that value1, value2 and the answer line up by
        ' place value in the stacked column.
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "value1")

        'Value 2
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "value2")

        'Solution
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        'Operand
        label = New XLabel
        Labels.Add(label, "operand")

        'Lines
        Dim line As New XLine
        ' The divider gets its coordinates later, in SetLocationLeftVertical and
        ' SetLocationTopVertical.
        Lines.Add(line, "divider")

    End Sub

    ''' <summary>
    ''' Creates a new stucture for an exercises with a horizontal 
    ''' orientation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateNewStructureHorizontal()

        'Value 1
        Dim label As New XLabel
        ' HiddenValue is read only here, while the structure is built (0=value1, 1=value2,
        ' 2=answer). It must be set before CreateStructure, and changing it later does not realign
        ' these labels until the structure is rebuilt.
        If HiddenValue = 0 Then
            label.Alignment = StringAlignment.Center
        Else
            label.Alignment = StringAlignment.Near
        End If
        Labels.Add(label, "value1")

        'Operand
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "operand")

        'Value 2
        label = New XLabel
        If HiddenValue = 1 Then
            label.Alignment = StringAlignment.Center
        Else
            label.Alignment = StringAlignment.Near
        End If
        Labels.Add(label, "value2")

        'Equals
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "equals")

        'Solution
        label = New XLabel
        label.Alignment = StringAlignment.Near
        ' AdjustLocationLeft shifts HiddenValueX1 and HiddenValueX2 only on labels whose
        ' HiddenValue is 2, so this marker keeps the answer's blank bounds moving with the label.
        label.HiddenValue = 2
        Labels.Add(label, "answer")

    End Sub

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
    Public Overridable Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'First, let's do the labels
        For Each label As XLabel In Labels
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            ' Every label sets the same value here. With an empty label collection, m_lineColor
            ' keeps its previous value.
            m_lineColor = color
            Select Case label.Key
                Case "value1"
                    ' NumberGroup must be set, through the constructor or AddNumberGroup, and must
                    ' hold at least two numbers and a solution before this runs.
                    label.Text = NumberGroup.Numbers(0).FormattedValue
                Case "value2"
                    label.Text = NumberGroup.Numbers(1).FormattedValue
                Case "operand"
                    ' For an Operation outside 0 to 3, the operand label keeps whatever text it
                    ' already had.
                    Select Case Me.Operation
                        Case 0 'Addition
                            label.Text = My.Resources.SymbolAddition
                        Case 1 'Subtraction
                            label.Text = My.Resources.SymbolSubtraction
                        Case 2 'Multiplication
                            label.Text = My.Resources.SymbolMultiplication
                        Case 3 'Division
                            label.Text = Utilities.GetHorizontalDivisionFormat
                    End Select
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = NumberGroup.Solution.FormattedValue
            End Select
            ' Dimensions are measured after the text is set, so the widths read by
            ' CalculateDimensions reflect the new font and text.
            label.CalculateDimensions()
        Next
        'Now the lines
        For Each line As XLine In Lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Applies the key color change to the exercise
    ''' </summary>
    ''' <param name="keyColor">The new key color</param>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each label As XLabel In _labels
            label.KeyColor = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Calculate the dimensions so that the worksheet can adjust the page 
    ''' </summary>
    ''' <remarks>
    ''' Calculation of the outer width is a function of 
    ''' the inner width plus exercise edge scheme borders plus
    ''' exercise number area width.  Height is calculated differently.
    ''' Calculation of the height is such the the height of the top border
    ''' is decreased by 4pixels or so and increased at the bottom by the same
    ''' amount.  By doing this, the top and bottom never overlap
    ''' when the exercises are packed tightly.
    ''' </remarks>
    Public Overrides Sub CalculateDimensions()

        ' Run this after RefreshStructureFormat, because every branch reads the label sizes
        ' measured there.
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If


    End Sub

    ''' <summary>
    ''' Calculates the inner width of a vertically oriented exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerWidthVertical()
        'Start by determining teh width without the answer
        Dim width As Integer = 0
        'The wider value determines the length
        If Labels("value1").Width > Labels("value2").Width Then
            width = Labels("value1").Width
        Else
            width = Labels("value2").Width
        End If
        'Add operand
        width += Labels("operand").Width
        'Check the answer.  In stacked oriented problems, the answer must
        'be equally as wide as the other numbers (except in division problems)
        If Operation <> 3 Then 'Not a division problem
            If HiddenValue = 2 Then 'Answer is hidden
                If HiddenValueStyle = 0 Then 'Blanks
                    If Labels("answer").Width < width Then
                        Labels("answer").Width = width
                    End If
                End If
            End If
        End If
        'Set inner width with the known width
        InnerWidth = width
        ' The outer width adds the exercise numbering area to the left of the problem.
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Calculates the inner width of a horizontally oriented exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerWidthHorizontal()
        'Set width to 0
        Dim width As Integer = 0
        'These problems only have one label that requires width changes.
        'It is the answer label.  Every other label is expected to have a 
        'width that cannot be changed.
        Dim count As Integer
        Dim labelWidth As Integer
        Dim totalWidth2 As Integer
        ' Each label adds its width plus a 2-pixel gap, the same 2-pixel step that
        ' SetLocationLeftHorizontal uses between labels.
        For count = width To Labels.Count - 2
            labelWidth = Labels(count).Width
            totalWidth2 += labelWidth
            totalWidth2 += 2
        Next
        InnerWidthSansAnswer = totalWidth2
        InnerWidth = totalWidth2 + 2 + Labels("answer").Width
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Calculates the inner height of a vertically oriented exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerHeightVertical()
        'The overall height will be the height of the value 1 label 
        'plus the height of the value 2 label plus a space and some
        'lines 
        Dim height As Integer = Labels("value1").Height + Labels("value2").Height
        ' The extra 2 pixels equal the gap that SetLocationTopVertical leaves above the answer,
        ' where the divider is drawn. For example, three labels 20 high give 62.
        height += Labels("answer").Height + 2
        InnerHeight = height
    End Sub

    ''' <summary>
    ''' Calculates the inner height of a horizontally oriented exercise
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0
        ' All horizontal labels share one top, so the answer's height alone sets the inner height.
        height = Labels("answer").Height
        InnerHeight = height
    End Sub

    ''' <summary>
    ''' Sets the location left of the exercise.  
    ''' </summary>
    ''' <param name="left">The left location</param>
    ''' <remarks>
    ''' Also sets the column width to allow the worksheet to calcualte the column
    ''' width so that when horizontal problems are bottom aligned by the worksheet,
    ''' the answer can be right aligned in horizontally oriented problems 
    ''' and so that withing bounds objects can be centered.
    ''' </remarks>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        'Left and column width have been passed.  Set the properties
        MyBase.SetLocationLeft(left, columnWidth)


        ' InnerWidth must already be calculated, because the vertical layout right-aligns against
        ' it.
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub


    ''' <summary>
    ''' Sets the location left for a vertically oriented exercise
    ''' </summary>
    ''' <param name="left">The left position</param>
    ''' <remarks></remarks>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        'We know the left coodinate of the exercise.  
        'Now put the labels in the exercise
        'Place the operand.  It defines the left most point of the exercises
        Labels("operand").Left = left + ExerciseNumberingAreaWidth

        'Now put the answer at the inner width plus the exercise numbering area width
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        'Now do the values
        Labels("value1").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("value1").Width
        Labels("value2").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("value2").Width

        'Now do the lines
        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    ''' <summary>
    ''' Sets the location left for a horizontally oriented exercise
    ''' </summary>
    ''' <param name="left">The left coordinate</param>
    ''' <remarks></remarks>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        'We know the left coodinate of the exercise.  
        'Start with the value 1. Add the left coordinate to the width of the exercise 
        'number label to get to current left coordinate.
        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth

        'First the left value.  
        Labels("value1").Left = currentLeft
        'Adjust the currentleft coordinate
        currentLeft += Labels("value1").Width + 2

        'Now the addition/subtraction/multiplication/division
        Labels("operand").Left = currentLeft
        'Adjust the the currentLeft coordinate
        currentLeft = currentLeft + Labels("operand").Width + 2

        'Now the second value
        Labels("value2").Left = currentLeft
        'Adjust the currentlLeft coordinate
        currentLeft = currentLeft + Labels("value2").Width + 2

        'Now the "="
        Labels("equals").Left = currentLeft
        'Adjust the currentLeft coordinate
        currentLeft = currentLeft + Labels("equals").Width + 2

        'Now the answer
        ' check the hidden label property (2=answer; 1=number2, 0=number1)
        If HiddenValue = 2 Then
            ' When the answer is hidden, the blank runs from the answer's left edge to the right
            ' edge of the column (left + columnWidth). SetLocationLeft must therefore receive the
            ' real column width.
            Labels("answer").Left = currentLeft

            ' must save the hidden value labels X1 & X2 to allow
            ' the label to draw the blanks appropriately later
            Labels("answer").HiddenValueX1 = currentLeft
            Labels("answer").HiddenValueX2 = left + columnWidth

        Else
            Labels("answer").Left = currentLeft
        End If


    End Sub

    ''' <summary>
    ''' Sets the location top of the exercise.  
    ''' </summary>
    ''' <param name="top">What to set the top coordinate to.
    ''' It is the top coordinate of the exercise and is set by
    ''' the worksheet when the exercise is first created.  The worksheet then calls CalculateDimensions
    ''' method to set the height and then calls the setLocationTop method to set the top.
    ''' The worksheet also calls this methods when the user POSTS the page.</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        'This method basically fixes the height problem.  The height
        'is different depending on the style used by the worksheet.  
        'If we didn't compensate for this here, the lines would be off.

        'Top Coordinate.  Set the base class properties
        MyBase.SetLocationTop(top)


        ' The base top is set first, and then each label and line is placed from the same top
        ' value.
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)

        End If

    End Sub

    ''' <summary>
    ''' Sets the location top for a vertically oriented exercise
    ''' </summary>
    ''' <param name="top">The top coordinate</param>
    ''' <remarks></remarks>
    Private Sub SetLocationTopVertical(ByVal top As Integer)

        'We have the top coordinate of the exercise. 
        'This becomes the starting top for the first label
        Dim currentTop As Integer = top

        'The firt label to be added is the value 1 label
        Labels("value1").Top = currentTop

        'Next add the second label.
        'Adjust the top
        currentTop += Labels("value1").Height
        ' The operand shares the second row with value2.
        Labels("value2").Top = currentTop

        'The operand sits beside the second value
        Labels("operand").Top = currentTop

        'Now the answer below the second value
        currentTop += Labels("value2").Height + 2
        ' This 2-pixel gap matches the +2 in CalculateInnerHeightVertical.
        Labels("answer").Top = currentTop

        'Now set the divider.  It should be at the answer top point - 1
        'and the X2 point should be at the X1 point
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1

    End Sub

    ''' <summary>
    ''' Sets the location top for a horizontally oriented exercise
    ''' </summary>
    ''' <param name="top">The top coordinate</param>
    ''' <remarks></remarks>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        'All coordinates are the same in horizontally oriented problems
        For Each label As XLabel In Labels
            ' Horizontal labels all share the exercise top. No line positions are set here.
            label.Top = top
        Next
    End Sub

    ''' <summary>
    ''' Returns the hiddenValue of the exercise
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AcquireHiddenValue() As Integer
        Return HiddenValue
    End Function

    ''' <summary>
    ''' Return the width of the widest label
    ''' </summary>
    ''' <returns>Integer - the width of the widest label</returns>
    Public Function WidestLabel() As Integer
        ' The result starts at 0, so an empty collection, or labels with no positive width,
        ' returns 0.
        Dim currentWidestLabel As Integer
        For Each label As XLabel In Labels

            'If the width is greater than the widest so far, mark that one
            If label.Width > currentWidestLabel Then
                currentWidestLabel = label.Width
            End If

        Next
        Return currentWidestLabel
    End Function

    ''' <summary>
    ''' Set the length of the answer line
    ''' </summary>
    ''' <param name="width">The width of the label</param>
    ''' <remarks></remarks>
    Public Sub SetAnswerLabelWidth(ByVal width As Integer)

    End Sub

    ''' <summary>
    ''' Sets the value 1 width
    ''' </summary>
    ''' <param name="width">The width to set</param>
    ''' <remarks></remarks>
    Public Sub SetValue1LabelWidth(ByVal width As Integer)
        ' The new width affects positions only after CalculateDimensions and SetLocationLeft run
        ' again.
        _labels("value1").Width = width
    End Sub

    ''' <summary>
    ''' Sets the value 2 width
    ''' </summary>
    ''' <param name="width">The width to set</param>
    ''' <remarks></remarks>
    Public Sub SetValue2LabelWidth(ByVal width As Integer)
        _labels("value2").Width = width
    End Sub

    ''' <summary>
    ''' Applies the font color change
    ''' </summary>
    ''' <param name="newColor">The new color</param>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        'Set the linecolor member variable to this color incase a division 
        'solution is to be drawn
        m_lineColor = newColor

        For Each label As XLabel In _labels
            label.Color = newColor
        Next
        For Each line As XLine In Lines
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
        For Each label As XLabel In Labels
            'Labels
            label.Left += leftAdjustment

            'Hidden value labels hidden value X1 & X2 properties
            If label.HiddenValue = 2 Then
                label.HiddenValueX1 += leftAdjustment
                label.HiddenValueX2 += leftAdjustment
            End If
        Next

        'lines
        For Each line As XLine In Lines
            ' Both ends move, so the line keeps its length.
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
        For Each label As XLabel In Labels
            ' Shifting every stored top keeps the layout without recalculating dimensions. Hidden
            ' value X bounds are horizontal and need no change here.
            label.Top += topAdjustment
        Next

        'lines
        For Each line As XLine In Lines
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

        'Draw based on the operation
        Select Case Me.Operation
            ' For an Operation outside 0 to 3, no labels are drawn, only the exercise number and
            ' the lines.
            Case 0, 1, 2 'addition; subtraction; multiplication
                DrawNonDivision(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Case 3 'Division
                DrawDivision(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End Select

        'Drwa the lines
        For Each line As XLine In Lines
            ' Lines are drawn after the labels, so they appear on top of them.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    '''Draws the non division case
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="offsetLeft"></param>
    ''' <param name="offsetTop"></param>
    ''' <param name="zoom"></param>
    ''' <remarks></remarks>
    Private Sub DrawNonDivision(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' The key is chosen from HiddenValue in the same way as in DrawDivision.
        Dim hiddenLabelKey As String = String.Empty
        'Draw the key if needed.  Store the label by index for later
        Select Case HiddenValue
            Case 0
                hiddenLabelKey = "value1"
            Case 1
                hiddenLabelKey = "value2"
            Case 2
                hiddenLabelKey = "answer"
        End Select


        'Step through the labels, draw key label and visible
        For Each label As XLabel In _labels

            'Draw the hidden value
            If label.Key = hiddenLabelKey Then
                'If I am in the vertical orientation and it's the value 2 label
                ' and it's blanks, we need to draw the hidden value differently.
                'To make this easier, since if one applies in this end, they all apply (one
                'will not happen without the other, we'll just check the first one and assume 
                'it's true for the second and third
                If (Me.Orientation = OrientationEnumeration.Vertical And hiddenLabelKey = "value2" And HiddenValueStyle = 0) Then
                    'Lines will never happen in vertically oriented problems
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, 2, drawKey, m_lineColor)
                Else
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, HiddenValueStyle, drawKey, m_lineColor)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Draws the division case
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="offsetLeft"></param>
    ''' <param name="offsetTop"></param>
    ''' <param name="zoom"></param>
    ''' <remarks></remarks>
    Private Sub DrawDivision(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        Dim hiddenLabelKey As String = String.Empty
        'Draw the key if needed.  Store the label by index for later
        Select Case HiddenValue
            Case 0
                hiddenLabelKey = "value1"
            Case 1
                hiddenLabelKey = "value2"
            Case 2
                hiddenLabelKey = "answer"
        End Select


        'Step through the labels, draw key label and visible
        For Each label As XLabel In _labels

            'Draw the hidden value
            If label.Key = hiddenLabelKey Then
                'If I am in the vertical orientation and it's the answer label
                ' and it's blanks, we need to draw the hidden value differently.
                'To make this easier, since if one applies in this end, they all apply (one
                'will not happen without the other, we'll just check the first one and assume 
                'it's true for the second and third
                If (Me.Orientation = OrientationEnumeration.Vertical And hiddenLabelKey = "answer" And HiddenValueStyle = 0) Then
                    'Lines will never happen in vertically oriented problems
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, 2, drawKey, m_lineColor)
                Else
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, HiddenValueStyle, drawKey, m_lineColor)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the formatted solution
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function AcquireFormattedSolution() As String
        ' Any value outside 0 to 2 falls back to the solution, the same as 2.
        Select Case HiddenValue
            Case 0
                Return NumberGroup.Numbers(0).FormattedValue
            Case 1
                Return NumberGroup.Numbers(1).FormattedValue
            Case 2
                Return NumberGroup.Solution.FormattedValue
            Case Else
                Return NumberGroup.Solution.FormattedValue
        End Select
    End Function

    ''' <summary>
    ''' Writes the xml information about the exercise
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' For matching basic operations exercies, we need to store 
    ''' the number, its decimal places and each of the values in the 
    ''' selected sets
    ''' </remarks>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' A writer of Nothing writes nothing and is returned as Nothing.
        If Not writer Is Nothing Then

            'Begin the exercise element
            writer.WriteStartElement("exercise")

            'Write each number
            For i As Integer = 0 To NumberGroup.Numbers.Count - 1
                'Begin the number element
                writer.WriteStartElement("number")
                ' The raw generated value is written, not the formatted text. Invariant culture
                ' keeps the decimal separator the same whatever the machine's locale.
                writer.WriteAttributeString("value", NumberGroup.Numbers(i).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(i).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
                'End the number element
                writer.WriteEndElement()
            Next

            'End the exercise element
            writer.WriteEndElement()
        End If

        ' Only the numbers are written. The solution, operation and hidden value are not part of
        ' this element.
        Return writer

    End Function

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
    Public Overloads Function Clone(ByVal clonedExercise As BasicOperationsExercise) As BasicOperationsExercise

        ' The argument is checked before any member of the target is touched.
        If clonedExercise Is Nothing Then
            Throw New ArgumentNullException("clonedExercise")
        End If

        ' Only labels, lines, the number group and the exercise number are copied here.
        ' HiddenValue, HiddenValueStyle, Operation and m_lineColor stay as the target already has
        ' them.
        clonedExercise._labels = CType(_labels.Clone, XLabelCollection)
        clonedExercise._lines = CType(_lines.Clone, XLineCollection)
        ' NumberGroup and ExerciseNumber must be set, or these calls raise a
        ' NullReferenceException.
        clonedExercise._numberGroup = CType(NumberGroup.Clone, NumberGroup)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return clonedExercise

    End Function

#End Region

#End Region


End Class
