' Turns a measuring-rectangles value set into a printable exercise. The exercise is a rectangle
' with its width answer below it, its height answer to its right, and optional perimeter and area
' answers inside it. The value set supplies the pixel size and the fraction answers, which are
' copied into fraction labels. A caller first sets fonts and colors with RefreshStructureFormat,
' then calls CalculateDimensions, then SetLocationLeft and SetLocationTop, because each step reads
' sizes or positions set by the one before it. Edit runs the editor dialog and rebuilds the value
' set and labels when the user confirms.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Fractions
Imports ZallaLor.MathResourceStudio5.Settings
Imports System.Drawing.Printing
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Forms
Imports System.Drawing.Text
Imports ZallaLor.MathResourceStudio5.Utilities

Namespace Geometry
Public Class MeasuringRectanglesExercise
    Inherits Exercise

    ''' <summary>
    ''' The value set holds the data and the answers. The labels and the rectangle are only display
    ''' objects that are rebuilt from it.
    ''' </summary>
    Private mValueSet As New MeasuringRectanglesValueSet
    Private mFractionWidth As New XFractionLabel
    Private mFractionHeight As New XFractionLabel
    Private mFractionPerimeter As New XFractionLabel
    Private mFractionArea As New XFractionLabel
    Private mRectangle As New XRectangle
    Private mLabelPerimeter As New XLabel
    Private mLabelArea As New XLabel

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Fills the four fraction labels right away. The parameterless constructor leaves them unset
    ''' until Edit calls UpdateFraction.
    ''' </summary>
    Public Sub New(ByVal valueSet As MeasuringRectanglesValueSet)
        mValueSet = valueSet
        Me.UpdateFraction()
    End Sub

#Region "Initialize methods"
    ''' <summary>
    ''' Copies each solution fraction (numerator, denominator, whole part) into its label. It must
    ''' run again after the value set recomputes its solutions, or the labels keep showing the old
    ''' answers.
    ''' </summary>
    Private Sub UpdateFraction()
        mFractionWidth.SetValues(mValueSet.SolutionWidth.Numerator, mValueSet.SolutionWidth.Denominator, mValueSet.SolutionWidth.CardinalNumber)
        mFractionHeight.SetValues(mValueSet.SolutionHeight.Numerator, mValueSet.SolutionHeight.Denominator, mValueSet.SolutionHeight.CardinalNumber)
        mFractionPerimeter.SetValues(mValueSet.SolutionPerimeter.Numerator, mValueSet.SolutionPerimeter.Denominator, mValueSet.SolutionPerimeter.CardinalNumber)
        mFractionArea.SetValues(mValueSet.SolutionArea.Numerator, mValueSet.SolutionArea.Denominator, mValueSet.SolutionArea.CardinalNumber)
    End Sub
    Public Overrides Sub CreateStructure()
        mLabelPerimeter.Alignment = StringAlignment.Center
        mLabelArea.Alignment = StringAlignment.Center
    End Sub
    ''' <summary>
    ''' Uses the value set's snapped pixel Width and Height, not the raw base values. All answer
    ''' items share one key color. A missing font falls back to a 12 pt Arial worksheet font.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal keyColor As Color)
        If font Is Nothing Then
            font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        End If
        'Update rectangle.
        mRectangle.Width = mValueSet.Width
        mRectangle.Height = mValueSet.Height
        'Update fractions.
        mFractionWidth.Update(font, reducedFont, keyColor, keyColor)
        mFractionHeight.Update(font, reducedFont, keyColor, keyColor)
        mFractionPerimeter.Update(font, reducedFont, keyColor, keyColor)
        mFractionArea.Update(font, reducedFont, keyColor, keyColor)
        'Update labels.
        mLabelPerimeter.Text = My.Resources.LabelPerimeter
        mLabelPerimeter.Font = font
        mLabelPerimeter.Color = keyColor
        mLabelArea.Text = My.Resources.LabelArea
        mLabelArea.Font = font
        mLabelArea.Color = keyColor
    End Sub
#End Region

