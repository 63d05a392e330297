' Base class for an element holding a set of generated exercises, stored as Exercise objects in
' Items, together with the appearance, numbering, instructions and answer bank settings that apply
' to the whole set. Subclasses supply GenerateNewData, while this class fills the property grid,
' lays exercises out into display rows, sizes numbering areas, spreads font and colour changes,
' and saves or loads its sub-objects. The layout path goes from AddToDisplayColumn to
' CalculateExercisesPerRow and GetAutoExercisesPerRow, then AcquireRowHeight for each row. That
' path stores the per-row count in MyExercisesPerRow. Most answer bank work runs only when
' HasAnswerBank is set.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Properties
Imports ZallaLor.MathResourceStudio5.Properties.Common
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace DocData
'holds properties for things like generating a worksheet; means it's worksheet data, but it isn't
Public MustInherit Class ExerciseSet
    Inherits Element

#Region "Declarations"

    ''' <summary>
    ''' Ticks is a Long, so taking it Mod 2147483647 keeps the seed between 0 and 2147483646 and
    ''' lets CInt convert it without overflow.
    ''' </summary>
    Public MyRandom As New Random(CInt((System.DateTime.Now.Ticks Mod 2147483647)))

    ''' <summary>
    ''' Starts at 10. The grid's validator on NumberOfExercises holds it to 1 to 100, but the field
    ''' itself has no such check.
    ''' </summary>
    Private _numberOfExercises As Integer = 10

    ''' <summary>
    ''' Holds either "Auto" or the text of a whole number. CalculateExercisesPerRow turns any text
    ''' that is not a number into the automatic count.
    ''' </summary>
    Private _exercisesPerRow As String = "Auto"

    Private _showDuplicateWarning As Boolean = True
    Private _answerLine As Boolean = True

    Private _orientation As Enumerations.OrientationEnumeration = OrientationEnumeration.Vertical 'generate vertical or horizontal exercises
    Private _myInstructions As String = "Find the sum." 'text for the instructions
    Private _appearance As New AppearanceProperties
    Private _numbering As New NumberingProperties
    Private _instructions As New SetInstructions
    Private _answerBank As New AnswerBank

    ''' <summary>
    ''' Has no initializer, so it stays Nothing until assigned. AddToDisplayColumn uses it whenever
    ''' HasReferenceList is True, so it must be set before then.
    ''' </summary>
    Private _referenceList As ReferenceList

    Public Property PageEnd As Integer
    Public Property Bottom As Integer

    Public Property FormatStyle As FormatStyleEnumeration



#End Region

