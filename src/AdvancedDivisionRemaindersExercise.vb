' Builds, lays out and saves a long-division exercise whose answer is a whole-number quotient
' followed by a remainder, drawing the number labels and a division line either in one row or
' stacked. CalculateSolution fills the shared NumberGroup solution. CreateStructure builds the
' label and line set for the chosen orientation, and RefreshStructureFormat loads text into the
' labels and measures them. CalculateDimensions turns those label sizes into InnerWidth and
' InnerHeight, and SetLocationLeft and SetLocationTop then place everything, so the calls must run
' in that order under one orientation. Edit rewrites the numbers from a dialog and recomputes the
' solution, while WriteXml stores only the numbers.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.Globalization
Imports ZallaLor.MathResourceStudio5.MyMath

Public Class AdvancedDivisionRemaindersExercise
  Inherits LabelLineExercise

  Public Sub New(ByVal numberGroup As NumberGroup)
    MyBase.New(numberGroup)
  End Sub

  ''' <summary>
  ''' Numbers(0) is the value being divided and Numbers(1) the value it is divided by, whatever the
  ''' local names say. Example: 17 and 5 give 17/5 = 3.4, truncated to 3, remainder 17 - 15 = 2, so
  ''' " R2" is appended to the formatted 3. Truncate rounds toward zero, so -17 and 5 give -3 with
  ''' remainder -2.
  ''' </summary>
  Overrides Sub CalculateSolution()
    Dim divisor As Number = MyBase.NumberGroup.Numbers(0)
    Dim dividend As Number = MyBase.NumberGroup.Numbers(1)

    ' A zero second number would make the Decimal division throw, so the quotient is forced to 0
    ' and the remainder computed below then equals the whole first number.
    If dividend.DecimalValue = 0 Then
      MyBase.NumberGroup.Solution.DecimalValue = 0
    Else
      MyBase.NumberGroup.Solution.DecimalValue = System.Math.Truncate(divisor.DecimalValue / dividend.DecimalValue)
    End If

    Dim remainder As Decimal = divisor.DecimalValue - (MyBase.NumberGroup.Solution.DecimalValue * dividend.DecimalValue)

    'also set the formatting
    MyBase.NumberGroup.Solution.SetFormatting()

    'append remainder
    If Not MyBase.NumberGroup.Numbers(0).Currency Then
      MyBase.NumberGroup.Solution.FormattedValue += " R" & remainder.ToString(CultureInfo.CurrentCulture)
    Else
      ' Currency values are treated as whole hundredths (see the scaling in Edit), so the
      ' remainder is turned back into units before currency formatting: 1250 and 300 give quotient
      ' 4 and remainder 50, shown as 0.50 in the current culture's currency format. Only the first
      ' number's Currency flag decides which branch runs.
      remainder = remainder * 0.01
      MyBase.NumberGroup.Solution.FormattedValue += " R" & remainder.ToString("C2", CultureInfo.CurrentCulture)
    End If
  End Sub

  ''' <summary>
  ''' Both collections are emptied first, so calling this again after an orientation change rebuilds
  ''' the label set instead of adding a second set under the same keys.
  ''' </summary>
  Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
    MyBase.Orientation = orientation

    'clear collections
    Labels.Clear()
    Lines.Clear()

    If MyBase.Orientation = Enumerations.OrientationEnumeration.Vertical Then
      CreateNewStructureVertical()
    Else
      CreateNewStructureHorizontal()
    End If
  End Sub

  ''' <summary>
  ''' Three right-aligned labels and one line styled "division". Every later layout step looks these
  ''' keys up by name, so a key renamed here must be renamed in all of those lookups.
  ''' </summary>
  Private Sub CreateNewStructureVertical()
    'create labels
    Dim lbl As New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "divisor", "number")

    lbl = New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "dividend", "number")

    lbl = New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "answer")

    'create line
    Dim ln As New Components.XLine
    ln.Style = "division"
    Lines.Add(ln, "divider")

  End Sub

  ''' <summary>
  ''' Five labels in reading order (dividend, operand, divisor, equals, answer) plus a plain line
  ''' under the answer. The "operand" and "equals" keys exist only in this layout, which is why
  ''' RefreshStructureFormat touches them only when horizontal.
  ''' </summary>
  Private Sub CreateNewStructureHorizontal()
    Dim lbl As Components.XLabel
    lbl = New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "dividend", "number")

    lbl = New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "operand")

    lbl = New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "divisor", "number")

    lbl = New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "equals")

    lbl = New Components.XLabel
    lbl.Alignment = StringAlignment.Far
    Labels.Add(lbl, "answer")

    'create line
    Dim ln As New Components.XLine
    Lines.Add(ln, "answerLine")
  End Sub

  ''' <summary>
  ''' Orientation must match the structure last built, because the horizontal branch looks up labels
  ''' that the vertical structure lacks. This must run before CalculateDimensions, which reads the
  ''' sizes that each lbl.CalculateDimensions call produces here.
  ''' </summary>
  Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
    Dim lbl As Components.XLabel
    Dim counter As Integer

    lbl = Labels.Item("divisor")
    ' The label keyed "divisor" shows Numbers(1), the number divided by, and "dividend" shows
    ' Numbers(0), the number being divided, matching CalculateSolution.
    lbl.Text = Me.NumberGroup.Numbers(1).FormattedValue
    counter += 1
    lbl.Font = font
    lbl.Color = color
    lbl.CalculateDimensions()

    lbl = Labels.Item("dividend")
    lbl.Text = Me.NumberGroup.Numbers(0).FormattedValue
    counter += 1
    lbl.Font = font
    lbl.Color = color
    lbl.CalculateDimensions()

    If Orientation = Enumerations.OrientationEnumeration.Horizontal Then

      lbl = Labels.Item("operand")
      lbl.Text = MyMath.Utilities.GetHorizontalDivisionFormat
      lbl.Font = font
      lbl.Color = color
      lbl.CalculateDimensions()

      lbl = Labels.Item("equals")
      lbl.Text = My.Resources.SymbolEquivalent
      lbl.Font = font
      lbl.Color = color
      lbl.CalculateDimensions()

    End If

    lbl = Labels.Item("answer")
    lbl.Text = Me.NumberGroup.Solution.FormattedValue
    lbl.Font = font
    ' Only the answer takes keyColor, so ApplyKeyColorChange can recolor it alone later. Every
    ' other label and every line takes the normal color.
    lbl.Color = keyColor
    lbl.CalculateDimensions()

    ' Apply to lines
    Dim ln As Components.XLine
    For Each ln In Me.Lines
      ln.Color = color
    Next
  End Sub

  ''' <summary>
  ''' Changes only the answer's color, with no rebuild or re-measure of the layout.
  ''' </summary>
  Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
    Labels.Item("answer").Color = keyColor
  End Sub

  ''' <summary>
  ''' SetLocationLeft reads the InnerWidth set here, so this must run after RefreshStructureFormat
  ''' and before placement.
  ''' </summary>
  Overrides Sub CalculateDimensions()

    ' Calculate inner height and width
    If Orientation = Enumerations.OrientationEnumeration.Vertical Then
      CalculateInnerWidthVertical()
      CalculateInnerHeightVertical()
    Else
      CalculateInnerWidthHorizontal()
      CalculateInnerHeightHorizontal()
    End If
  End Sub

  ''' <summary>
  ''' Width is the wider of the number row and the answer row, plus the divisor label and a 4-pixel
  ''' gap. Example: dividend 40, answer 30 and divisor 20 give InnerWidth 64, and OuterWidth adds
  ''' the numbering area to that.
  ''' </summary>
  Private Sub CalculateInnerWidthVertical()
    Dim lblMaxWidth As Integer = 0

    'examine front label
    If Labels.Item("dividend").Width >= Labels.Item("answer").Width Then
      lblMaxWidth = Labels.Item("dividend").Width
    Else
      lblMaxWidth = Labels.Item("answer").Width
    End If
    lblMaxWidth += Labels.Item("divisor").Width + 4

    ' add numbering area width
    MyBase.InnerWidth = lblMaxWidth
    MyBase.OuterWidth = lblMaxWidth + MyBase.ExerciseNumberingAreaWidth
  End Sub

  ''' <summary>
  ''' Sums every label's width plus 2 pixels each, the same 2-pixel steps SetLocationLeftHorizontal
  ''' uses, so five labels of width 10 give 60.
  ''' </summary>
  Private Sub CalculateInnerWidthHorizontal()
    Dim lblFrontWidth As Integer = 0
    Dim lblRightWidth As Integer = 0
    Dim counter As Integer
    For counter = 0 To Labels.Count - 1
      lblFrontWidth += Labels.Item(counter).Width
      lblFrontWidth += 2
    Next

    ' add numbering area width
    MyBase.InnerWidth = lblFrontWidth
    MyBase.OuterWidth = lblFrontWidth + MyBase.ExerciseNumberingAreaWidth
  End Sub

  ''' <summary>
  ''' The answer row is stacked above the number row, with 2 pixels for the division line between
  ''' them.
  ''' </summary>
  Private Sub CalculateInnerHeightVertical()
    Dim h1 As Integer = 0

    'examine label
    h1 = Labels.Item("answer").Height + Labels.Item("dividend").Height + 2

    'apply
    MyBase.InnerHeight = h1
  End Sub

  ''' <summary>
  ''' All horizontal labels share one row, so the answer's height alone sets the row height.
  ''' </summary>
  Private Sub CalculateInnerHeightHorizontal()
    Dim h1 As Integer = 0

    h1 = Labels.Item("answer").Height

    MyBase.InnerHeight = h1
  End Sub

  ''' <summary>
  ''' A VerticalDivisionFormat of 0 selects the bracket layout, and any other value selects the
  ''' side-by-side one. SetLocationTop branches on the same setting, so a change between the two
  ''' calls would mix x and y positions from different layouts.
  ''' </summary>
  Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    'first call overload
    MyBase.SetLocationLeft(left, columnWidth)

    'assign left location based on orientation
    If Orientation = Enumerations.OrientationEnumeration.Vertical Then
      If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
        SetLocationLeftVertical(left)
      Else
        SetLocationLeftVerticalNonStandard(left)
      End If
    Else
      SetLocationLeftHorizontal(left, columnWidth)
    End If
  End Sub

  ''' <summary>
  ''' The wider of dividend and answer is right-aligned to the inner area's right edge, the narrower
  ''' one takes the same left edge, and the divisor sits 4 pixels to the left. With left 0, a
  ''' numbering width of 10 and the widths above: dividend Left = 0 + 10 + 64 - 40 = 34, answer Left
  ''' 34, divisor Left 34 - 20 - 4 = 10.
  ''' </summary>
  Private Sub SetLocationLeftVertical(ByVal left As Integer)
    Dim lbl As Components.XLabel

    'set location label
    If Labels.Item("dividend").Width >= Labels.Item("answer").Width Then
      lbl = Labels.Item("dividend")
      lbl.Left = left + MyBase.ExerciseNumberingAreaWidth + MyBase.InnerWidth - lbl.Width
      lbl = Labels.Item("answer")
      lbl.Left = Labels.Item("dividend").Left
    Else
      lbl = Labels.Item("answer")
      lbl.Left = left + MyBase.ExerciseNumberingAreaWidth + MyBase.InnerWidth - lbl.Width
      lbl = Labels.Item("dividend")
      lbl.Left = Labels.Item("answer").Left
    End If

    lbl = Labels.Item("divisor")
    lbl.Left = Labels.Item("dividend").Left - lbl.Width - 4

    'assign proper location to divider line
    Lines.Item("divider").X1 = Labels.Item("dividend").Left - 2
    ' The divider runs from 2 pixels left of the dividend to the dividend's right edge, which
    ' gives 32 to 74 in that example.
    Lines.Item("divider").X2 = Labels.Item("dividend").Left + Labels.Item("dividend").Width
  End Sub

  ''' <summary>
  ''' The dividend goes at the left edge, the divisor 2 pixels to its right, and the answer directly
  ''' under the divisor. The line spans the wider of divisor and answer so that it covers both.
  ''' </summary>
  Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
    Labels.Item("dividend").Left = left + MyBase.ExerciseNumberingAreaWidth
    Labels.Item("divisor").Left = Labels.Item("dividend").Left + Labels.Item("dividend").Width + 2
    Labels.Item("answer").Left = Labels.Item("divisor").Left

    'assign proper location to divider line
    Dim lineWidth As Integer
    If Labels.Item("answer").Width > Labels.Item("divisor").Width Then
      lineWidth = Labels.Item("answer").Width
    Else
      lineWidth = Labels.Item("divisor").Width
    End If

    Lines.Item("divider").X1 = Labels.Item("divisor").Left
    Lines.Item("divider").X2 = Labels.Item("divisor").Left + lineWidth
  End Sub

  ''' <summary>
  ''' Places the labels left to right with 2-pixel gaps. The answer line runs from the answer's left
  ''' edge to the column's right edge (left + columnWidth), not just to the end of the answer text.
  ''' </summary>
  Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
    Dim leftOffset As Integer = left + ExerciseNumberingAreaWidth
    Dim lbl As Components.XLabel

    lbl = Labels("dividend")
    lbl.Left = leftOffset
    leftOffset += lbl.Width + 2

    lbl = Labels("operand")
    lbl.Left = leftOffset
    leftOffset += lbl.Width + 2

    lbl = Labels("divisor")
    lbl.Left = leftOffset
    leftOffset += lbl.Width + 2

    lbl = Labels("equals")
    lbl.Left = leftOffset
    leftOffset += lbl.Width + 2

    lbl = Labels("answer")
    lbl.Left = leftOffset
    leftOffset += lbl.Width + 2


    ' Guidelines
    Lines("answerLine").X1 = Labels.Item("answer").Left
    Lines("answerLine").X2 = left + columnWidth

  End Sub

  ''' <summary>
  ''' Uses the same VerticalDivisionFormat test as SetLocationLeft to pick the matching vertical
  ''' layout.
  ''' </summary>
  Overrides Sub SetLocationTop(ByVal top As Integer)
    'first call overload
    MyBase.SetLocationTop(top)

    'assign top location based on orientation
    If Orientation = Enumerations.OrientationEnumeration.Vertical Then
      If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
        SetLocationTopVertical(top)
      Else
        SetLocationTopVerticalNonStandard(top)
      End If
    Else
      SetLocationTopHorizontal(top)
    End If
  End Sub

  ''' <summary>
  ''' The answer row is placed at Me.Top, which is read after MyBase.SetLocationTop has run, and the
  ''' divisor and dividend share a row one answer height lower. The line sits 1 pixel above that
  ''' row, with ArmHeight at 80% and ArmDepth at 10% of the dividend height, so a 20-pixel label
  ''' gives 16 and 2.
  ''' </summary>
  Private Sub SetLocationTopVertical(ByVal top As Integer)
    Dim topOffset As Integer = top
    Dim lbl As Components.XLabel

    'set location label
    lbl = Labels.Item("answer")
    lbl.Top = Me.Top
    topOffset = topOffset + lbl.Height


    lbl = Labels.Item("divisor")
    lbl.Top = topOffset
    lbl = Labels.Item("dividend")
    lbl.Top = topOffset

    'set line location
    Lines.Item("divider").Y1 = Labels.Item("dividend").Top - 1
    Lines.Item("divider").Y2 = Labels.Item("dividend").Top - 1
    Lines.Item("divider").ArmHeight = Labels.Item("dividend").Height * 0.8
    Lines.Item("divider").ArmDepth = Labels.Item("dividend").Height * 0.1
  End Sub

  ''' <summary>
  ''' Dividend and divisor share the top row and the answer sits one divisor height below. The line
  ''' is 1 pixel above the answer, so it separates the divisor from the answer.
  ''' </summary>
  Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
    Labels.Item("dividend").Top = top
    Labels.Item("divisor").Top = top
    Labels.Item("answer").Top = top + Labels.Item("divisor").Height

    'set line location
    Lines.Item("divider").Y1 = Labels.Item("answer").Top - 1
    Lines.Item("divider").Y2 = Labels.Item("answer").Top - 1
    Lines.Item("divider").ArmHeight = Labels.Item("divisor").Height * 0.8
  End Sub

  ''' <summary>
  ''' Every label gets the same top, and the answer line runs along the answer's bottom edge with
  ''' equal Y1 and Y2 so that it stays flat.
  ''' </summary>
  Private Sub SetLocationTopHorizontal(ByVal top As Integer)
    ' Main label
    Me.Top = top

    ' Align all labels to the row top
    Dim lbl As Components.XLabel
    For Each lbl In Me.Labels
      lbl.Top = top
    Next

    ' Guidelines
    Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
    Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height


  End Sub

  ''' <summary>
  ''' Writes one exercise element with a number child per entry, holding GeneratedValue and
  ''' DecimalPlaces in invariant culture so the text reads the same in any locale. The solution
  ''' itself is not written. A Nothing writer is returned as is, with no output.
  ''' </summary>
  Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing = False Then

      'start exercise element
      writer.WriteStartElement("exercise")

      'write numbers
      Dim counter As Integer
      For counter = 0 To MyBase.NumberGroup.Numbers.Count - 1
        writer.WriteStartElement("number")
        writer.WriteAttributeString("value", Me.NumberGroup.Numbers(counter).GeneratedValue.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(counter).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
        writer.WriteEndElement()
      Next counter

      'end exercise element
      writer.WriteEndElement()
    End If

    Return writer
  End Function

  ''' <summary>
  ''' The editor shows one textbox per number, filled from DecimalValue, so TextBoxArray needs at
  ''' least as many entries as Numbers. On OK each non-empty box is parsed and an empty box sets the
  ''' value to 0, then the solution is recomputed. Any other dialog result changes nothing and
  ''' returns False.
  ''' </summary>
  Overrides Function Edit() As Boolean
    'create new form object
    Using frmEditor As New AdvancedDivisionEditor()
    frmEditor.GroupBox1.Text = ExerciseNumber.Text

    'load last value into edit textboxes
    Dim counter As Integer
    For Each currentNumber As Number In MyBase.NumberGroup.Numbers
      frmEditor.TextBoxArray(counter).Text = currentNumber.DecimalValue
      frmEditor.TextBoxArray(counter).Enabled = True
      counter += 1
    Next

    'show form
    Dim result As DialogResult = frmEditor.ShowDialog()

    If result = DialogResult.OK Then
      'assign new value
      counter = 0
      For Each currentNumber As Number In MyBase.NumberGroup.Numbers
        If frmEditor.TextBoxArray(counter).Text <> String.Empty Then
          Dim tempValue As Decimal
          ' Text that does not parse as a Decimal throws out of Edit, by which point the numbers
          ' earlier in this loop have already been updated.
          tempValue = CType(frmEditor.TextBoxArray(counter).Text, Decimal)
          currentNumber.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(tempValue)
          ' Currency entries with 0 or 1 decimal places are scaled up to hundredths: 12 becomes
          ' 1200 and 12.5 becomes 1250. DecimalPlaces then always ends at 2.
          If currentNumber.Currency Then
            ' Math.Round on a Decimal rounds half to even by default, so 12.345 becomes 12.34 and
            ' 12.355 becomes 12.36.
            If currentNumber.DecimalPlaces > 2 Then
              tempValue = Math.Round(tempValue, 2)
              currentNumber.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(tempValue)
            End If
            If currentNumber.DecimalPlaces = 1 Then
              tempValue = tempValue * 100
            End If
            If currentNumber.DecimalPlaces = 0 Then
              tempValue = tempValue * 100
            End If
            currentNumber.DecimalPlaces = 2
          End If
          ' GeneratedValue takes the value after RemoveDecimals, while the place count is kept
          ' separately in DecimalPlaces. ModifiedValue is then reset to match, and the formatting
          ' is rebuilt.
          currentNumber.GeneratedValue = MyMath.Utilities.RemoveDecimals(tempValue)
        Else
          currentNumber.GeneratedValue = 0
        End If
        currentNumber.ModifiedValue = currentNumber.GeneratedValue
        currentNumber.SetDecimalFormatting()

        counter += 1
      Next

      'recalculate solution
      Me.CalculateSolution()

      'return true
      Return True
    Else
      Return False
    End If
    End Using

  End Function

  ''' <summary>
  ''' MemberwiseClone gives a shallow copy whose reference fields still point at this instance's
  ''' objects. That copy is passed to MyBase.Clone, and the result is what gets returned.
  ''' </summary>
  Overrides Function Clone() As Object
    Dim cloneObject As AdvancedDivisionRemaindersExercise
    cloneObject = MemberwiseClone()

    'call method to copy remaining items
    cloneObject = MyBase.Clone(cloneObject)

    Return cloneObject
  End Function

End Class
