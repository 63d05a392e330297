' Lays out and draws an equivalent-fractions exercise as a row of fraction labels, one per
' fraction in the value set, with an equivalence-symbol label between each neighbouring pair.
' CreateStructure must run first, because UpdateValues and RefreshStructureFormat index the
' display labels by fraction position. CalculateDimensions must run before SetLocationLeft and
' SetLocationTop, since both read the child widths and heights. The value set is shared state:
' Edit rebuilds its fractions and hidden parts, then pushes the new numbers into the existing
' labels.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities

Namespace Fractions
Public Class EquivalentFractionsExercise
    Inherits Exercise

#Region " Variables and Properties "
    ''' <summary>
    ''' Holds the equivalence symbols. After CreateStructure it has one fewer item than
    ''' DisplayFractions, so symbol i sits between fractions i and i+1.
    ''' </summary>
    Private _labels As New XLabelCollection
    ''' <summary>
    ''' Kept in the same order as ValueSet.Fractions, and every loop indexes both lists with the
    ''' same counter.
    ''' </summary>
    Private DisplayFractions As New MyCollections.TCollection(Of XFractionLabel)

    ''' <summary>
    ''' Edit changes this object in place, and Clone gives each copy its own clone of it.
    ''' </summary>
    Friend Property ValueSet As New EquivalentFractionsValueSet
#End Region

    Public Sub New(ByVal valueSet As EquivalentFractionsValueSet)
        Me.ValueSet = valueSet
    End Sub

#Region " Calculations and Dimensions "

    Public Overrides Sub CreateStructure()
        ' Clearing first lets the structure be rebuilt without piling up labels. For example,
        ' three fractions give three fraction labels and two symbols.
        _labels.Clear()
        DisplayFractions.Clear()

        Dim displayFraction As XFractionLabel
        Dim label As XLabel
        For countFrac As Integer = 0 To ValueSet.Fractions.Count - 1
            displayFraction = New XFractionLabel
            DisplayFractions.Add(displayFraction)

            ' The last fraction has nothing after it, so it gets no symbol.
            If countFrac < ValueSet.Fractions.Count - 1 Then
                label = New XLabel
                _labels.Add(label)
            End If
        Next

        ' Update display values
        UpdateValues(ValueSet)
    End Sub

    Public Sub UpdateValues(ByVal valueSet As EquivalentFractionsValueSet)
        ' This loop requires DisplayFractions to hold at least as many labels as the value set has
        ' fractions, which CreateStructure provides.
        For count As Integer = 0 To valueSet.Fractions.Count - 1
            Dim fraction As Fraction = valueSet.Fractions(count)
            Dim integerPart As Integer = fraction.Numerator
            Dim denominator As Integer = fraction.Denominator
            Dim revisedIntegerPart As Integer = fraction.CardinalNumber

            ' Update values
            DisplayFractions(count).SetValues(integerPart, denominator, revisedIntegerPart)
        Next
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Update text fonts
        For Each fraction As XFractionLabel In DisplayFractions
            ' Fonts and colours are applied before the hidden flags are copied.
            fraction.Update(font, reducedFont, color, keyColor)
        Next

        ' Update values
        For count As Integer = 0 To ValueSet.Fractions.Count - 1
            ' The hidden flags are copied on each refresh, so this method must run again after
            ' SetHiddenValues changes them on the fractions.
            DisplayFractions(count).HideDenominator = ValueSet.Fractions(count).HiddenDenominator
            DisplayFractions(count).HideNumerator = ValueSet.Fractions(count).HiddenNumerator
        Next

        For Each label As XLabel In _labels
            ' Every symbol gets the same text, and it uses the fractions' main font and colour.
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Alignment = StringAlignment.Center
            label.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' The children are measured first because the width and height totals below read their
        ' sizes.
        For Each displayFraction As XFractionLabel In DisplayFractions
            displayFraction.CalculateDimensions()
        Next
        For Each label As XLabel In _labels
            label.CalculateDimensions()
        Next

        ' Calculate this object's dimensions
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim localWidth As Integer

        ' Left margin for the equation
        localWidth += 2

        ' For two fractions of width 20 and 30 with a symbol of width 10, the total is 2 + (2 + 20
        ' + 2 + 10) + (2 + 30) = 68.
        For count As Integer = 0 To DisplayFractions.Count - 1
            ' Margin between fractions and labels
            localWidth += 2

            ' Add the fractions
            localWidth += DisplayFractions(count).Width

            ' Add the label
            If count < (DisplayFractions.Count - 1) Then
                localWidth += 2
                localWidth += _labels(count).Width
            End If
        Next

        InnerWidth = localWidth
        ' The outer width adds the numbering area to the left of the equation.
        OuterWidth = localWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Reset the inner height
        InnerHeight = DisplayFractions(0).Height
    End Sub

#End Region

#Region " Positioning "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' With left 0 and a numbering width of 30, the first fraction goes at 34. A width of 20
        ' puts the symbol at 56, and a symbol width of 10 puts the next fraction at 68.
        Dim localLeft As Integer = left

        ' Margin for numbering area
        localLeft += ExerciseNumberingAreaWidth

        ' Inner Left margin
        localLeft += 4

        For count As Integer = 0 To DisplayFractions.Count - 1
            DisplayFractions(count).SetHorizontalLeft(localLeft)
            localLeft += DisplayFractions(count).Width + 2
            If count < (DisplayFractions.Count - 1) Then
                _labels(count).Left = localLeft
                localLeft += _labels(count).Width
                localLeft += 2
            End If
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim localTop As Integer

        For count As Integer = 0 To DisplayFractions.Count - 1
            ' Position fractions
            DisplayFractions(count).SetLocationTop(top)

            ' Position labels
            If count < (DisplayFractions.Count - 1) Then
                ' Centres each symbol on the fraction before it, using integer division. A
                ' fraction of height 40 and a symbol of height 14 give top + 20 - 7 = top + 13.
                localTop = top + (DisplayFractions(count).Height \ 2) - (_labels(count).Height \ 2)
                _labels(count).Top = localTop
            End If
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Every child moves by the same amount, so the relative layout holds without recalculating
        ' it.
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each displayFraction As XFractionLabel In DisplayFractions
            displayFraction.AdjustLocationLeft(leftAdjustment)
        Next
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each displayFraction As XFractionLabel In DisplayFractions
            displayFraction.AdjustLocationTop(topAdjustment)
        Next

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next
    End Sub

#End Region

#Region " Drawing "

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each displayFraction As XFractionLabel In DisplayFractions
            displayFraction.SetColor(newColor)
        Next
        For Each label As XLabel In _labels
            label.Color = newColor
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the fraction labels take the key colour, not the symbols.
        For Each displayFraction As XFractionLabel In DisplayFractions
            displayFraction.KeyColor = keyColor
        Next
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' The numbering label, fractions and symbols all receive the same offsets and zoom.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        For Each displayFraction As XFractionLabel In DisplayFractions
            displayFraction.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        For Each label As XLabel In _labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution
    End Function

#End Region

#Region " Editing "

    ''' <summary>
    ''' Returns True only when the dialog ends with OK. Any other result leaves the function without
    ''' a Return, so it yields the Boolean default, False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editingBox As New EquivalentFractionsEditor
        ' Set values on the form
        editingBox.GroupBox1.Text = ExerciseNumber.Text
        editingBox.Setup(ValueSet.BaseFraction)

        ' Show the editing box
        Dim result As DialogResult = editingBox.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            ' Update display properties
            ValueSet.BaseFraction = editingBox.AcquireEditedValues
            ValueSet.AddEquivalents()
            ValueSet.SetHiddenValues()

            ' Update dependent items
            UpdateValues(ValueSet)
            CalculateSolution()

            Return True
        End If
        End Using
    End Function


    ''' <summary>
    ''' MemberwiseClone leaves the clone pointing at the same objects, so the ValueSet, the display
    ''' labels and the numbering label are copied.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedObject As EquivalentFractionsExercise = DirectCast(MemberwiseClone(), EquivalentFractionsExercise)
        clonedObject.ValueSet = DirectCast(ValueSet.Clone, EquivalentFractionsValueSet)

        ' Clone fractions
        Dim clonedFractions As New MyCollections.TCollection(Of XFractionLabel)
        For Each fraction As XFractionLabel In DisplayFractions
            clonedFractions.Add(DirectCast(fraction.Clone, XFractionLabel))
        Next
        clonedObject.DisplayFractions = clonedFractions

        clonedObject._labels = DirectCast(_labels.Clone, XLabelCollection)
        clonedObject.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        Return clonedObject
    End Function

#End Region

#Region " XML "

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