#Region "Properties"

    ''' <summary>
    ''' The 1 to 100 limit comes only from the PropertyValidatorMinMax attribute that the grid
    ''' applies. Code that assigns the property directly bypasses it.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)> <System.ComponentModel.Browsable(True)> Public Property NumberOfExercises() As Integer
        Get
            Return Me._numberOfExercises
        End Get
        Set(ByVal value As Integer)
            Me._numberOfExercises = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(TypeConverters.ConverterQuestionsPerRow))>
    Public Overridable Property ExercisesPerRow() As String
        Get
            Return Me._exercisesPerRow
        End Get
        Set(ByVal value As String)
            Me._exercisesPerRow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")> Public Property ShowDuplicateWarning() As Boolean
        Get
            Return Me._showDuplicateWarning
        End Get
        Set(ByVal value As Boolean)
            Me._showDuplicateWarning = value
        End Set
    End Property

    <PropertyValueDisplayedAs("", "")> <System.ComponentModel.Browsable(True)> Public Property AnswerLine() As Boolean
        Get
            Return _answerLine
        End Get
        Set(ByVal value As Boolean)
            _answerLine = value
        End Set
    End Property

    <PropertyValueDisplayedAs("Vertical", "Horizontal")>
    <System.ComponentModel.Browsable(True)> Public Property Orientation() As Enumerations.OrientationEnumeration
        Get
            Return Me._orientation
        End Get
        Set(ByVal value As Enumerations.OrientationEnumeration)
            Me._orientation = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property MyInstructions As String
        Get
            Return _myInstructions
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing is ignored, so the previous text is kept. Text longer than 2000
            ' characters keeps only its first 2000, so 2500 characters are stored as 2000.
            If value IsNot Nothing Then
                If value.Length > 2000 Then
                    _myInstructions = value.Substring(0, 2000)
                Else
                    _myInstructions = value
                End If
            End If
        End Set
    End Property

    Public Property Appearance() As AppearanceProperties
        Get
            Return Me._appearance
        End Get
        Set(ByVal value As AppearanceProperties)
            Me._appearance = value
        End Set
    End Property

    Public Property Numbering() As NumberingProperties
        Get
            Return _numbering
        End Get
        Set(ByVal value As NumberingProperties)
            _numbering = value
        End Set
    End Property

    Public Property Instructions() As SetInstructions
        Get
            Return Me._instructions
        End Get
        Set(ByVal value As SetInstructions)
            Me._instructions = value
        End Set
    End Property

    Public Property AnswerBank() As AnswerBank
        Get
            Return Me._answerBank
        End Get
        Set(ByVal value As AnswerBank)
            Me._answerBank = value
        End Set
    End Property

    Public Property ReferenceList As ReferenceList
        Get
            Return _referenceList
        End Get
        Set(ByVal value As ReferenceList)
            _referenceList = value
        End Set
    End Property

    Public Property DuplicateCount As Integer
    Public Property ShowDuplicates As Boolean
    Public Property FormatCurrency As Boolean

    Public Property MyExercisesPerRow As Integer
    Public Property HasAnswerBank As Boolean
    Public Property HasOrderableAnswerBank As Boolean
    Public Property HasReferenceList As Boolean

#End Region

#Region "Constructor, GetProperties etc"

    ''' <summary>
    ''' Protected because the class is MustInherit; only subclasses construct it, and each one
    ''' starts out marked as an ExerciseSet element.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        MyBase.ElementType = ElementTypeEnumeration.ExerciseSet
        Appearance.MyKeyColor = FormWorkspace.AppSettings.KeyColor 'this is called to assign a key color if appropriate when added to document
    End Sub

    ''' <summary>
    ''' Builds the "Exercise Set Options" root category, with id 1000, and binds its rows to this
    ''' set and its sub-objects by property name. Number of Exercises is tagged ExerciseSetGenerate,
    ''' while the other rows are tagged DocumentRefresh. The answer bank row is added only when
    ''' HasAnswerBank is True. Returns the category so the caller can append more rows under it.
    ''' </summary>
    Public Function GetInitialProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim pe As PropertyEnumerator = Nothing
        Dim newProp As PropertyEnumerator = Nothing

        pe = propGrid.AppendRootCategory(1000, "Exercise Set Options")
        pe.Property.Tag = PropertyTagEnumeration.Category
        newProp = propGrid.AppendProperty(pe, 1, "Instructions Text", Instructions, "Text", "")
        newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newProp.Property.Comment = "Sets the text for the instructions. Maximum length is 1000 characters."
        newProp = propGrid.AppendProperty(pe, 4, "Number of Exercises", Me, "NumberOfExercises", '"ItemIntegerProperty"
                                          "")
        newProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        newProp.Property.Comment = "Sets the number of exercises for the set. Range 1 to 100."
        newProp = propGrid.AppendProperty(pe, 1, "Exercises Per Row", Me, "ExercisesPerRow", '"ItemStringProperty"
                                          "")
        newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newProp.Property.Comment = "Sets the number of exercises in a row."
        newProp = propGrid.AppendProperty(pe, 5, "Row Spacing", Appearance, "RowSpacing", '"ItemIntegerProperty"
                                          "")
        newProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newProp.Property.Comment = "Sets the spacing between rows of exercises in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                                   "Valid range: 0 to 300."
        If Me.HasAnswerBank = True Then
            newProp = propGrid.AppendProperty(pe, 2, "Show Answer Bank", AnswerBank, "Visible", '"ItemBooleanProperty"
                                              "")
            newProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            newProp.Property.Value.Look = New PropertyCheckboxLook
            newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            newProp.Property.Comment = "Sets whether an answer bank is displayed below the exercises."
        End If
        newProp = propGrid.AppendProperty(pe, 2, "Show Duplicate Warning", Me, "ShowDuplicateWarning", '"ItemBooleanProperty"
                                            "") 'weird commas were messing up vs editor
        newProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        newProp.Property.Value.Look = New PropertyCheckboxLook
        newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newProp.Property.Comment = "Sets whether a warning is displayed if there are any duplicate questions in the exercise set."

        Return pe
    End Function

    ''' <summary>
    ''' Builds the same root category as GetInitialProperties but leaves out the Row Spacing and
    ''' Show Duplicate Warning rows.
    ''' </summary>
    Public Function GetInitialProperties2(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim pe As PropertyEnumerator = Nothing
        Dim newProp As PropertyEnumerator = Nothing

        pe = propGrid.AppendRootCategory(1000, "Exercise Set Options")
        pe.Property.Tag = PropertyTagEnumeration.Category
        newProp = propGrid.AppendProperty(pe, 1, "Instructions Text", Instructions, "Text", "")
        newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newProp.Property.Comment = "Sets the text for the instructions. Maximum length is 1000 characters."
        newProp = propGrid.AppendProperty(pe, 4, "Number of Exercises", Me, "NumberOfExercises", '"ItemIntegerProperty"
                                          "")
        newProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        newProp.Property.Comment = "Sets the number of exercises for the set. Range 1 to 100."
        newProp = propGrid.AppendProperty(pe, 1, "Exercises Per Row", Me, "ExercisesPerRow", '"ItemStringProperty"
                                          "")
        newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newProp.Property.Comment = "Sets the number of exercises in a row."
        If Me.HasAnswerBank = True Then
            newProp = propGrid.AppendProperty(pe, 2, "Show Answer Bank", Me, "Visible", '"ItemBooleanProperty"
                                              "")
            newProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            newProp.Property.Value.Look = New PropertyCheckboxLook
            newProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            newProp.Property.Comment = "Sets whether an answer bank is displayed below the exercises."
        End If
        Return pe
    End Function

    ''' <summary>
    ''' Appends the grid sections of the sub-objects in this order: appearance, instructions,
    ''' numbering, then the answer bank when HasAnswerBank is True.
    ''' </summary>
    Public Sub GetFinalProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Appearance.GetProperties(propGrid)
        Instructions.GetProperties(propGrid)
        Numbering.GetProperties(propGrid)
        If HasAnswerBank = True Then AnswerBank.GetProperties(propGrid)
    End Sub

    ''' <summary>
    ''' "Auto" and any text that Integer.TryParse rejects both take the automatic count. "3" gives
    ''' 3. "0" parses to 0, which AddToDisplayColumn handles as a special case.
    ''' </summary>
    Public Function CalculateExercisesPerRow(ByVal columnWidth As Integer) As Integer
        Dim exercisesPerRow As Integer
        If Me.ExercisesPerRow = "Auto" Then
            exercisesPerRow = GetAutoExercisesPerRow(columnWidth)
        Else
            If Integer.TryParse(Me.ExercisesPerRow, exercisesPerRow) = False Then
                'not set to a number or "auto", so set to auto
                exercisesPerRow = GetAutoExercisesPerRow(columnWidth)
            End If
        End If
        Return exercisesPerRow
    End Function

    Private Function GetAutoExercisesPerRow(ByVal columnWidth As Integer) As Integer
        ' A zero width gives one exercise per row without looking at the exercises.
        If columnWidth = 0 Then Return 1 'problem with column width (generally at app startup);

        'get widest exercise width
        Dim testExercise As Exercise
        Dim widestExercise As Integer
        ' Scans every exercise for the largest OuterWidth. With no items the widest stays 0.
        For Each testExercise In Items
            If testExercise.OuterWidth > widestExercise Then
                widestExercise = testExercise.OuterWidth
            End If
        Next

        ' Each exercise is given a 10-unit gap. For example, a width of 600 with a widest exercise
        ' of 140 gives 600 \ 150 = 4 per row. With no items, 600 \ 10 = 60.
        Dim numExercisesPerRow As Integer = columnWidth \ (widestExercise + 10)
        ' An exercise wider than the column makes the integer division return 0, so the count is
        ' raised to 1.
        If numExercisesPerRow < 1 Then numExercisesPerRow = 1 'must be at least one per row
        Return numExercisesPerRow
    End Function

    ''' <summary>
    ''' Rebuilds the answer bank from the current Items; the exercises themselves come from the
    ''' subclass's GenerateNewData.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        If Me.HasAnswerBank = True Then
            AnswerBank.Create(Items, Me.HasOrderableAnswerBank)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the answer bank values from the current Items without creating a new bank, unlike
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        If Me.HasAnswerBank = True Then AnswerBank.UpdateValues(Items, Me.HasOrderableAnswerBank)
    End Sub

    Public Overridable Sub ExerciseSetUpdateSecondary()
        If Me.HasAnswerBank = True Then AnswerBank.UpdateValues(Items, Me.HasOrderableAnswerBank)
    End Sub

    ''' <summary>
    ''' Runs after a document is loaded. It opens the answer bank against the loaded Items first,
    ''' then refreshes its format.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        If Me.HasAnswerBank = True Then
            AnswerBank.Open(Items, Me.HasOrderableAnswerBank)
            AnswerBank.RefreshFormat()
        End If
    End Sub

    Public Overrides Sub Refresh()
        If HasAnswerBank = True Then AnswerBank.RefreshFormat()
    End Sub

#End Region

#Region "Operations"

    Public MustOverride Sub GenerateNewData()

    ''' <summary>
    ''' Builds the new order in a separate collection first, because Items is read by index while
    ''' the shuffled list is being filled.
    ''' </summary>
    Public Overridable Sub Shuffle()
        'the Item Collection is shuffled, then items are moved / re-labeled (A., B. C.) in order
        Dim itemsShuffled As New ItemCollection 'holds shuffled items before they are re-added to the itemCollection
        ' Slot i of the new order takes the exercise at index scrambledNumbers(i). The scrambled
        ' list has the same count as Items.
        Dim scrambledNumbers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.Items.Count)
        For i As Integer = 0 To Me.Items.Count - 1
            itemsShuffled.Add(CType(Items(scrambledNumbers(i)).Clone, Exercise))
        Next
        ' Items is emptied and refilled with clones of the shuffled copies. Exercises therefore
        ' end up as new objects, and earlier references to them no longer point into Items.
        Items.Clear()
        Dim testItem As Exercise
        For Each testItem In itemsShuffled
            Items.Add(CType(testItem.Clone, Exercise))
        Next
    End Sub

    ''' <summary>
    ''' After a Shuffle has rebuilt the exercises on the reordered value sets, gives each the
    ''' ExerciseIndex of its shuffled copy: the index keys its answer bank entry, which Shuffle keeps.
    ''' </summary>
    Protected Sub KeepExerciseIndexes(ByVal shuffledExercises As IList)
        ' Matches by position, so shuffledExercises must hold at least Items.Count exercises in
        ' the same order as Items.
        For i As Integer = 0 To Items.Count - 1
            CType(Items(i), Exercise).ExerciseIndex = CType(shuffledExercises(i), Exercise).ExerciseIndex
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when the chosen font dialog is closed with OK. Any other property id, or a
    ''' cancelled dialog, falls through to the Boolean default of False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        Select Case propertyId
            Case PropertyIdEnumeration.ButtonEditNumberingFont
                Return EditNumberingFont()
            Case PropertyIdEnumeration.ButtonEditInstructionsFont
                Return EditInstructionsFont()
            Case PropertyIdEnumeration.ButtonEditAppearanceFont
                Return EditAppearanceFont()
            Case PropertyIdEnumeration.ButtonEditAnswerBankFont
                Return EditAnswerBankFont()
        End Select
    End Function

    Private Function EditNumberingFont() As Boolean
        ' The dialog starts from the current numbering font, and only OK writes the result back.
        ' The Using block disposes the dialog on every path.
        Using dlg As New FormFontDialog
            dlg.HideColorOption = True
            dlg.MyFont = Numbering.MyFont
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Numbering.MyFont = dlg.MyFont
                Return True
            End If
        End Using
    End Function

    ''' <summary>
    ''' Same flow as EditNumberingFont, but for the instructions font.
    ''' </summary>
    Private Function EditInstructionsFont() As Boolean
        Using dlg As New FormFontDialog
            dlg.HideColorOption = True
            dlg.MyFont = Instructions.MyFont
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Instructions.MyFont = dlg.MyFont
                Return True
            End If
        End Using
    End Function

    ''' <summary>
    ''' Same flow as EditNumberingFont, but for the appearance font, which ApplyFontChange also sets
    ''' when exercises are targeted.
    ''' </summary>
    Private Function EditAppearanceFont() As Boolean
        Using dlg As New FormFontDialog
            dlg.HideColorOption = True
            dlg.MyFont = Appearance.MyFont
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Appearance.MyFont = dlg.MyFont
                Return True
            End If
        End Using
    End Function

    ''' <summary>
    ''' Same flow as EditNumberingFont, but for the answer bank font. Unlike most answer bank code,
    ''' it does not check HasAnswerBank.
    ''' </summary>
    Private Function EditAnswerBankFont() As Boolean
        Using dlg As New FormFontDialog
            dlg.HideColorOption = True
            dlg.MyFont = AnswerBank.MyFont
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                AnswerBank.MyFont = dlg.MyFont
                Return True
            End If
        End Using
    End Function

