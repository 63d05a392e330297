Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

Namespace Money
''' <summary>
''' Shows a row of coins and bills followed by an equals sign and the answer. It also keeps an
''' optional line under each unit and an answer line.
''' </summary>
Public Class CountingMoneyExercise
    Inherits Exercise

#Region "Fields"
    ''' <summary>
    ''' Holds the values for this exercise. 
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property ValueSet As CountingMoneyValueSet = New CountingMoneyValueSet()
  
    ''' <summary>
    ''' Holds the labels used by this component.
    ''' </summary>
    Private mLabels As New XLabelCollection()

    ''' <summary>
    ''' Holds the lines used by this component.
    ''' </summary>
    Private mLines As New XLineCollection()

    ''' <summary>
    ''' Holds a flag determining there should be a unit line.
    ''' </summary>
    ''' <remarks></remarks>
    Private mShowUnitLines As Boolean

    ''' <summary>
    ''' Holds how tall the coins are.
    ''' </summary>
    ''' <remarks></remarks>
    Private mMaxCoinHeight As Integer

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates an instance of this class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates an instance of this class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal valueSet As CountingMoneyValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Creates the structure of the component.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Labels are added as equals, then answer. SetLocationLeft places them in collection
        ' order, so this keeps the equals sign left of the answer.
        Dim label As XLabel
        Dim vLine As XLine

        mLabels.Clear()
        mLines.Clear()

        label = New XLabel()
        label.Alignment = StringAlignment.Far
        Me.mLabels.Add(label, "equals")

        label = New XLabel()
        label.Alignment = StringAlignment.Far
        Me.mLabels.Add(label, "answer")

        'create the unit lines
        For i As Integer = 0 To Me.ValueSet.MoneyUnits.Count - 1
            vLine = New XLine()
            mLines.Add(vLine, "unit")
        Next

        'create the answer line
        vLine = New XLine()
        mLines.Add(vLine, "answer")
    End Sub

    ''' <summary>
    ''' Refreshes the structure with the appropriate font and colors.
    ''' </summary>
    ''' <remarks>
    ''' SHOULD BE CALLED PRIOR TO CalculateDimensions() - THIS ROUTINE SETS
    '''  THE FORMAT BUT NOT THE DIMENSIONS.
    ''' </remarks>
    Public Sub RefreshStructureFormat( _
        ByVal font As Font, _
        ByVal color As Color, _
        ByVal keyColor As Color, _
        ByVal moneySize As Integer, _
        ByVal showUnitLines As Boolean _
        )
        Dim aLine As XLine

        'verify we have a font
        If font Is Nothing Then
            ' With no font given, a 12-point sans serif font is used.
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If

        'save the unit line flag
        Me.mShowUnitLines = showUnitLines

        'create the reusable items in the right font
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            unit.SetDimensions(moneySize)
        Next unit

        'standard elements
        Me.mLabels.Item("equals").Text = My.Resources.SymbolEquivalent
        Me.mLabels.Item("equals").Font = font
        Me.mLabels.Item("equals").Color = color
        Me.mLabels.Item("equals").CalculateDimensions()

        'the answer
        Me.mLabels.Item("answer").Text = Me.ValueSet.Solution
        Me.mLabels.Item("answer").Font = font
        Me.mLabels.Item("answer").Color = keyColor
        ' The label sizes measured here feed CalculateInnerWidth and the vertical centring in
        ' SetLocationTop.
        Me.mLabels.Item("answer").CalculateDimensions()

        'set color of unit lines
        For Each aLine In Me.mLines
            ' This covers every line, including the answer line.
            aLine.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Calculates the bounds of the structure, allowing the component to be sized 
    '''  by the caller.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' CalculateInnerHeight sets mMaxCoinHeight, which SetLocationTop needs. Run this before
        ' positioning.
        Me.CalculateInnerWidth()
        Me.CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim tWidth As Integer

        'add in each unit
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            tWidth += unit.Width
            ' Every unit and label is followed by a 2-pixel gap. Units 40 and 50 wide with labels
            ' 10 and 30 wide give 40+2+50+2+10+2+30+2 = 138.
            tWidth += 2
        Next unit

        'add in each label
        For i As Integer = 0 To Me.mLabels.Count - 1
            ' The answer label's width counts even when the key is not drawn, so the layout
            ' matches with and without answers.
            tWidth += Me.mLabels(i).Width
            tWidth += 2
        Next

        'set outers
        Me.InnerWidth = tWidth
        Me.OuterWidth = tWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        Dim tHeight As Integer

        'add in each unit
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            If unit.Height > tHeight Then
                tHeight = unit.Height
            End If
        Next unit

        ' This is saved before the line space is added, so units and labels centre on the coins
        ' alone.
        Me.mMaxCoinHeight = tHeight

        'add in the unit lines
        If Me.mShowUnitLines Then
            ' Room below the coins for the unit lines, which SetLocationTop puts at top +
            ' InnerHeight.
            tHeight += Me.mLabels("answer").Height
        End If

        'set outers
        Me.InnerHeight = tHeight
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' The base class is positioned first. Units start after the numbering area.
        MyBase.SetLocationLeft(left, columnWidth)
        Dim tLeft As Integer

        'set locations for everything
        tLeft = left + Me.ExerciseNumberingAreaWidth

        'units
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            unit.Left = tLeft
            tLeft += unit.Width
            tLeft += 2
        Next unit

        'unit lines
        For i As Integer = 0 To Me.ValueSet.MoneyUnits.Count - 1
            Dim lline As Integer
            ' Each unit line spans the middle 60% of its unit. Left 100 and Width 50 give X1 110
            ' and X2 140.
            lline = Me.ValueSet.MoneyUnits(i).Left + CInt(Me.ValueSet.MoneyUnits(i).Width * 0.2)
            mLines(i).X1 = lline
            lline = Me.ValueSet.MoneyUnits(i).Left + CInt(Me.ValueSet.MoneyUnits(i).Width * 0.8)
            mLines(i).X2 = lline
        Next

        'equal sign
        For Each tLabel As XLabel In Me.mLabels
            ' Labels continue after the last unit's gap.
            tLabel.Left = tLeft
            tLeft += tLabel.Width + 2
        Next

        mLines("answer").X1 = mLabels("answer").Left
        ' The answer line runs from the answer label to the right edge of the column.
        mLines("answer").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'units
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            ' Centres each unit on the tallest one, using integer division. With top 100, max 60
            ' and height 40, Top is 100 + 30 - 20 = 110.
            unit.Top = top + Me.mMaxCoinHeight \ 2 - unit.Height \ 2
        Next unit

        'unit lines
        For i As Integer = 0 To Me.ValueSet.MoneyUnits.Count - 1
            ' Unit lines sit at the bottom of the inner height, below the tallest coin.
            mLines(i).Y1 = top + Me.InnerHeight
            mLines(i).Y2 = top + Me.InnerHeight
        Next

        'equal sign
        For Each tLabel As XLabel In Me.mLabels
            tLabel.Top = top + Me.mMaxCoinHeight \ 2 - tLabel.Height \ 2
        Next

        ' The answer line sits along the bottom edge of the answer label.
        mLines("answer").Y1 = mLabels("answer").Top + mLabels("answer").Height
        mLines("answer").Y2 = mLabels("answer").Top + mLabels("answer").Height
    End Sub

    ''' <summary>
    ''' Only the answer label uses the key color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        'change the answer color
        Me.mLabels.Item("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Invokes an editor to modify the exercise.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function Edit() As Boolean
        'there is no editor
        MessageBox.Show( _
              My.Resources.MessageNoEditor, _
              My.Application.Info.ProductName, _
              MessageBoxButtons.OK, _
              MessageBoxIcon.Information, _
              MessageBoxDefaultButton.Button1, _
              Utilities.GetMessageBoxOptions() _
              )

        ' Always returns False after the message.
        Return False
    End Function

    ''' <summary>
    ''' Performs the math necessary to generate a solution. Returns the solution as a
    '''  formatted string.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        mLines("answer").Visible = visible
    End Sub

    ''' <summary>
    ''' Sets the visibility of the unit lines.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetUnitLineVisibility(ByVal visible As Boolean)
        For Each fLine As XLine In mLines
            ' Only lines added under the "unit" key change. The answer line keeps its own
            ' visibility.
            If fLine.Key = "unit" Then
                fLine.Visible = visible
            End If
        Next
    End Sub

    ''' <summary>
    ''' Changes the component's font color.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        'change the equal sign color
        Me.mLabels.Item("equals").Color = newColor

        'change the other elements
        For Each aLine As XLine In Me.mLines
            ' The answer label keeps the key color. Both the unit lines and the answer line take
            ' the font color.
            aLine.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Adjusts the horizontal position of the component.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        'set locations for everything
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            ' Shifts positions already set, without redoing the layout.
            unit.Left += leftAdjustment
        Next unit

        'equal sign
        For Each label As XLabel In Me.mLabels
            label.Left += leftAdjustment
        Next

        'unit lines
        For Each line As XLine In Me.mLines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Adjusts the vertical position of the component.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'set locations for everything
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            unit.Top += topAdjustment
        Next unit

        'equal sign
        For Each label As XLabel In Me.mLabels
            label.Top += topAdjustment
        Next

        'unit lines
        For Each line As XLine In Me.mLines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

#Region "Clone"
    Public Overrides Function Clone() As Object
        Dim clonedItem As CountingMoneyExercise

        ' MemberwiseClone shares every reference. Each collection is then replaced by a clone of
        ' its own, so laying out the copy does not move this instance's items.
        clonedItem = MyBase.MemberwiseClone()

        clonedItem.ValueSet = Me.ValueSet.Clone()
        clonedItem.mLabels = Me.mLabels.Clone()
        clonedItem.mLines = Me.mLines.Clone()
        clonedItem.ExerciseNumber = Me.ExerciseNumber.Clone()

        Return clonedItem
    End Function
#End Region

#Region "Draw"
    ''' <summary>
    ''' Draws the object on the supplied graphics object.
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="offsetLeft"></param>
    ''' <param name="offsetTop"></param>
    ''' <param name="zoom"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Draw( _
        ByVal graphics As System.Drawing.Graphics, _
        ByVal offsetLeft As Integer, _
        ByVal offsetTop As Integer, _
        ByVal zoom As Single, _
        ByVal myStringFormat As StringFormat, _
        ByVal drawKey As Boolean _
        )
        'number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'units
        For Each unit As MoneyUnit In Me.ValueSet.MoneyUnits
            ' MoneyUnit.Draw takes zoom before the offsets, unlike the other Draw calls.
            unit.Draw(graphics, zoom, offsetLeft, offsetTop)
        Next

        'equal sign
        Me.mLabels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        'answer
        If drawKey Then
            ' The answer keeps its space when hidden, so student and key pages line up.
            Me.mLabels("answer").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        End If

        'lines
        For Each line As XLine In Me.mLines
            ' Unit and answer lines appear only while visible.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub
#End Region

#Region "IO"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

#End Region

End Class
End Namespace
