' Builds a worksheet of fraction-grid exercises from random fractions, and keeps it in step with
' its property-grid settings and its XML file. Generation runs in a fixed chain: GenerateNewData
' fills myFractions, CreateValueSets wraps each fraction in a FractionGridsValueSet, and
' UpdateValueSets copies LowestTerms and Task onto each set and calculates its solution.
' CreateExercises then builds one FractionGridsExercise per value set, and CreateStructure and
' RefreshStructure lay them out. Value set i and exercise i in Items share an index, and Shuffle
' and Clone keep that pairing by pointing each exercise back at its own value set.
Imports VisualHint.SmartPropertyGrid
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio5.Utilities
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections

Namespace Fractions

Public Class FractionGrids

    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' Filled only by GenerateNewData and read only by CreateValueSets; WriteElement does not save
    ''' it, so after a file is opened the fractions exist only inside ValueSets.
    ''' </summary>
    Private myFractions As TCollection(Of Fraction) = New TCollection(Of Fraction)

    ''' <summary>
    ''' Saved and loaded as the worksheet's data; entry i backs exercise i in Items.
    ''' </summary>
    Private _valueSets As TCollection(Of FractionGridsValueSet) = New TCollection(Of FractionGridsValueSet)

    Public ReadOnly Property ValueSets() As TCollection(Of FractionGridsValueSet)

        Get

            Return _valueSets

        End Get

    End Property

    ''' <summary>
    ''' UpdateValueSets copies this onto every value set, so a change keeps the existing fractions.
    ''' </summary>
    <PropertyValueDisplayedAs("Identify Fraction", "Shade Fraction")> _
    <ComponentModel.Browsable(True)> _
    Public Property Task() As FractionGridsTaskEnumeration = FractionGridsTaskEnumeration.IdentifyFraction

    ''' <summary>
    ''' Passed with 200 to GetRandomIntegerArray, whose result GenerateNewData indexes with
    ''' GetRandomCounter200.
    ''' </summary>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <ComponentModel.Editor(GetType(Properties.Editors.EditorDenominatorsHundredths), GetType(System.Drawing.Design.UITypeEditor))> _
    <ComponentModel.Browsable(True)> _
    Public Property Denominators() As String = "100"

    <ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property LowestTerms() As Boolean = True

    <ForceEditor()> _
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ShadingColor() As Color = Color.Silver

    ''' <summary>
    ''' Places this worksheet's own entries between the base initial and final properties. Each
    ''' entry's Tag is one of DocumentRefresh, ExerciseSetUpdate or ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim ie As PropertyEnumerator = Nothing
        Dim oe As PropertyEnumerator = Nothing

        'get initial properties - general worksheet properties
        ie = MyBase.GetInitialProperties(propGrid)

        '----------------------------------------------------------------------
        'display additional properties for this type of worksheet
        'type = checkbox
        '----------------------------------------------------------------------

        oe = propGrid.AppendProperty(ie, 2, "Answer Lines", Me, "AnswerLine", "")
        oe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        oe.Property.Value.Look = New PropertyCheckboxLook
        oe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        oe.Property.Comment = "Determines whether an answer line is provided for each exercise."


        '----------------------------------------------------------------------
        'display additional properties for this type of worksheet
        'type = radiobutton 
        '----------------------------------------------------------------------

        oe = propGrid.AppendProperty(ie, 3, "Task", Me, "Task", "")
        oe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        oe.Property.Value.Look = New PropertyRadioButtonLook

        ' Gives each radio option its own row; Task shows two values, so the row is two lines
        ' high.
        oe.Property.HeightMultiplier = oe.Property.Value.GetDisplayedValues.Length

        oe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        '----------------------------------------------------------------------
        'display additional properties for this type of worksheet
        'type = generate
        '----------------------------------------------------------------------

        oe = propGrid.AppendProperty(ie, 1, "Denominators", Me, "Denominators", "")
        oe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        oe.Property.Comment = "Sets the possible denominator values."

        '----------------------------------------------------------------------
        'display additional properties for this type of worksheet
        'type = update
        '----------------------------------------------------------------------

        oe = propGrid.AppendProperty(ie, 2, "Lowest Terms", Me, "LowestTerms", "")
        oe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        oe.Property.Value.Look = New PropertyCheckboxLook
        oe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        oe.Property.Comment = "Specifies whether fractions are in lowest terms."

        '----------------------------------------------------------------------
        'display additional properties for this type of worksheet
        'type = refresh
        '----------------------------------------------------------------------

        oe = propGrid.AppendProperty(ie, 1, "Shading Color", Me, "ShadingColor", "")
        oe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        oe.Property.Comment = "The color used to shade the fractional parts. Press the ellipsis button to display the color selection dialog."

        'get final properties - appearance properties
        MyBase.GetFinalProperties(propGrid)

    End Sub

    Public Sub New()

        ElementName = "Fractions.FractionGrids"
        Name = "Fraction Identification - Grids"
        Instructions.Text = "Color the fraction."
        HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' Each step consumes the previous step's output: fractions, then value sets, then exercises,
    ''' then layout.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CreateValueSets()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Skips GenerateNewData and CreateValueSets, so the current fractions stay and only the
    ''' settings applied to them change.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        UpdateValueSets()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' ValueSets has already been filled by ReadElement, so exercises are rebuilt from the saved
    ''' fractions rather than new random ones.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first, and the exercise layout is then rebuilt.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()

        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Tries up to 1001 fractions per exercise (myCount 0 to 1000) and keeps the first that matches
    ''' none already chosen. If all of those tries are duplicates, the last one is kept anyway and
    ''' counted in DuplicateCount. For example, with Denominators "4" and five exercises, only 1/4,
    ''' 2/4 and 3/4 exist, so the last two exercises are duplicates.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim myDenominators() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

        myFractions.Clear()

        DuplicateCount = 0

        Dim n As Integer
        Dim duplicate As Boolean
        Dim f As Fraction

        Dim myDenominator As Integer
        Dim myNumerator As Integer
        Dim myCount As Integer

        For n = 0 To NumberOfExercises - 1

            myCount = 0

            Do

                'get a random denominator
                myDenominator = myDenominators(MyMath.Utilities.GetRandomCounter200)

                'get the numerator; range = [1, den-1]
                myNumerator = MyRandom.Next(1, myDenominator)

                f = New Fraction(myNumerator, myDenominator, 0)

                'make sure that the fraction is unique
                Dim index As Integer

                ' Compares against the n fractions already accepted for earlier exercises, using
                ' Fraction's = operator.
                For index = 0 To n - 1
                    If f = myFractions.Item(index) Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If Not duplicate Then

                    myFractions.Add(f)
                    Exit Do

                ElseIf myCount = 1000 Then

                    'print duplicate fraction
                    myFractions.Add(f)
                    DuplicateCount += 1

                End If

                myCount += 1

            Loop Until myCount > 1000

        Next

        'flag duplicates
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Replaces all value sets with one per fraction, in the same order as myFractions.
    ''' </summary>
    Private Sub CreateValueSets()

        ValueSets.Clear()

        Dim nv As FractionGridsValueSet

        For Each f As Fraction In myFractions

            nv = New FractionGridsValueSet
            nv.Fraction = f
            ValueSets.Add(nv)

        Next


    End Sub

    ''' <summary>
    ''' LowestTerms is set before CalculateSolution, so the calculation sees the current option.
    ''' </summary>
    Private Sub UpdateValueSets()

        For Each v As FractionGridsValueSet In ValueSets

            v.LowestTerms = LowestTerms
            v.CalculateSolution()
            v.Task = Task

        Next

    End Sub

    ''' <summary>
    ''' ExerciseIndex records the position that EditItem later uses to pick the answer-bank entry to
    ''' replace.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()

        Dim i As Integer
        Dim ne As FractionGridsExercise

        For i = 0 To ValueSets.Count - 1
            ne = New FractionGridsExercise(ValueSets.Item(i))
            ne.ExerciseIndex = i
            Me.Items.Add(ne)
        Next

    End Sub

    Private Sub CreateStructure()

        For Each ex As Exercise In Me.Items
            ex.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Builds the key font at 70% of the appearance font size, so a 12 pt font gives an 8.4 pt key
    ''' font. Formatting runs first and answer lines are set next. Dimensions are calculated last,
    ''' because they follow from both.
    ''' </summary>
    Private Sub RefreshStructure()

        Dim ex As FractionGridsExercise

        Dim myFont As Font = Appearance.MyFont
        Dim myKeyFont As Font

        Dim myKeySize As Single = CSng(myFont.Size * 0.7)
        myKeyFont = New Font(myFont.FontFamily, myKeySize, myFont.Style)

        For Each ex In Me.Items
            ex.RefreshStructureFormat(myFont, myKeyFont, Appearance.MyColor, Appearance.MyKeyColor, Me.ShadingColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each ex In Me.Items
            ex.CalculateDimensions()
        Next

        ' Disposed only after every exercise has been formatted and measured.
        myKeyFont.Dispose()

    End Sub

    ''' <summary>
    ''' Gives every answer line the width of the widest answer label, so the lines align. With
    ''' labels 30, 45 and 38 wide, all lines get 45. With no items, the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()

        Dim w As Integer
        Dim ex As Exercise

        Dim showAnswerLine As Boolean = AnswerLine
        Dim al As Integer

        For Each ex In Me.Items
            w = ex.AcquireAnswerLabelWidth
            If w > al Then al = w
        Next

        For Each ex In Me.Items
            ex.AnswerLineWidth = al
            ex.SetAnswerLineVisibility(showAnswerLine)
        Next

    End Sub

    ''' <summary>
    ''' One scrambled index list reorders both ValueSets and Items, so each exercise stays paired
    ''' with its value set. Both collections are cleared and refilled with clones, and each exercise
    ''' is then pointed at the value set in its new position.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim scrArray As TCollection(Of Integer)

        Dim newValues As TCollection(Of FractionGridsValueSet) = New TCollection(Of FractionGridsValueSet)
        Dim newExercises As ItemCollection = New ItemCollection

        scrArray = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        Dim i As Integer
        For i = 0 To ValueSets.Count - 1

            newValues.Add(CType(ValueSets.Item(scrArray.Item(i)).Clone, FractionGridsValueSet))
            newExercises.Add(CType(Me.Items.Item(scrArray.Item(i)).Clone, Exercise))

        Next

        ValueSets.Clear()
        Me.Items.Clear()

        For Each vs As FractionGridsValueSet In newValues
            ValueSets.Add(CType(vs.Clone, FractionGridsValueSet))
        Next

        For Each ex As Exercise In newExercises
            Me.Items.Add(CType(ex.Clone, Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            CType(Me.Items(Me.Items.Count - 1), FractionGridsExercise).ValueSet = ValueSets(Me.Items.Count - 1)
        Next

    End Sub

    ''' <summary>
    ''' Nests the General properties, the base content and a ValueSets element, with one child per
    ''' value set, inside an element named by ElementName.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        'write value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs As FractionGridsValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Saves the settings only; no value sets are written.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' A Nothing iterator is ignored. The first ValueSets descendant is located, and each of its
    ''' element children becomes a new value set read from that child's own elements.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim nit As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        nit.MoveNext()
        nit = nit.Current.SelectChildren(XPathNodeType.Element)

        If nit.Count > 0 Then

            Dim nv As FractionGridsValueSet

            While nit.MoveNext

                nv = New FractionGridsValueSet
                Dim pit As XPathNodeIterator = nit.Current.SelectChildren(XPathNodeType.Element)
                nv.ReadXml(pit)
                ValueSets.Add(nv)

            End While

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is a FractionGridsExercise whose edit was accepted; every
    ''' other path returns the default False. On success, the answer-bank entry at the exercise's
    ''' index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Exit Function

        If item.ItemType = ItemTypeEnumeration.Exercise Then

            Dim ex As FractionGridsExercise = TryCast(item, FractionGridsExercise)

            If ex IsNot Nothing Then

                If ex.Edit Then

                    AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                    Return True

                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone leaves the copy sharing the original's collections, so the value sets are
    ''' cloned separately. Items are copied by the base Clone and then repointed at the copy's own
    ''' value sets.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim newFractionGrids As FractionGrids = CType(Me.MemberwiseClone, FractionGrids)

        'clone the value set collection
        newFractionGrids._valueSets = CType(Me.ValueSets.Clone, TCollection(Of FractionGridsValueSet))

        newFractionGrids = CType(MyBase.Clone(newFractionGrids), FractionGrids)
        ' Point each copied exercise at the copy's own value set, so edits to the copy reach ValueSets.
        For i As Integer = 0 To newFractionGrids.Items.Count - 1
            CType(newFractionGrids.Items(i), FractionGridsExercise).ValueSet = newFractionGrids.ValueSets(i)
        Next

        Return newFractionGrids

    End Function

End Class

End Namespace
