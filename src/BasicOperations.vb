' Base for exercise sets that pair the first two numbers of each NumberSet group into an exercise
' with one of its values hidden. Generating, updating and reopening each run a fixed pipeline:
' reset rounding and formatting on each group's first two numbers, rebuild Items from the groups,
' choose which value each exercise hides, apply that choice and the display style, then build each
' exercise's structure. HiddenValues is the per-exercise list that GenerateHiddenValues fills and
' SetHiddenValues reads by position. Reopening skips the fill step, so SetHiddenValues uses
' whatever the list already holds and falls back to Answer where it has no entry. Saving and
' loading handle the General properties and the subclass's settings objects before the base data
' and the exercises.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath

Public MustInherit Class BasicOperations
    Inherits ExerciseSet

    ''' <summary>
    ''' One entry per exercise, in Items order, each the integer form of the value that exercise
    ''' hides; SetHiddenValueLabelWidths treats 0 as value 1 and 1 as value 2. Entries are matched
    ''' to exercises only by position.
    ''' </summary>
    Private _hiddenValues As New TCollection(Of Integer)

    ''' <summary>
    ''' Set-wide choice: Random makes GenerateHiddenValues draw a separate value for each exercise,
    ''' and any other choice is copied to every exercise.
    ''' </summary>
    Private _hiddenValue As HiddenValueEnumeration = HiddenValueEnumeration.Answer
    ''' <summary>
    ''' Handed to every exercise as an integer by SetHiddenValues.
    ''' </summary>
    Private _hiddenValueStyle As HiddenStyleEnumeration = HiddenStyleEnumeration.Line
    ''' <summary>
    ''' Source data for the exercises; SetRounding and SetFormatting touch only Numbers(0) and
    ''' Numbers(1) of each group, so every group needs at least two numbers.
    ''' </summary>
    Private _numberSet As NumberSet = New NumberSet()

    ''' <summary>
    ''' Runs after rounding and formatting in every pipeline and before the hidden values are
    ''' applied, because SetHiddenValues and CreateStructure both work on the Items it leaves
    ''' behind.
    ''' </summary>
    Public MustOverride Sub CreateExercises()

    Public ReadOnly Property HiddenValues() As TCollection(Of Integer)
        Get
            Return _hiddenValues
        End Get
    End Property


    ''' <summary>
    ''' Display names follow the enum order, so the grid lists Value 1, Value 2, Answer and Random.
    ''' </summary>
    <PropertyValueDisplayedAs("Value 1", "Value 2", "Answer", "Random"), Browsable(True)>
    Public Property HiddenValue() As HiddenValueEnumeration
        Get
            Return _hiddenValue
        End Get
        Set(ByVal Value As HiddenValueEnumeration)
            _hiddenValue = Value
        End Set
    End Property


    <Browsable(True), PropertyValueDisplayedAs("Line", "Box", "Blank")>
    Public Property HiddenValueStyle() As HiddenStyleEnumeration
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal Value As HiddenStyleEnumeration)
            _hiddenValueStyle = Value
        End Set
    End Property


    Public Property NumberSet() As NumberSet
        Get
            Return _numberSet
        End Get
        Set(ByVal Value As NumberSet)
            _numberSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Both flags are set for every basic-operations set; EditItem later writes into that answer
    ''' bank by ExerciseIndex.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        HasAnswerBank = True
        HasOrderableAnswerBank = True
    End Sub

    ''' <summary>
    ''' Appends Orientation and the two hidden-value settings to the items returned by
    ''' GetInitialProperties, then returns that same enumerator. All three carry the
    ''' ExerciseSetUpdate tag; that pipeline rebuilds exercises and hidden values but keeps the
    ''' current numbers.
    ''' </summary>
    Public Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim e As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        e = GetInitialProperties(propGrid)

        p = propGrid.AppendProperty(e, 3, "Exercise Orientation", Me, "Orientation", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook()
        ' The row height follows the number of orientation choices, so every radio button fits;
        ' two choices give a double-height row.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        p.Property.Comment = "Sets the exercise orientation."

        p = propGrid.AppendProperty(e, 1, "Hidden Value", Me, "HiddenValue", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("list")
        p.Property.Comment = "Sets the hidden values in the questions."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        p = propGrid.AppendProperty(e, 1, "Hidden Value Style", Me, "HiddenValueStyle", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("list")
        p.Property.Comment = "Sets the display style of the hidden values."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        Return e
    End Function

    ''' <summary>
    ''' Full pipeline, starting with new numbers. A fresh hidden choice is drawn and applied before
    ''' CreateStructure, so each structure is built after its exercise has its hidden value and
    ''' style.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetRounding()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.GenerateHiddenValues()
        Me.SetHiddenValues()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Same as generating but keeps the current numbers. Hidden values are drawn again here, so a
    ''' Random setting changes which value each exercise hides on every update.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        Me.SetRounding()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.GenerateHiddenValues()
        Me.SetHiddenValues()
        Me.CreateStructure()
        Me.CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds exercises from the loaded numbers without GenerateNewData or GenerateHiddenValues.
    ''' RefreshStructure then applies fonts, colours and widths before the base setup receives the
    ''' width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.SetRounding()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.SetHiddenValues()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Each item is converted to Exercise as it is taken, so a non-Exercise item in Items makes the
    ''' loop throw; the Finally block disposes the enumerator either way.
    ''' </summary>
    Public Sub CreateStructure()
        Dim i As Exercise
        Dim enumerator As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                i = enumerator.Current
                i.CreateStructure(Orientation)
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs the base refresh first, then reformats each exercise and recomputes its widths and
    ''' dimensions.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Rebuilds HiddenValues with exactly Items.Count entries, so it must run after
    ''' CreateExercises. With a fixed choice every entry is the same; with four exercises and Value
    ''' 2 selected, the list holds that one integer four times.
    ''' </summary>
    Private Sub GenerateHiddenValues()
        Dim hv As Integer

        HiddenValues.Clear()

        For i As Integer = 0 To Items.Count - 1
            If HiddenValue = HiddenValueEnumeration.Random Then
                ' Random gets a separate MyRandom.Next(3) draw for each exercise.
                hv = MyRandom.Next(3)
                HiddenValues.Add(hv)
            Else
                hv = CType(HiddenValue, Integer)
                HiddenValues.Add(hv)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pairs the nth exercise with the nth HiddenValues entry, with counter starting at 0. If there
    ''' are 3 entries and 5 exercises, the last two hide the answer. Every item must be a
    ''' BasicOperationsExercise.
    ''' </summary>
    Private Sub SetHiddenValues()
        Dim counter As Integer
        Dim bobe As BasicOperationsExercise
        Dim enumerator As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                bobe = enumerator.Current
                bobe.HiddenValueStyle = CType(HiddenValueStyle, Integer)

                If HiddenValues.Count > counter Then
                    bobe.HiddenValue = HiddenValues(counter)
                Else
                    bobe.HiddenValue = CType(HiddenValueEnumeration.Answer, Integer)
                End If
                counter += 1
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets each group's first two ModifiedValues back to their GeneratedValues and clears Rounded,
    ''' so no earlier rounding carries into the rebuilt exercises.
    ''' </summary>
    Public Sub SetRounding()
        Dim ng As NumberGroup
        Dim enumerator As IEnumerator(Of NumberGroup) = Nothing

        Try
            enumerator = NumberSet.Groups.GetEnumerator
            Do While enumerator.MoveNext
                ng = enumerator.Current
                ng.Numbers(0).ModifiedValue = CType(ng.Numbers(0).GeneratedValue, Decimal)
                ng.Numbers(0).Rounded = False
                ng.Numbers(1).ModifiedValue = CType(ng.Numbers(1).GeneratedValue, Decimal)
                ng.Numbers(1).Rounded = False
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Turns decimal padding on and currency off for each group's first two numbers.
    ''' SetDecimalFormatting is called only after both flags have been assigned.
    ''' </summary>
    Public Sub SetFormatting()
        Dim ng As NumberGroup
        Dim enumerator As IEnumerator(Of NumberGroup) = Nothing

        Try
            enumerator = NumberSet.Groups.GetEnumerator
            Do While enumerator.MoveNext
                ng = enumerator.Current
                ng.Numbers(0).DecimalPadding = True
                ng.Numbers(0).Currency = False
                ng.Numbers(0).SetDecimalFormatting()
                ng.Numbers(1).DecimalPadding = True
                ng.Numbers(1).Currency = False
                ng.Numbers(1).SetDecimalFormatting()
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes each exercise's solution; ExerciseSetUpdate calls it after hidden values and
    ''' structures are set.
    ''' </summary>
    Public Sub CalculateSolutions()
        Dim ex As Exercise
        Dim enumerator As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                ex = enumerator.Current
                ex.CalculateSolution()
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Three separate passes over Items: formatting, shared widths, then dimensions. This way every
    ''' exercise is formatted before any width is measured, and every width is set before any
    ''' dimension is computed.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim bobe As BasicOperationsExercise
        Dim enumerator As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                bobe = enumerator.Current
                bobe.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                bobe.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try

        'refreshes the structures, set the widths and the locations
        SetHiddenValueLabelWidths()
        'this takes care of spacing that was applied in SetHiddenValueLabelWidths()
        Dim enumerator2 As IEnumerator(Of Item) = Nothing

        Try
            enumerator2 = Items.GetEnumerator
            Do While enumerator2.MoveNext
                bobe = enumerator2.Current
                bobe.CalculateDimensions()
            Loop

        Finally
            If TypeOf enumerator2 Is System.IDisposable Then
                enumerator2.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The first pass finds the largest WidestLabel across all exercises, starting from 0, so an
    ''' empty Items leaves the width at 0. The second pass gives that width to the hidden value 1 or
    ''' value 2 label. For example, widest labels of 30, 45 and 38 give every hidden operand label a
    ''' width of 45. Exercises that hide any other value keep their widths.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()
        Dim bobe As BasicOperationsExercise
        Dim width As Integer
        Dim enumerator As IEnumerator(Of Item) = Nothing
        Dim enumerator2 As IEnumerator(Of Item) = Nothing

        Try
            enumerator = Items.GetEnumerator
            Do While enumerator.MoveNext
                bobe = enumerator.Current
                'obtain the widest one of the value1, value2 or answer labels
                If bobe.WidestLabel > width Then width = bobe.WidestLabel
            Loop

        Finally
            If TypeOf enumerator Is System.IDisposable Then
                enumerator.Dispose()
            End If
        End Try


        Try
            enumerator2 = Items.GetEnumerator
            Do While enumerator2.MoveNext
                bobe = enumerator2.Current
                'set th width of the hidden value
                Select Case bobe.AcquireHiddenValue()
                    Case 0 'value1 is hidden
                        bobe.SetValue1LabelWidth(width)
                    Case 1 'value2 is hidden
                        bobe.SetValue2LabelWidth(width)
                End Select
            Loop

        Finally
            If TypeOf enumerator2 Is System.IDisposable Then
                enumerator2.Dispose()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' The two settings objects of the set (its operands, or BasicAdditionDoubles' addend and sum
    ''' limits), each with the element name it is saved under after the General properties, in
    ''' saved order.
    ''' </summary>
    Protected MustOverride Function AcquireSettings() As KeyValuePair(Of String, Object)()

    ''' <summary>
    ''' Fills Items with one exercise per number group, made by newExercise. ExerciseIndex equals
    ''' the group's position, which EditItem uses as the answer bank index.
    ''' </summary>
    Protected Sub CreateExercises(ByVal newExercise As Func(Of NumberGroup, BasicOperationsExercise))
        ' Cleared first, so Items ends with exactly one exercise per group, in group order.
        Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As BasicOperationsExercise = newExercise(NumberSet.Groups(i))
            ' Each solution is computed before its exercise joins Items.
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes one element named ElementName in the set's XML namespace. It holds the settings, then
    ''' the base data, then the exercises, the same order ReadElement reads them in.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteSettings(writer)
        writer = MyBase.WriteElement(writer)
        writer = BasicOperationsSupport.WriteExercises(writer, Me)
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' The same settings and base options as WriteElement, without the wrapping element or the
    ''' exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = WriteSettings(writer)
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' A null iterator is ignored, whereas the writers throw on a null writer.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ReadSettings(iterator)
        MyBase.ReadElement(iterator)
        BasicOperationsSupport.ReadExercises(iterator, Me)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ReadSettings(iterator)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Writes the General properties, then each settings object under its element name.
    ''' </summary>
    Private Function WriteSettings(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' Settings are saved in the order of the array AcquireSettings returns.
        For Each setting As KeyValuePair(Of String, Object) In AcquireSettings()
            XmlUtilities.WriteProperties(writer, setting.Value, setting.Key)
        Next
        Return writer
    End Function

    ''' <summary>
    ''' Reads what WriteSettings writes. Each settings object falls back to an element named after
    ''' its class (for example Addend1Properties).
    ''' </summary>
    Private Sub ReadSettings(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' MyProperties is the fallback element name for the General properties.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        For Each setting As KeyValuePair(Of String, Object) In AcquireSettings()
            XmlUtilities.ReadProperties(iterator, setting.Value, setting.Key, setting.Value.GetType().Name)
        Next
    End Sub

    ''' <summary>
    ''' Edits the numbers of one exercise and puts its new answer into the answer bank.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Items that are not exercises return False and are not edited.
        If item Is Nothing OrElse item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As BasicOperationsExercise = TryCast(item, BasicOperationsExercise)
        ' If the cast fails or Edit returns False, the answer bank is left unchanged.
        If exercise Is Nothing OrElse Not exercise.Edit() Then Return False

        ' The bank entry is chosen by ExerciseIndex, which CreateExercises set to the group
        ' position; the third exercise updates entry 2.
        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
        Return True
    End Function

End Class