#End Region

#Region "DisplayConversion"

    ''' <summary>
    ''' Lays the set out as one DisplayElement and appends it to the column, growing the column's
    ''' height. The first row holds the instructions and reference list plus the first line of
    ''' exercises. Each later row is as tall as its tallest exercise plus RowSpacing.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        'calculate exercise width and exercises per row; apply this to exercises
        Dim leftOverhead As Integer = Appearance.Padding.Left + Appearance.Border.LineWidth
        ' Each side loses its padding plus one border width, and two more border widths are then
        ' taken from the inner width. For example, a column of 700 with padding 10 and line width
        ' 2 gives 700 - 12 - 12 - 4 = 672.
        Dim rightOverhead As Integer = Appearance.Padding.Right + Appearance.Border.LineWidth
        Dim exerciseSetWidth As Integer = column.Width - leftOverhead - rightOverhead - (Appearance.Border.LineWidth * 2)

        ' Stored in MyExercisesPerRow because the row loop below reads it back.
        MyExercisesPerRow = Me.CalculateExercisesPerRow(exerciseSetWidth)
        Dim exerciseWidth As Integer
        If MyExercisesPerRow <> 0 Then
            ' When there are fewer exercises than a row holds, they share the full width. With 672
            ' units and 4 per row, 3 exercises get 224 each instead of 168.
            If Items.Count < MyExercisesPerRow And Me.Items.Count > 0 Then
                exerciseWidth = exerciseSetWidth \ Me.Items.Count
            Else
                exerciseWidth = exerciseSetWidth \ MyExercisesPerRow
            End If
        Else
            ' A count of 0, from the text "0", gives one exercise the whole width.
            exerciseWidth = exerciseSetWidth
        End If

        'adjust answer cell width
        AdjustQuestionsToFitColumnWidth(exerciseWidth, Me.MyExercisesPerRow)
        ' Computed once and given to every exercise, so they all shift their amounts by the same
        ' currency symbol width.
        Dim currencyAlignmentFactor As Integer = AcquireCurrencyAlignmentFactor()

        Dim itemIndex As Integer
        Dim totalItemCounter As Integer = 0
        Dim rowItemCounter As Integer = 0
        Dim totalRowHeight As Integer
        Dim exercise As Exercise
        Dim currentDisplayRow As DisplayRow
        Dim totalVertSpacing As Integer = Appearance.RowSpacing

        'create element
        Dim displayElement As New DisplayElement
        displayElement.DataElementIndex = Index
        displayElement.DataSectionIndex = column.SectionIndex
        ' Uses the full column width, including padding and border, while the rows use the
        ' narrower exerciseSetWidth.
        displayElement.Width = column.Width 'does not need to be recalculated for addition here
        displayElement.BackgroundColor = Appearance.MyBackgroundColor
        displayElement.Padding = Appearance.Padding
        displayElement.Border = Appearance.Border
        displayElement.OkToPrintForLimited = Me.OkToPrintForLimited

        'create first row
        currentDisplayRow = New DisplayRow(exerciseSetWidth, leftOverhead)

        'if instructions visible, add to override height
        Instructions.AddToDisplayRow(currentDisplayRow, Index, Numbering.MyFont, Numbering.MyColor)

        'add to first row
        If HasReferenceList = True Then
            ' The reference list sits at the top of the first row, spanning the full row width.
            ' The row's top and height then move past it by its height plus RowSpacing.
            ReferenceList.ElementIndex = Index
            ReferenceList.SectionIndex = column.SectionIndex
            ReferenceList.Width = currentDisplayRow.Width
            ReferenceList.SetLocationLeft(currentDisplayRow.CurrentLeft, currentDisplayRow.Width)
            ReferenceList.SetLocationTop(currentDisplayRow.CurrentTop)

            currentDisplayRow.MyItems.Add(ReferenceList)
            currentDisplayRow.CurrentTop += ReferenceList.Height + totalVertSpacing
            currentDisplayRow.Height += ReferenceList.Height + totalVertSpacing
        End If

        'loop...
        totalRowHeight = currentDisplayRow.Height
        ' The first row's height is the header height (instructions and reference list) plus the
        ' tallest of the first row of exercises. Math.Max treats a count of 0 as 1.
        totalRowHeight += AcquireRowHeight(0, Math.Max(Me.MyExercisesPerRow, 1) - 1)
        For Each exercise In Items
            ' At the start of each later row, the height is reset to the tallest exercise in the
            ' next block. With 7 items and 3 per row, the blocks are 3 to 5 and then 6 to 8, which
            ' AcquireRowHeight cuts down to 6.
            If rowItemCounter = Math.Max(Me.MyExercisesPerRow, 1) Then
                totalRowHeight = AcquireRowHeight(itemIndex, itemIndex + Math.Max(Me.MyExercisesPerRow, 1) - 1)
                rowItemCounter = 0
            End If

            exercise.ElementIndex = Index
            exercise.SectionIndex = column.SectionIndex
            exercise.CurrencyAlignmentFactor = currencyAlignmentFactor
            exercise.Width = exerciseWidth
            ' Each exercise takes the full row height. In the first row, that includes the header
            ' height above the exercises.
            exercise.Height = totalRowHeight
            ' The 10 taken from the width matches the gap allowed per exercise in
            ' GetAutoExercisesPerRow.
            exercise.SetLocationLeft(currentDisplayRow.CurrentLeft, exerciseWidth - 10)
            exercise.SetLocationTop(currentDisplayRow.CurrentTop)

            currentDisplayRow.CurrentLeft += exerciseWidth
            currentDisplayRow.MyItems.Add(exercise)

            'add exercise as cell
            itemIndex += 1
            totalItemCounter += 1
            rowItemCounter += 1

            ' A row is closed once it holds MyExercisesPerRow exercises, or at the last item, so a
            ' partial final row is still added. A count of 0 closes a row after every exercise.
            If totalItemCounter > Me.MyExercisesPerRow - 1 Or itemIndex > Items.Count - 1 Then

                'add row to display element
                currentDisplayRow.Height = totalRowHeight + totalVertSpacing
                displayElement.Height += currentDisplayRow.Height
                displayElement.Rows.Add(currentDisplayRow)
                currentDisplayRow = New DisplayRow(exerciseSetWidth, leftOverhead)
                totalItemCounter = 0
            End If
        Next

        'Add answer bank
        If HasAnswerBank = True Then
            ' The answer bank is added below all the exercise rows, and the bank extends the
            ' element's height itself.
            AnswerBank.AddToDisplayElement(displayElement)
        End If

        ' Adds the top and bottom padding and two border widths, mirroring what was taken off the
        ' width.
        displayElement.Height += Appearance.Padding.Top + Appearance.Padding.Bottom + (Appearance.Border.LineWidth * 2)

        column.Height += displayElement.Height
        column.Elements.Add(displayElement)
    End Sub