#Region "PrintManager methods"
    ''' <summary>
    ''' Children measure themselves first because the inner and outer sizes below are built from
    ''' their widths and heights.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        'Must determine the first row for proper horizontal alignment.
        mFractionWidth.CalculateDimensions()
        mFractionHeight.CalculateDimensions()
        mFractionPerimeter.CalculateDimensions()
        mFractionArea.CalculateDimensions()
        mLabelPerimeter.CalculateDimensions()
        mLabelArea.CalculateDimensions()
        'Now get the widest width.
        Me.CalculateInnerWidth()
        Me.CalculateInnerHeight()
    End Sub
    ''' <summary>
    ''' The height answer sits to the right of the rectangle, so it adds to the width. For example,
    ''' a 200 px rectangle with a 30 px fraction gives an inner width of 230.
    ''' </summary>
    Private Sub CalculateInnerWidth()
        Dim theWidth As Integer = mRectangle.Width
        theWidth += mFractionHeight.Width
        Me.InnerWidth = theWidth
        Me.OuterWidth = theWidth + Me.ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' The width answer sits under the rectangle, so its height adds to the rectangle's height.
    ''' </summary>
    Private Sub CalculateInnerHeight()
        Me.InnerHeight = mRectangle.Height + mFractionWidth.Height
    End Sub
    ''' <summary>
    ''' Everything is placed after the numbering area. The height answer starts at the rectangle's
    ''' right edge. The width answer is centered under the rectangle: with rLeft 50, a rectangle
    ''' width of 200 and a fraction width of 30, it starts at 50 + 100 - 15 = 135.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        'Rectangle.
        Dim rLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        mRectangle.Left = rLeft
        'Vertical fraction.
        mFractionHeight.SetHorizontalLeft(rLeft + mRectangle.Width)
        'Horizontal fraction.
        mFractionWidth.SetHorizontalLeft(rLeft + mRectangle.Width \ 2 - mFractionWidth.Width \ 2)
        'Fraction perimeter and area.
        Dim maxLengthP As Integer = mFractionPerimeter.Width + mLabelPerimeter.ExactWidth + 1
        ' Each answer row is its label, a 1 px gap, then its fraction. The wider row is centered
        ' in the rectangle and both rows share its left edge, so they line up. For example, rows
        ' of 80 and 60 with rLeft 50 and width 200 give 50 + 100 - 40 = 110. Despite its name,
        ' center holds a left coordinate.
        Dim maxLengthA As Integer = mFractionArea.Width + mLabelArea.ExactWidth + 1
        Dim center As Integer
        If maxLengthP > maxLengthA Then
            center = rLeft + mRectangle.Width \ 2 - maxLengthP \ 2
        Else
            center = rLeft + mRectangle.Width \ 2 - maxLengthA \ 2
        End If
        mLabelPerimeter.Left = center
        mFractionPerimeter.SetHorizontalLeft(center + mLabelPerimeter.ExactWidth + 1)
        mLabelArea.Left = center
        mFractionArea.SetHorizontalLeft(center + mLabelArea.ExactWidth + 1)
    End Sub
    ''' <summary>
    ''' The height answer is centered on the right side, and the width answer starts at the
    ''' rectangle's bottom. The perimeter row ends at the rectangle's mid-height and the area row
    ''' starts there, so the two rows stack around the middle. Each label's top follows its
    ''' fraction's whole-number part.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        'Rectangle.
        mRectangle.Top = top
        'Vertical fraction.
        mFractionHeight.SetLocationTop(mRectangle.Top + mRectangle.Height \ 2 - mFractionHeight.Height \ 2)
        'Horizontal fraction.
        mFractionWidth.SetLocationTop(mRectangle.Top + mRectangle.Height)
        'Fraction perimeter and area.
        mFractionPerimeter.SetLocationTop(mRectangle.Top + mRectangle.Height \ 2 - mFractionPerimeter.Height)
        mFractionArea.SetLocationTop(mRectangle.Top + mRectangle.Height \ 2)
        mLabelPerimeter.Top = mFractionPerimeter.CardinalNumber.Top
        mLabelArea.Top = mFractionArea.CardinalNumber.Top
    End Sub
    ''' <summary>
    ''' Only the answer items take the key color. The rectangle keeps its own drawing.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        mFractionHeight.SetColor(keyColor)
        mFractionWidth.SetColor(keyColor)
        mFractionPerimeter.SetColor(keyColor)
        mFractionArea.SetColor(keyColor)
        mLabelPerimeter.Color = keyColor
        mLabelArea.Color = keyColor
    End Sub
#End Region

#Region "Exercise methods"
    ''' <summary>
    ''' The dialog starts with the raw base sizes. On OK, the editor's closing check has already
    ''' required a width from 25 to 1300 and an integer height. The dimensions are then snapped
    ''' again and all solutions are recomputed.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using theEditor As New MeasuringRectanglesEditor
        theEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        theEditor.TextBox1.Text = mValueSet.BaseWidth
        theEditor.TextBox2.Text = mValueSet.BaseHeight
        Dim result As DialogResult = theEditor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            If theEditor.TextBox1.Text <> String.Empty Then
                mValueSet.BaseWidth = CInt(theEditor.TextBox1.Text)
                mValueSet.BaseHeight = CInt(theEditor.TextBox2.Text)
                ' Must come before CalculatePerimeterArea, which builds perimeter and area from
                ' the width and height fractions this call produces.
                mValueSet.SetDimensions()
                mValueSet.CalculatePerimeterArea()
                UpdateFraction()
                Return True
            End If
        End If
        End Using
        Return False
    End Function
    ''' <summary>
    ''' Width and height are always listed. Perimeter and area are added only when their flags are
    ''' set, for example "W=... H=... P=...".
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Dim result As String = String.Empty
        result = "W=" & mValueSet.SolutionWidth.ToString & " H=" & mValueSet.SolutionHeight.ToString
        If mValueSet.Perimeter Then
            result += " P=" & mValueSet.SolutionPerimeter.ToString
        End If
        If mValueSet.Area Then
            result += " A=" & mValueSet.SolutionArea.ToString
        End If
        Return result
    End Function
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        'This exercise does not contain text, so this does nothing.
    End Sub
    ''' <summary>
    ''' Every child shifts by the same amount, so the layout set by SetLocationLeft stays intact.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        mFractionHeight.AdjustLocationLeft(leftAdjustment)
        mFractionWidth.AdjustLocationLeft(leftAdjustment)
        mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
        mFractionArea.AdjustLocationLeft(leftAdjustment)
        mLabelPerimeter.Left += leftAdjustment
        mLabelArea.Left += leftAdjustment
        mRectangle.Left += leftAdjustment
    End Sub
    ''' <summary>
    ''' Same vertical shift for every child, keeping the positions from SetLocationTop.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        mFractionHeight.AdjustLocationTop(topAdjustment)
        mFractionWidth.AdjustLocationTop(topAdjustment)
        mFractionPerimeter.AdjustLocationTop(topAdjustment)
        mFractionArea.AdjustLocationTop(topAdjustment)
        mLabelPerimeter.Top += topAdjustment
        mLabelArea.Top += topAdjustment
        mRectangle.Top += topAdjustment
    End Sub
