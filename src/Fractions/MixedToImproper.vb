Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.DocData

Namespace Fractions

    ''' <summary>
    ''' Represents a Mixed to Improper Fractions exercise set. 
    ''' </summary>
    Public Class MixedToImproper
        Inherits ExerciseSet

#Region "Private Members"

        ''' <summary>
        ''' ValueSets and Items are kept in the same order. Items(i) is built from ValueSets(i), and
        ''' ExerciseIndex carries that position.
        ''' </summary>
        Private _valueSets As New TCollection(Of MixedToImproperValueSet)()
        ''' <summary>
        ''' ConversionType values are reused here. UpdateValueSets treats FractionToDecimal as mixed
        ''' to improper, DecimalToFraction as improper to mixed, and Mixed as a random choice for
        ''' each set.
        ''' </summary>
        Private _task As ConversionType = ConversionType.FractionToDecimal
        ''' <summary>
        ''' This is a pipe-separated list of the denominators to choose from.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8"
        ''' <summary>
        ''' RangeLow and RangeHigh bound the whole part, inclusive at both ends.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        Private _rangeLow As Integer = 1

#End Region

#Region "Public Properties - Specific"

        ''' <summary>
        ''' Gets the value sets.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of MixedToImproperValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the task. 
        ''' </summary>
        <PropertyValueDisplayedAs(New String() {"Mixed to Improper", "Improper to Mixed", "Mixed Task"}), _
        BrowsableAttribute(True)> _
        Public Property Task() As ConversionType
            Get
                Return _task
            End Get
            Set(ByVal Value As ConversionType)
                _task = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the denominator string. 
        ''' </summary>
        <Editor(GetType(EditorDenominators), GetType(UITypeEditor)), _
        TypeConverter(GetType(ConverterGeneric)), _
        BrowsableAttribute(True)> _
        Public Property Denominators() As String
            Get
                Return _denominators
            End Get
            Set(ByVal Value As String)
                _denominators = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the value for the high end of the integer's value range. 
        ''' </summary>
        <BrowsableAttribute(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), _
            New Object() {0, 99})> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the value for the low end of the integer's value range. 
        ''' </summary>
        <BrowsableAttribute(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), _
            New Object() {0, 99})> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

#End Region

#Region "Public Methods - Property Grid"

        ''' <summary>
        ''' Sets up the property grid. 
        ''' </summary>
        ''' <param name="propGrid">the property grid.</param>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim pE As PropertyEnumerator = Nothing
            Dim pEa As PropertyEnumerator = Nothing
            Dim pEn As PropertyEnumerator = Nothing

            ' Get initial properties.
            pE = GetInitialProperties(propGrid)

            ' General Category
            pEa = propGrid.AppendProperty(pE, 2, "Answer Lines", Me, "AnswerLine", "")
            pEa.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pEa.Property.Value.Look = New PropertyCheckboxLook()
            pEa.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pEa.Property.Comment = "Determines whether an answer line is provided for each exercise."

            pEa = propGrid.AppendProperty(pE, 3, "Task", Me, "Task", "")
            pEa.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pEa.Property.Value.Look = New PropertyRadioButtonLook()
            ' The row is made tall enough for one radio button per displayed value, which is three
            ' here.
            pEa.Property.HeightMultiplier = pEa.Property.Value.GetDisplayedValues().Length
            ' Task only changes the direction of each conversion, so it is tagged for update
            ' rather than for regeneration and the numbers are kept.
            pEa.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            pEa.Property.Comment = "Sets the activity task."

            pEa = propGrid.AppendProperty(pE, 1, "Denominators", Me, "Denominators", "")
            pEa.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pEa.Property.Comment = "Sets the possible denominator values."

            pEn = propGrid.AppendSubCategory(pE, 1, "Cardinal Numbers")

            pEa = propGrid.AppendProperty(pEn, 1, "Range High", Me, "RangeHigh", "")
            pEa.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
            pEa.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pEa = propGrid.AppendProperty(pEn, 1, "Range Low", Me, "RangeLow", "")
            pEa.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
            pEa.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Get final properties.
            GetFinalProperties(propGrid)

        End Sub

#End Region