#End Region

#Region "ElementFormatting"

    ''' <summary>
    ''' A Nothing font leaves every part unchanged. Each flag in applyChangeTo chooses which part
    ''' gets the new font, and the answer bank also needs HasAnswerBank.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As Font)
        'added newFont test to avoid 1.4 issue with bolds/theme (no change)
        If newFont IsNot Nothing Then
            If applyChangeTo.Exercises = True Then
                Appearance.MyFont = newFont
            End If

            If applyChangeTo.Numbering = True Then
                Numbering.MyFont = newFont
            End If

            If applyChangeTo.Instructions = True Then
                Instructions.MyFont = newFont
            End If

            If applyChangeTo.AnswerBanks = True AndAlso HasAnswerBank = True Then
                Me.AnswerBank.MyFont = newFont
            End If


        End If
    End Sub

    ''' <summary>
    ''' The colour is stored on the property holders and also pushed into the existing exercises and
    ''' their numbers, since each exercise keeps its own colour.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As Color)
        If applyChangeTo.Exercises = True Then
            Appearance.MyColor = newColor

            Dim testExercise As Exercise
            For Each testExercise In Me.Items
                testExercise.ApplyFontColorChange(newColor)
            Next
        End If

        If applyChangeTo.Numbering = True Then
            Numbering.MyColor = newColor
            For Each testExercise As Exercise In Items
                testExercise.ExerciseNumber.Color = newColor
            Next
        End If

        If applyChangeTo.Instructions = True Then
            Instructions.MyColor = newColor
        End If

        If applyChangeTo.AnswerBanks = True AndAlso HasAnswerBank = True Then
            AnswerBank.MyColor = newColor
            AnswerBank.ApplyFontColorChange(newColor)
        End If
    End Sub

    ''' <summary>
    ''' Measures a one-character sample, "8" plus the decoration, and gives every exercise that
    ''' width and text. The area is 10 units wider with no decoration, or 4 units wider with one.
    ''' </summary>
    Public Sub SetNumberingWidthNone(ByVal decoration As String)
        Dim text As String = "8" & decoration
        Dim width As Integer = Utilities.GetStringWidth(text, Numbering.MyFont)
        Dim areaWidth As Integer
        If decoration = String.Empty Then
            areaWidth = width + 10
        Else
            areaWidth = width + 4
        End If
        For Each exercise As Exercise In Items
            exercise.ExerciseNumberingWidth = width
            exercise.ExerciseNumberingAreaWidth = areaWidth
            exercise.ExerciseNumber.Text = text
        Next
    End Sub

    ''' <summary>
    ''' Sets width to add to width (10 or 4) based on decoration.
    ''' </summary>
    ''' <param name="decoration"></param>
    ''' <param name="currentNumberCount"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetNumberingWidthDocument(ByVal decoration As String, ByVal currentNumberCount As Integer) As Integer
        ' Numbers run on across the document. currentNumberCount is the number reached before this
        ' set, and the return value is the number reached after it. Each exercise gets sample text
        ' with as many 8s as its number has digits.
        Dim startCount As Integer = currentNumberCount
        Dim areaExtra As Integer
        If decoration = String.Empty Then
            areaExtra = 10
        Else
            areaExtra = 4
        End If
        Dim width As Integer
        If currentNumberCount < 100 Then
            width = Utilities.GetStringWidth("88" & decoration, Numbering.MyFont)
            For Each exercise As Exercise In Items
                ' Stops once the count passes 99, so the remaining exercises go to the three-digit
                ' block. For example, starting at 95 with 10 items, items 0 to 4 get "88".
                If currentNumberCount > 99 Then Exit For 'this may not be the good way to do this
                exercise.ExerciseNumberingWidth = width
                exercise.ExerciseNumberingAreaWidth = width + areaExtra
                exercise.ExerciseNumber.Text = "88" & decoration
                currentNumberCount += 1
            Next
        End If

        If currentNumberCount > 99 AndAlso currentNumberCount < 1000 Then
            width = Utilities.GetStringWidth("888" & decoration, Numbering.MyFont)
            ' Resumes at the first exercise not yet handled, counted from startCount. In the
            ' example above, it starts at 100 - 95 = 5 and gives items 5 to 9 "888", returning
            ' 105.
            For i As Integer = currentNumberCount - startCount To Items.Count - 1
                Dim exercise As Exercise = DirectCast(Items(i), Exercise)
                If currentNumberCount > 999 Then Exit For
                exercise.ExerciseNumberingWidth = width
                exercise.ExerciseNumberingAreaWidth = width + areaExtra
                exercise.ExerciseNumber.Text = "888" & decoration
                currentNumberCount += 1
            Next
        End If

        ' Handles numbers of four or more digits. Starting at 998 with 5 items, items 0 and 1 get
        ' "888" and items 2 to 4 get "8888", returning 1003.
        If currentNumberCount > 999 Then
            width = Utilities.GetStringWidth("8888" & decoration, Numbering.MyFont)
            For i As Integer = currentNumberCount - startCount To Items.Count - 1
                Dim exercise As Exercise = DirectCast(Items(i), Exercise)
                exercise.ExerciseNumberingWidth = width
                exercise.ExerciseNumberingAreaWidth = width + areaExtra
                exercise.ExerciseNumber.Text = "8888" & decoration
                currentNumberCount += 1
            Next
        End If
        Return currentNumberCount
    End Function

    ''' <summary>
    ''' Sets numbering width for exercise set (2 or 3 digits plus decoration).
    ''' </summary>
    ''' <param name="decoration"></param>
    ''' <remarks></remarks>
    Public Sub SetNumberingWidthExerciseSet(ByVal decoration As String)
        Dim text As String = String.Empty
        If Items.Count > 99 Then
            text = "888" & decoration
        Else
            text = "88" & decoration
        End If
        Dim width As Integer = Utilities.GetStringWidth(text, Numbering.MyFont)

        Dim areaWidth As Integer
        If decoration = String.Empty Then
            areaWidth = width + 10
        Else
            areaWidth = width + 4
        End If
        For Each exercise As Exercise In Items
            exercise.ExerciseNumberingWidth = width
            exercise.ExerciseNumberingAreaWidth = areaWidth
            exercise.ExerciseNumber.Text = text
        Next
    End Sub

    ''' <summary>
    ''' Uses the same one-character sample and area rule as SetNumberingWidthNone.
    ''' </summary>
    Public Sub SetNumberingWidthLetterOnly(ByVal decoration As String)
        Dim text As String = "8" & decoration
        Dim width As Integer = Utilities.GetStringWidth(text, Numbering.MyFont)
        Dim areaWidth As Integer
        If decoration = String.Empty Then
            areaWidth = width + 10
        Else
            areaWidth = width + 4
        End If

        For Each exercise As Exercise In Items
            exercise.ExerciseNumberingWidth = width
            exercise.ExerciseNumberingAreaWidth = areaWidth
            exercise.ExerciseNumber.Text = text
        Next
    End Sub

    ''' <summary>
    ''' Returns the largest InnerHeight from startIndex to endIndex, with endIndex cut to the last
    ''' item. If the range is empty, for example with no items, the loop does not run and the result
    ''' is 0.
    ''' </summary>
    Public Function AcquireRowHeight(ByVal startIndex As Integer, ByVal endIndex As Integer) As Integer
        Dim currentExercise As Exercise = Nothing
        Dim maxHeight As Integer

        If endIndex > Items.Count - 1 Then
            endIndex = Items.Count - 1
        End If

        For i As Integer = startIndex To endIndex
            currentExercise = DirectCast(Items(i), Exercise)
            If currentExercise.InnerHeight > maxHeight Then
                maxHeight = currentExercise.InnerHeight
            End If
        Next
        Return maxHeight
    End Function

    ''' <summary>
    ''' Returns 0 unless FormatCurrency is set. Otherwise it formats 234 in the current culture, and
    ''' when the text ends with the currency symbol, as in cultures that write the symbol after the
    ''' amount, it returns the symbol's width in the appearance font.
    ''' </summary>
    Public Function AcquireCurrencyAlignmentFactor() As Integer
        If Me.FormatCurrency = False Then Return 0

        'get currency symbol
        Dim currencySymbol As String
        currencySymbol = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

        'check currency string for end
        Dim sampleDollar As String
        sampleDollar = MyMath.Utilities.NumberToCurrentCurrency(234D)

        If sampleDollar.EndsWith(currencySymbol, StringComparison.CurrentCulture) = True Then
            Dim currencySymbolWidth As Integer
            currencySymbolWidth = Utilities.GetStringWidthNoBuffer(currencySymbol, Appearance.MyFont)
            Return currencySymbolWidth
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Stores the flag on the set and pushes it to each existing exercise, so both agree.
    ''' </summary>
    Public Sub ApplySetAnswerLines(ByVal visible As Boolean)
        AnswerLine = visible

        For Each exercise As Exercise In Items
            exercise.SetAnswerLineVisibility(visible)
        Next
    End Sub

    ''' <summary>
    ''' Keeps the set's key colour and each exercise's key colour the same.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Appearance.MyKeyColor = keyColor

        For Each exercise As Exercise In Items
            exercise.ApplyKeyColorChange(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Each exercise recomputes its own size. GetAutoExercisesPerRow and AcquireRowHeight read the
    ''' OuterWidth and InnerHeight those sizes produce.
    ''' </summary>
    Public Sub CalculateDimensions()
        For Each exercise As Exercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

#End Region

#Region "Output"

    ''' <summary>
    ''' Includes base write output, plus answer bank output (not used in all child classes).
    ''' Overridden! Rarely called if only calling ancestor version.
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Writes appearance, numbering, instructions and, when present, the answer bank before the
        ' base element data. ReadElement reads them in the same order.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'properties
        writer = Appearance.WriteProperties(writer)
        writer = Numbering.WriteProperties(writer)
        writer = Instructions.WriteProperties(writer)
        If HasAnswerBank = True Then writer = AnswerBank.WriteObject(writer)

        MyBase.WriteElement(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Uses the same sub-object sequence as WriteElement, but finishes with the base options
    ''' writer.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        'properties
        writer = Appearance.WriteProperties(writer)
        writer = Numbering.WriteProperties(writer)
        writer = Instructions.WriteProperties(writer)
        If HasAnswerBank = True Then writer = AnswerBank.WriteObject(writer)

        MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Includes base write output, plus answer bank input (not used in all child classes).
    ''' Overridden! Rarely called if only calling ancestor version.
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Each reader gets its own iterator.Clone, so every reader starts from the same node and
        ' one reader's movement does not shift the next one's start.
        If iterator IsNot Nothing Then
            'properties
            Appearance.ReadProperties(iterator.Clone)
            Numbering.ReadProperties(iterator.Clone)
            Instructions.ReadProperties(iterator.Clone)
            ' The answer bank is read only when HasAnswerBank is already True, so that flag must
            ' be set before reading.
            If HasAnswerBank = True Then AnswerBank.ReadObject(iterator.Clone)

            MyBase.ReadElement(iterator.Clone)
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Mirrors ReadElement but reads the base options; the order matches WriteOptions.
        If iterator IsNot Nothing Then
            'properties
            Appearance.ReadProperties(iterator.Clone)
            Numbering.ReadProperties(iterator.Clone)
            Instructions.ReadProperties(iterator.Clone)
            If HasAnswerBank = True Then AnswerBank.ReadObject(iterator.Clone)

            MyBase.ReadOptions(iterator.Clone)
        End If
    End Sub

    ''' <summary>
    ''' Deep-copies the sub-objects into the given instance, then lets the base class copy the rest
    ''' and returns its result cast back. Without an answer bank, the target keeps the AnswerBank it
    ''' already had.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExerciseSet As ExerciseSet) As ExerciseSet
        If clonedExerciseSet Is Nothing Then
            Throw New ArgumentNullException("clonedExerciseSet")
        End If

        'clone appearance
        clonedExerciseSet.Appearance = CType(Appearance.Clone, AppearanceProperties)
        'clone numbering
        clonedExerciseSet.Numbering = CType(Numbering.Clone, NumberingProperties)
        'clone instructions
        clonedExerciseSet.Instructions = CType(Instructions.Clone, SetInstructions)

        If HasAnswerBank = True Then clonedExerciseSet.AnswerBank = CType(AnswerBank.Clone, AnswerBank)

        clonedExerciseSet = CType(MyBase.Clone(clonedExerciseSet), ExerciseSet)

        Return clonedExerciseSet
    End Function

#End Region

#Region "IDisposable Members"

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if the local part throws, and
        ' disposedValue marks later calls as repeats.
        Try
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
End Namespace