#End Region

#Region "Copy methods"
    ''' <summary>
    ''' MemberwiseClone leaves the copy pointing at the original's objects. Each reference field,
    ''' including the exercise number, is therefore replaced by its own Clone so later edits or
    ''' layout changes to one exercise do not move the other.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim result As MeasuringRectanglesExercise = MyBase.MemberwiseClone
        result.mValueSet = mValueSet.Clone
        result.mRectangle = mRectangle.Clone
        result.mFractionWidth = mFractionWidth.Clone
        result.mFractionHeight = mFractionHeight.Clone
        result.mFractionPerimeter = mFractionPerimeter.Clone
        result.mFractionArea = mFractionArea.Clone
        result.mLabelPerimeter = mLabelPerimeter.Clone
        result.mLabelArea = mLabelArea.Clone
        result.ExerciseNumber = Me.ExerciseNumber.Clone
        Return result
    End Function
#End Region

#Region "IXDrawableExercise"
    ''' <summary>
    ''' Answer items are drawn only when drawKey is set, and perimeter or area only when their flags
    ''' are on. The rectangle is always drawn last and takes no string format.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        'Draw exercise number first.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        If drawKey Then
            'Various key calcuated items must be drawn here.
            mFractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            mFractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            If mValueSet.Perimeter Then
                mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
            If mValueSet.Area Then
                mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
                mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            End If
        End If
        'Draw rectangle.
        mRectangle.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub
#End Region


#Region "IXDataElement"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
