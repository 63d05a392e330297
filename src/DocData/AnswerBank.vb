' Holds the answer bank shown under a worksheet's exercises: its display settings, one
' AnswerBankItem slot per exercise, and the steps that fill, order, lay out and save those slots.
' Create builds the slots from the exercises and calls Reorder, which either sorts or shuffles the
' answer values across the fixed slots. ReadObject restores only each slot's ExerciseIndex, and
' Open then rebinds each slot to its exercise. GetProperties exposes the settings to a property
' grid, and AddToDisplayElement places the slots into rows using the column count, spacing, border
' and padding. WriteObject saves the slots in their current order, so a reload keeps the same
' arrangement.
Imports System.ComponentModel
Imports System.Collections.Generic
Imports VisualHint.SmartPropertyGrid
Imports System.Drawing.Design
Imports System.Drawing
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Properties
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace DocData
Public Class AnswerBank
    Implements ICloneable
#Region "Member Variables"
    Dim _visible As Boolean
    Dim _isOrderable As Boolean
    ''' <summary>
    ''' Takes effect only when _isOrderable is also True; see Reorder.
    ''' </summary>
    Dim _isOrdered As Boolean
    ''' <summary>
    ''' Text shown in the grid's Font row; the MyFont setter rewrites it so the two stay in step.
    ''' </summary>
    Dim _editMyFont As String = String.Empty
    Dim _myFont As Font
    Dim _myColor As Color = Color.Black
    Dim _myBackgroundColor As Color = Color.White
    ''' <summary>
    ''' Passed to GetNumberOfColumns as an Integer, where 0 asks for a measured column count.
    ''' </summary>
    Dim _columns As Enumerations.AnswerBankColumnsEnumeration = Enumerations.AnswerBankColumnsEnumeration.Auto
    Dim _numbering As Enumerations.AnswerBankNumberingEnumeration = Enumerations.AnswerBankNumberingEnumeration.Uppercase
    Dim _border As Properties.Common.BorderProperties = New Properties.Common.BorderProperties()
    Dim _padding As Properties.Common.PaddingProperties = New Properties.Common.PaddingProperties()
    Dim _spacing As Integer
    Dim _rowSpacing As Integer
    ''' <summary>
    ''' The bank's slots. Ordering moves values between these objects rather than moving the
    ''' objects, so each slot keeps its position in the list.
    ''' </summary>
    Dim _items As Items.ItemCollection = New Items.ItemCollection()
    Dim _elementIndex As Integer
#End Region
#Region "Properties"
    <PropertyValueDisplayedAs("", "")> _
    <Browsable(True)> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property
    <Browsable(True)> _
    Public Property IsOrderable() As Boolean
        Get
            Return _isOrderable
        End Get
        Set(ByVal value As Boolean)
            _isOrderable = value
        End Set
    End Property
    <Browsable(True)> _
    Public Property IsOrdered() As Boolean
        Get
            Return _isOrdered
        End Get
        Set(ByVal value As Boolean)
            _isOrdered = value
        End Set
    End Property
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal value As String)
            _editMyFont = value
        End Set
    End Property
    <Browsable(True)> _
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
            ' Keeps EditMyFont in step with the font for the grid's Font row; for example, a
            ' 10-point Bold font becomes "<name>, 10, Bold". Size is concatenated with the current
            ' culture's formatting, so 10.5 may appear as 10,5.
            If _myFont IsNot Nothing Then
                EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString()
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property
    <ForceEditor()> _
    <Editor(GetType(Editors.EditorColor), GetType(UITypeEditor))> _
    <Browsable(True)> _
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property
    <ForceEditor()> _
    <Editor(GetType(Editors.EditorColor), GetType(UITypeEditor))> _
    <Browsable(True)> _
    Public Property MyBackgroundColor() As Color
        Get
            Return _myBackgroundColor
        End Get
        Set(ByVal value As Color)
            _myBackgroundColor = value
        End Set
    End Property
    <PropertyValueDisplayedAs("Auto", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10")> _
    <Browsable(True)> _
    Public Property Columns() As Enumerations.AnswerBankColumnsEnumeration
        Get
            Return _columns
        End Get
        Set(ByVal value As Enumerations.AnswerBankColumnsEnumeration)
            _columns = value
        End Set
    End Property
    <PropertyValueDisplayedAs("None", "Numeric", "Lowercase", "Uppercase")> _
    <Browsable(True)> _
    Public Property Numbering() As Enumerations.AnswerBankNumberingEnumeration
        Get
            Return _numbering
        End Get
        Set(ByVal value As Enumerations.AnswerBankNumberingEnumeration)
            _numbering = value
        End Set
    End Property
    Public Property Border() As Properties.Common.BorderProperties
        Get
            Return _border
        End Get
        Set(ByVal value As Properties.Common.BorderProperties)
            _border = value
        End Set
    End Property
    Public Property Padding() As Properties.Common.PaddingProperties
        Get
            Return _padding
        End Get
        Set(ByVal value As Properties.Common.PaddingProperties)
            _padding = value
        End Set
    End Property
    ''' <summary>
    ''' The 0 to 100 range is checked by the grid's validator; the setter itself stores any Integer.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
    <Browsable(True)> _
    Public Property Spacing() As Integer
        Get
            Return _spacing
        End Get
        Set(ByVal value As Integer)
            _spacing = value
        End Set
    End Property
    ''' <summary>
    ''' The 0 to 25 range is checked by the grid's validator only; the setter accepts any Integer.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 25)> _
    <Browsable(True)> _
    Public Property RowSpacing() As Integer
        Get
            Return _rowSpacing
        End Get
        Set(ByVal value As Integer)
            _rowSpacing = value
        End Set
    End Property
#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Adds an "Answer Bank Display Options" category and binds each row to this object by property
    ''' name, so renaming a bound property breaks its row. Every row is tagged DocumentRefresh. The
    ''' Font row binds to the EditMyFont text, not to MyFont. Border and Padding then append their
    ''' own rows under the same category. Throws ArgumentNullException when propGrid is Nothing.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim path As PropertyEnumerator = propGrid.AppendRootCategory(1, "Answer Bank Display Options")
        path.Property.Tag = Enumerations.PropertyTagEnumeration.Category
        Dim propEnum As PropertyEnumerator = Nothing

        'Visible
        propEnum = propGrid.AppendProperty(path, 2, "Show Answer Bank", Me, "Visible", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Sets whether an answer bank is displayed below the exercises."

        'MyColumns
        propEnum = propGrid.AppendProperty(path, 1, "Columns", Me, "Columns", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Sets the number of columns in the answer bank."

        'MyNumbering
        propEnum = propGrid.AppendProperty(path, 1, "Numbering Style", Me, "Numbering", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Sets the the numbering style for the answer bank."

        'MyFont
        propEnum = propGrid.AppendProperty(path, 10, "Font", Me, "EditMyFont", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "The font used to display the answer bank. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        'MyColor
        propEnum = propGrid.AppendProperty(path, 1, "Color", Me, "MyColor", "")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "The color used to display the answer bank text. Press the ellipsis button to display the color selection dialog."

        'MyBackgroundColor
        propEnum = propGrid.AppendProperty(path, 1, "Background Color", Me, "MyBackgroundColor", "")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "The color used to display the background of the answer bank. Press the ellipsis button to display the color selection dialog."

        'RowSpacing
        propEnum = propGrid.AppendProperty(path, 5, "Row Spacing", Me, "RowSpacing", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Sets the spacing between the rows of answers in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 25."

        'Spacing
        propEnum = propGrid.AppendProperty(path, 5, "Top Padding", Me, "Spacing", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Sets the padding between the top edge of the answer bank and the exercises above it in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        'Border
        Border.GetProperties(propGrid, path, "Border")

        'Padding
        Padding.GetProperties(propGrid, path, "Border Padding")
    End Sub
    ReadOnly Property Items() As Items.ItemCollection
        Get
            Return _items
        End Get
    End Property
    Public Property ElementIndex() As Integer
        Get
            Return _elementIndex
        End Get
        Set(ByVal value As Integer)
            _elementIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the font through MyFont rather than _myFont, so EditMyFont is filled too. The bank
    ''' starts with padding of 5 on every side and a border line width of 1.
    ''' </summary>
    Public Sub New()
        MyFont = FontUtilities.GetFullStyleSansSerifFont(10)
        Me.Padding.Left = 5
        Me.Padding.Right = 5
        Me.Padding.Top = 5
        Me.Padding.Bottom = 5
        Me.Border.LineWidth = 1
    End Sub
    ''' <summary>
    ''' Rebuilds the bank from scratch: clears the slots, makes one AnswerBankItem per exercise
    ''' numbered 1 to Count, then orders or shuffles them through Reorder. Every entry of exercises
    ''' must be an Items.Exercise, because CType throws otherwise. An empty collection leaves the
    ''' bank empty.
    ''' </summary>
    Public Sub Create(ByVal exercises As Items.ItemCollection, ByVal isOrderable As Boolean)
        If exercises Is Nothing Then
            Throw New ArgumentNullException("exercises")
        End If
        Me.IsOrderable = isOrderable

        Dim i As Integer
        Dim exercise As Items.Exercise
        Dim bankItem As Items.AnswerBankItem
        Dim answerValue As Integer() = New Integer(exercises.Count - 1) {}

        Items.Clear()
        For i = 0 To exercises.Count - 1
            exercise = CType(exercises.Item(i), Items.Exercise)
            bankItem = New Items.AnswerBankItem(exercise, (i + 1))
            Items.Add(bankItem)
        Next

        Reorder()

    End Sub
    ''' <summary>
    ''' Rebinds slots loaded by ReadObject to their exercises without reordering. A slot whose
    ''' stored ExerciseIndex is below exercises.Count takes that exercise. Otherwise it falls back
    ''' to the exercise at its own position, if there is one. Entries that are not Items.Exercise
    ''' are skipped. Each slot is numbered by its position plus one; for example, with 3 exercises,
    ''' a slot at position 1 holding index 5 takes exercise 1 as number 2.
    ''' </summary>
    Public Sub Open(ByVal exercises As Items.ItemCollection, ByVal isOrderable As Boolean)
        If exercises Is Nothing Then
            Throw New ArgumentNullException("exercises")
        End If
        Me.IsOrderable = isOrderable

        Dim i As Integer
        Dim exercise As Items.Exercise
        Dim bankItem As Items.AnswerBankItem

        For Each bankItem In Items
            If bankItem.ExerciseIndex < exercises.Count Then
                exercise = TryCast(exercises.Item(bankItem.ExerciseIndex), Items.Exercise)
                If exercise IsNot Nothing Then
                    bankItem.Open(exercise, (i + 1))
                End If
            Else
                If i < exercises.Count Then
                    exercise = TryCast(exercises.Item(i), Items.Exercise)
                    If exercise IsNot Nothing Then
                        bankItem.Open(exercise, (i + 1))
                    End If
                End If
            End If
            i = i + 1
        Next
    End Sub
    ''' <summary>
    ''' Refreshes the answer text in place without changing the order. Each item takes the answer
    ''' of the exercise with its ExerciseIndex, which after a shuffle is not its position; items
    ''' with no such exercise keep their old answer.
    ''' </summary>
    Public Sub UpdateValues(ByVal exercises As Items.ItemCollection, ByVal isOrderable As Boolean)
        If exercises Is Nothing Then
            Throw New ArgumentNullException("exercises")
        End If
        Me.IsOrderable = isOrderable

        Dim i As Integer
        Dim exercise As Items.Exercise
        Dim bankItem As Items.AnswerBankItem

        For Each bankItem In Items
            i = i + 1
            ' Linear search by ExerciseIndex; when two exercises share an index, only the first
            ' one matches.
            exercise = exercises.OfType(Of Items.Exercise).FirstOrDefault(Function(x) x.ExerciseIndex = bankItem.ExerciseIndex)
            If exercise IsNot Nothing Then
                bankItem.ChangeAnswer(exercise.AcquireFormattedSolution())
            End If
        Next
    End Sub
    ''' <summary>
    ''' Every call with either flag False produces a fresh shuffle, so calling it again changes the
    ''' order shown.
    ''' </summary>
    Public Sub Reorder()
        'Only sort if both the isOrderable and the isOrdered flags are set to True; otherwise, randomize.
        If IsOrderable AndAlso IsOrdered Then
            OrderItems()
        Else
            RandomizeItems()
        End If
    End Sub
    ''' <summary>
    ''' Sorts the answer values with CompareAnswerBankSolution and writes them back slot by slot.
    ''' The values are first copied into AnswerBankSolution records, because writing into the slots
    ''' while reading them would overwrite values not yet read. Only FormattedValue, DecimalValue
    ''' and ExerciseIndex move; any other state on an item stays with its slot.
    ''' </summary>
    Private Sub OrderItems()
        Dim i As Integer
        Dim bankItem As Items.AnswerBankItem
        Dim answer As AnswerBankSolution
        Dim answerOriginal As TCollection(Of AnswerBankSolution) = New TCollection(Of AnswerBankSolution)()

        For i = 0 To Items.Count - 1
            bankItem = CType(Items.Item(i), Items.AnswerBankItem)
            answer = New AnswerBankSolution()
            answer.FormattedValue = bankItem.FormattedValue
            answer.DecimalValue = bankItem.DecimalValue
            answer.ExerciseIndex = bankItem.ExerciseIndex
            answerOriginal.Add(answer)
        Next

        answerOriginal.Sort(New CompareAnswerBankSolution())

        For i = 0 To Items.Count - 1
            bankItem = CType(Items.Item(i), Items.AnswerBankItem)
            bankItem.FormattedValue = answerOriginal(i).FormattedValue
            bankItem.DecimalValue = answerOriginal(i).DecimalValue
            bankItem.ExerciseIndex = answerOriginal(i).ExerciseIndex
        Next
    End Sub
    ''' <summary>
    ''' Shuffles the same three values as OrderItems. The array from GetRandomizedNumbers is read as
    ''' slot positions: the answer taken from slot answerRandomize(i) is written into slot i. Every
    ''' answer survives only if that array holds each position from 0 to Count - 1 exactly once. For
    ''' example, with {2, 0, 1}, slot 0 receives slot 2's answer, slot 1 receives slot 0's, and slot
    ''' 2 receives slot 1's.
    ''' </summary>
    Private Sub RandomizeItems()
        Dim i As Integer
        Dim bankItem As Items.AnswerBankItem
        Dim answer As AnswerBankSolution
        Dim answerOriginal As TCollection(Of AnswerBankSolution) = New TCollection(Of AnswerBankSolution)()
        ' Sized to Items.Count; with no items the array is empty and both loops do nothing.
        Dim answerRandomize(Items.Count - 1) As Integer
        Dim rng As New MyMath.RandomNumberGenerator
        answerRandomize = rng.GetRandomizedNumbers(answerRandomize)

        For i = 0 To Items.Count - 1
            bankItem = CType(Items.Item(answerRandomize(i)), Items.AnswerBankItem)
            answer = New AnswerBankSolution()
            answer.FormattedValue = bankItem.FormattedValue
            answer.DecimalValue = bankItem.DecimalValue
            answer.ExerciseIndex = bankItem.ExerciseIndex
            answerOriginal.Add(answer)
        Next
        For i = 0 To Items.Count - 1
            bankItem = CType(Items.Item(i), Items.AnswerBankItem)
            bankItem.FormattedValue = answerOriginal(i).FormattedValue
            bankItem.DecimalValue = answerOriginal(i).DecimalValue
            bankItem.ExerciseIndex = answerOriginal(i).ExerciseIndex
        Next
    End Sub
    ''' <summary>
    ''' Pushes the bank's font, color and numbering style to every item, passing Numbering as its
    ''' Integer value.
    ''' </summary>
    Public Sub RefreshFormat()
        Dim bankItem As Items.AnswerBankItem

        For Each bankItem In Items
            bankItem.RefreshFormat(MyFont, MyColor, CInt(Numbering))
        Next
    End Sub
    ''' <summary>
    ''' Passes the color to each item without storing it in MyColor, so a later RefreshFormat
    ''' reapplies MyColor.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Dim bankItem As Items.AnswerBankItem

        For Each bankItem In Items
            bankItem.ApplyFontColorChange(newColor)
        Next
    End Sub
    ''' <summary>
    ''' Matches by ExerciseIndex rather than position, because ordering moves indexes between slots.
    ''' Only the first matching slot changes, and an unknown index changes nothing.
    ''' </summary>
    Public Sub ChangeAnswerBank(ByVal exerciseIndex As Integer, ByVal newFormattedValue As String)
        Dim bankItem As Items.AnswerBankItem

        For Each bankItem In Items
            If bankItem.ExerciseIndex = exerciseIndex Then
                bankItem.ChangeAnswer(newFormattedValue)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns columns unchanged when it is non-zero. When it is 0, fits as many columns as the
    ''' widest DisplayValue plus a 20-unit gap allows in pageWidth minus 12, with a minimum of 1.
    ''' For example, pageWidth 766 and a widest answer of 80 give (766 - 12) \ 100 = 7 columns. With
    ''' no items, the widest width is 0.
    ''' </summary>
    Private Function GetNumberOfColumns(ByVal pageWidth As Integer, ByVal columns As Integer, ByVal font As Font) As Integer
        Dim bankItem As Items.AnswerBankItem
        Dim nCols As Integer
        Dim maxSpace As Integer
        Dim maxStringWidth As Integer, currStringWidth As Integer

        If columns = 0 Then
            maxSpace = 20
            For Each bankItem In Items
                currStringWidth = Utilities.GetStringWidth(bankItem.DisplayValue, font)
                If currStringWidth > maxStringWidth Then
                    maxStringWidth = currStringWidth
                End If
            Next
            nCols = (pageWidth - 12) \ (maxStringWidth + maxSpace)
            If nCols < 1 Then nCols = 1
        Else
            nCols = columns
        End If

        Return nCols
    End Function
    ''' <summary>
    ''' Lays the slots into rows of the display element, but only when Visible is True. The usable
    ''' width removes the element's padding, two border widths and the bank's own border plus
    ''' padding on each side. For example, width 800, element padding 10 and 10, line width 1 and
    ''' bank padding 5 and 5 give 800 - 20 - 2 - 6 - 6 = 766, with a left margin of 16. Each item
    ''' gets an equal share of that width and the first item's height. Background, border and
    ''' padding are copied onto the element.
    ''' </summary>
    Public Sub AddToDisplayElement(ByVal displayElement As DisplayElement)
        If Visible = False Then Exit Sub

        Dim itemCount As Integer
        Dim colCount As Integer
        Dim leftMargin As Integer
        Dim itemWidth As Integer
        Dim pageWidth As Integer
        Dim tempItem As Items.Item
        Dim tempRow As DisplayRow
        Dim answerBankBorderPadding As Integer = Border.LineWidth + Padding.Left
        Dim rightBorderPadding As Integer = Border.LineWidth + Padding.Right
        Dim currentItemIndex As Integer
        Dim numberOfColumns As Integer
        Dim answerHeight As Integer
        'this is the setup for each exercise
        leftMargin = displayElement.Padding.Left + answerBankBorderPadding
        pageWidth = displayElement.Width - displayElement.Padding.Left - displayElement.Padding.Right - (Border.LineWidth * 2) - answerBankBorderPadding - rightBorderPadding
        displayElement.AnswerBankBackgroundColor = MyBackgroundColor
        displayElement.AnswerBankBorder = Border
        displayElement.AnswerBankPadding = Padding
        numberOfColumns = GetNumberOfColumns(pageWidth, CInt(Columns), MyFont)
        ' Guards the division; the full width is used when the count is not positive.
        If numberOfColumns > 0 Then
            itemWidth = pageWidth \ numberOfColumns
        Else
            itemWidth = pageWidth
        End If
        colCount = 0
        ' All items share the first item's height; an empty bank skips this and adds no rows
        ' below.
        If Items.Count > 0 Then
            answerHeight = Items(0).CalculateHeight()
        End If
        tempRow = New DisplayRow(pageWidth, leftMargin)
        ' Only the first row is pushed down and made taller by Spacing, the border line and top
        ' padding, which forms the gap between the exercises and the bank.
        tempRow.CurrentTop += Spacing + Border.LineWidth + Padding.Top
        tempRow.Height = Spacing + Border.LineWidth + Padding.Top
        For Each tempItem In Items
            tempItem.ElementIndex = displayElement.DataElementIndex
            tempItem.SectionIndex = displayElement.DataSectionIndex
            tempItem.Width = itemWidth
            tempItem.Height = answerHeight
            tempItem.SetLocationLeft(tempRow.CurrentLeft, itemWidth)
            tempItem.SetLocationTop(tempRow.CurrentTop)
            tempRow.CurrentLeft += itemWidth
            tempRow.MyItems.Add(tempItem)
            currentItemIndex += 1
            colCount += 1
            ' The last item closes the current row and adds the bottom border and padding, so a
            ' partly filled final row is still added. For example, 7 items in 3 columns give rows
            ' of 3, 3 and 1.
            If currentItemIndex > Items.Count - 1 Then
                colCount = 0
                tempRow.Height += answerHeight + RowSpacing
                tempRow.Height += Border.LineWidth + Padding.Bottom
                displayElement.Height += tempRow.Height
                displayElement.Rows.Add(tempRow)
            ElseIf colCount > numberOfColumns - 1 Then
                colCount = 0
                tempRow.Height += answerHeight + RowSpacing
                displayElement.Height += tempRow.Height
                displayElement.Rows.Add(tempRow)
                tempRow = New DisplayRow(pageWidth, leftMargin)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets a public property by name through reflection; an unknown name is ignored. The String is
    ''' passed without conversion, so the named property must accept a String value.
    ''' </summary>
    Public Sub ApplyPropertyChange(ByVal propertyName As String, ByVal propertyValue As String)
        Dim propertyInfo As System.Reflection.PropertyInfo = Me.GetType().GetProperty(propertyName)
        If propertyInfo IsNot Nothing Then
            propertyInfo.SetValue(Me, propertyValue, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Writes an AnswerBank element holding the General properties, the border and the padding,
    ''' then an Indices list with each slot's ExerciseIndex in current slot order. That order is
    ''' what lets ReadObject and Open restore the same arrangement. Throws ArgumentNullException on
    ''' a Nothing writer and returns the writer it used.
    ''' </summary>
    Public Function WriteObject(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        Dim tempItem As Items.AnswerBankItem
        If writer IsNot Nothing Then
            writer.WriteStartElement("AnswerBank", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteStartElement("Indices", "http://www.zallalor.com")
            For Each tempItem In Items
                writer.WriteElementString("exerciseIndex", CStr(tempItem.ExerciseIndex))
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Reads the first AnswerBank element at or below the iterator's current node. When it has
    ''' child elements, the General properties, border and padding are read. Then one new slot is
    ''' appended per non-empty entry under Indices, carrying only its ExerciseIndex. Existing slots
    ''' are kept, and the new ones get their answers only through Open.
    ''' </summary>
    Public Sub ReadObject(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Throw New ArgumentNullException("iterator")
        End If
        Dim exIterator As XPathNodeIterator, numberString As String
        Dim tempItem As Items.AnswerBankItem
        Dim tempIterator As XPathNodeIterator = iterator.Current.SelectDescendants("AnswerBank", "http://www.zallalor.com", True)
        tempIterator.MoveNext()
        tempIterator = tempIterator.Current.SelectChildren(XPathNodeType.Element)

        If tempIterator.Count > 0 Then
            XmlUtilities.ReadProperties(tempIterator, Me, "General", "MyAnswerBankProperties")
            Border.ReadProperties(tempIterator)
            Padding.ReadProperties(tempIterator)

            exIterator = tempIterator.Current.SelectDescendants("Indices", "http://www.zallalor.com", True)
            exIterator.MoveNext()
            exIterator = exIterator.Current.SelectChildren(XPathNodeType.Element)

            While exIterator.MoveNext()
                numberString = exIterator.Current.Value
                If numberString <> String.Empty Then
                    tempItem = New Items.AnswerBankItem()
                    tempItem.ExerciseIndex = MyMath.Utilities.IntegerStringToInvariantInteger(exIterator.Current.Value)
                    Items.Add(tempItem)
                End If
            End While
        End If

        iterator = Nothing
    End Sub
    ''' <summary>
    ''' MemberwiseClone shares the Font object with the original. Border, Padding and the item
    ''' collection are replaced by clones.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim tempABank As AnswerBank = CType(MemberwiseClone(), AnswerBank)
        If _border IsNot Nothing Then tempABank._border = CType(_border.Clone, Properties.Common.BorderProperties)
        If _padding IsNot Nothing Then tempABank._padding = CType(_padding.Clone, Properties.Common.PaddingProperties)
        Dim itemCollection As Items.ItemCollection = New Items.ItemCollection()
        Dim tempItem As Items.AnswerBankItem

        ' Casts every item to AnswerBankItem, so the bank must hold only that type.
        For Each tempItem In Items
            itemCollection.Add(CType(tempItem.Clone(), Items.AnswerBankItem))
        Next

        tempABank._items = itemCollection

        Return tempABank
    End Function
#End Region
End Class
End Namespace