#Region "Public Methods - Construction and Structure"

        ''' <summary>
        ''' Initializes a new instance of <see cref="MixedToImproper" />. 
        ''' </summary>
        Public Sub New()
            ElementName = "Fractions.MixedToImproper"
            Name = "Mixed Numbers and Improper Fractions"
            Instructions.Text = "Convert."
            HasAnswerBank = True
            OkToPrintForLimited = True
        End Sub

        ''' <summary>
        ''' Generates all necessary data and then creates the exercise set.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            ' The order matters. New value sets are needed before their directions are set,
            ' exercises are built from the sets, and the structure is built from the exercises.
            GenerateNewData()
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Updates <see cref="ValueSets">value sets</see> and the exercise set formating 
        ''' by new user specification.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateValueSets()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Create and update the exercise set after the document has been opened.
        ''' </summary>
        ''' <param name="width">The maximum width.</param>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' ValueSets are already filled by ReadElement, so no new data is generated after
            ' opening.
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Refreshes the exercise set data.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Generates <see cref="ValueSets">value sets</see> by  
        ''' creating mixed number fractions and impropers.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            ' The denominators are expanded to a 200-entry random array, which is read with
            ' Utilities.GetRandomCounter200.
            Dim denomArray() As Integer = Utilities.GetRandomIntegerArray(Denominators, 200)

            Dim num As Integer
            Dim den As Integer
            Dim whole As Integer

            Dim low As Integer = RangeLow
            Dim high As Integer = RangeHigh
            low = Utilities.CheckMinValue(low, high)

            ' Calculate mixed number fractions and improper fractions.
            ValueSets.Clear()
            DuplicateCount = 0
            Dim mix As Fraction = Nothing
            Dim duplicate As Boolean
            For index As Integer = 0 To NumberOfExercises - 1
                Dim tries As Integer = 0
                While True
                    ' The whole part lies in low..high inclusive, because Random.Next excludes its
                    ' upper bound.
                    whole = MyRandom.Next(low, high + 1)
                    den = denomArray(Utilities.GetRandomCounter200)
                    ' The numerator lies in 1..den-1, so the fraction part is proper and never
                    ' zero. With den = 4 it is 1, 2 or 3.
                    num = MyRandom.Next(1, den)
                    mix = New Fraction(num, den, whole)
                    ' For index 0 this loop does not run and duplicate keeps its default False, so
                    ' the first set is always accepted. Later sets are compared with every earlier
                    ' one.
                    For i As Integer = 0 To index - 1
                        If mix = CType(ValueSets(i), MixedToImproperValueSet).MixedNumber Then
                            duplicate = True
                            Exit For
                        Else
                            duplicate = False
                        End If
                    Next i
                    If Not duplicate Then
                        ' Add it and get out.
                        Dim mD As New MixedToImproperValueSet()
                        mD.MixedNumber = mix
                        ValueSets.Add(mD)
                        Exit While
                    ElseIf tries = 1000 Then
                        Dim mD As New MixedToImproperValueSet()
                        mD.MixedNumber = mix
                        ValueSets.Add(mD)
                        DuplicateCount += 1
                        Exit While
                    End If
                    tries += 1
                End While
            Next

            ' ShowDuplicates is only ever set to True here, never reset.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Creates the <see cref="MixedToImproperExercise" />'s.
        ''' </summary>
        Public Sub CreateExercises()
            ' Items are rebuilt from ValueSets, and each exercise takes its list position as
            ' ExerciseIndex. EditItem uses that index to update the answer bank.
            Me.Items.Clear()
            For index As Integer = 0 To ValueSets.Count - 1
                Dim mExe As New MixedToImproperExercise(ValueSets(index))
                mExe.CalculateSolution()
                mExe.ExerciseIndex = index
                Me.Items.Add(mExe)
            Next
        End Sub

        ''' <summary>
        ''' Creates the item structure. 
        ''' </summary>
        Private Sub CreateStructure()
            For Each item As Exercise In Me.Items
                item.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Changes the <see cref="ValueSets">value sets</see> dependent on 
        ''' the edit field. 
        ''' </summary>
        Private Sub UpdateValueSets()
            For Each set_ As MixedToImproperValueSet In ValueSets
                Select Case Task
                    Case ConversionType.FractionToDecimal
                        set_.MixedToImproper = True
                    Case ConversionType.DecimalToFraction
                        set_.MixedToImproper = False
                    Case ConversionType.Mixed
                        ' Mixed draws a new direction for each set every time this runs, so each
                        ' update can reshuffle the directions.
                        set_.MixedToImproper = CBool(MyRandom.Next(2))
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Refreshes the exercises.
        ''' </summary>
        Private Sub RefreshStructure()
            ' document
            Dim cFont As Font = Appearance.MyFont
            ' The fraction font is 70% of the main font. A 12 pt font gives 8.4 pt.
            Dim iSize As Single = CSng(cFont.Size * 0.7)
            Dim fracFont As Font = New Font(cFont.FontFamily, iSize, cFont.Style)
            For Each item As MixedToImproperExercise In Me.Items
                item.RefreshStructureFormat(cFont, fracFont, Appearance.MyColor, Appearance.MyKeyColor)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            ' Answer lines.
            SetAnswerLines()
            ' Dimensions are calculated after SetAnswerLines so the shared answer line width is
            ' already set.
            For Each item As MixedToImproperExercise In Me.Items
                item.CalculateDimensions()
            Next
            fracFont.Dispose()
        End Sub

        ''' <summary>
        ''' Sets the position and visibility of the answer line with the widest answer line.
        ''' </summary>
        Private Sub SetAnswerLines()
            ' Get width of widest answer line.
            Dim iWidth As Integer
            Dim exe As Exercise
            Dim alWidth As Integer = 0
            Dim al As Boolean = AnswerLine
            ' Every exercise gets the widest answer label width so the lines align. With no items
            ' the width stays 0.
            For Each exe In Me.Items
                iWidth = exe.AcquireAnswerLabelWidth()
                If iWidth > alWidth Then alWidth = iWidth
            Next
            ' Set line length.
            For Each exe In Me.Items
                exe.AnswerLineWidth = alWidth
                exe.SetAnswerLineVisibility(al)
            Next
        End Sub

        ''' <summary>
        ''' Scrambles the <see cref="ValueSets">value sets</see>. 
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim nV As New TCollection(Of MixedToImproperValueSet)
            Dim nE As New ItemCollection()
            ' Value sets and items are moved with the same permutation, so ValueSets(i) still
            ' pairs with Items(i).
            Dim indexes As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
            For index As Integer = 0 To ValueSets.Count - 1
                nV.Add(CType(ValueSets(indexes(index)).Clone(), MixedToImproperValueSet))
                nE.Add(CType(Me.Items(indexes(index)).Clone(), Exercise))
            Next
            ValueSets.Clear()
            Me.Items.Clear()
            For Each set_ As MixedToImproperValueSet In nV
                ValueSets.Add(CType(set_.Clone(), MixedToImproperValueSet))
            Next
            For Each item As Exercise In nE
                Me.Items.Add(CType(item.Clone(), Exercise))
                ' Point the copy back at its reordered value set, so updates through ValueSets reach it.
                CType(Me.Items(Me.Items.Count - 1), MixedToImproperExercise).ValueSet = ValueSets(Me.Items.Count - 1)
            Next
        End Sub

#End Region

#Region "Public Methods - Write Xml"

        ''' <summary>
        ''' Stores the data. 
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter.</param>
        ''' <returns>The XmlTextWriter.</returns>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            ' ReadElement finds ValueSets by a descendant search, so its place after the base
            ' content is not tied to reading order.
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each v As MixedToImproperValueSet In ValueSets
                writer = v.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Stores the user entered options.
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter.</param>
        ''' <returns>XmlTextWriter.</returns>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

#End Region

#Region "Public Methods - Read Xml"

        ''' <summary>
        ''' Reads the exercise set data. 
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator.</param>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            Dim xiter As XPathNodeIterator = Nothing
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            ' Only the first ValueSets element is used. Sets read from it are appended, and
            ' ValueSets is not cleared here.
            Dim valueSetsList As XPathNodeIterator = iterator.Current.SelectDescendants( _
                "ValueSets", "http://www.zallalor.com", True)
            valueSetsList.MoveNext()
            valueSetsList = valueSetsList.Current.SelectChildren(XPathNodeType.Element)
            If valueSetsList.Count > 0 Then
                While valueSetsList.MoveNext()
                    Dim mVS As New MixedToImproperValueSet()
                    xiter = valueSetsList.Current.SelectChildren(XPathNodeType.Element)
                    mVS.ReadXml(xiter)
                    ValueSets.Add(mVS)
                End While
            End If
        End Sub

        ''' <summary>
        ''' Reads the user entered options.
        ''' </summary>
        ''' <param name="iterator">XPathNodeIterator.</param>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

#End Region

#Region "Public Methods - Edit"

        ''' <summary>
        ''' Launches the item's editor in order to edit the item.
        ''' </summary>
        ''' <param name="Item">The <see cref="Item" />.</param>
        ''' <returns>True if the item is successfully edited, False otherwise.</returns>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim ex As MixedToImproperExercise = TryCast(item, MixedToImproperExercise)
                If Not ex Is Nothing Then
                    If ex.Edit() Then
                        ' The answer bank entry at the exercise's position is replaced with the
                        ' edited solution.
                        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

#End Region

#Region "Public Methods - Clone"

        ''' <summary>
        ''' Creates a new instance as a copy of this instance.
        ''' </summary>
        ''' <returns>A new instance.</returns>
        Public Overrides Function Clone() As Object
            Dim m As MixedToImproper = CType(Me.MemberwiseClone(), MixedToImproper)
            ' MemberwiseClone alone would share the value-set collection, so the copy gets its
            ' own.
            m._valueSets = CType(ValueSets.Clone(), TCollection(Of MixedToImproperValueSet))
            m = CType(MyBase.Clone(m), MixedToImproper)
            Return m
        End Function

#End Region

    End Class

End Namespace
