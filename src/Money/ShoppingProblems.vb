' Builds a configurable set of shopping word problems, in which shoppers buy priced items and the
' answer depends on sales tax, a discount and rounded unit prices. The catalogs of problem kinds,
' shopping items, shopper names and text templates are filled at construction from the paths in
' the application settings, falling back to built-in defaults, and are edited through dialog
' editors opened from grid rows. ExerciseSetGenerate copies the active catalog entries, draws one
' value set per exercise while avoiding duplicate answers, and then builds the price-list
' reference, the exercises and their layout, in that order. The set is saved to XML with its value
' sets and active items, so SetupAfterOpen can rebuild the exercises without drawing new numbers.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports Microsoft.VisualBasic
Imports ZallaLor.MathResourceStudio5.WordProblems
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.DocData
Imports System.Math
Imports ZallaLor.MathResourceStudio5.ReferenceLists
Imports VisualHint.SmartPropertyGrid

Namespace Money

    Public Class ShoppingProblems
        Inherits ExerciseSet


#Region " Declarations "

        ''' <summary>
        ''' Each source list here (_problems, _shoppingItems, _problemNames, _problemTemplates) is
        ''' the full editable catalog. The matching _active list holds clones of its active entries
        ''' and is rebuilt before each generation. _valueSets holds one generated record per
        ''' exercise, in exercise order.
        ''' </summary>
        Private _valueSets As New TCollection(Of ShoppingProblemsValueSet)
        Private _problems As New TCollection(Of ShoppingProblem)
        Private _activeProblems As New TCollection(Of ShoppingProblem)
        Private _shoppingItems As New TCollection(Of ShoppingItem)
        Private _activeShoppingItems As New TCollection(Of ShoppingItem)
        Private _exercisesPerRow As String = "Auto"
        Private _editShoppingItems As String = String.Empty
        ''' <summary>
        ''' With the default range, each problem has one to three different items and one of each
        ''' item. GenerateNewData passes these bounds to GetShoppingItems.
        ''' </summary>
        Private _numberOfShoppingItemsHigh As Integer = 3
        Private _numberOfShoppingItemsLow As Integer = 1
        Private _itemQuantityHigh As Integer = 1
        Private _itemQuantityLow As Integer = 1
        Private _problemNames As New TCollection(Of ProblemName)
        Private _activeNames As New TCollection(Of ProblemName)
        Private _editNames As String = String.Empty
        ''' <summary>
        ''' Kept as one of the strings listed on RoundPrices. GetActiveElements hands it as text to
        ''' SetUnitPrice for each active item.
        ''' </summary>
        Private _roundPrices As String = "0.10"
        ''' <summary>
        ''' Both are percentages, so 5 means 5 percent. GetProperties limits them to 1 through 99,
        ''' and GenerateNewData turns a zero into 1.
        ''' </summary>
        Private _salesTaxRate As Decimal = 5
        Private _discount As Decimal = 10
        Private _selectProblems As String = String.Empty
        Private _problemTemplates As New TCollection(Of ShoppingProblemTemplate)
        Private _templateEditor As String = String.Empty
        ''' <summary>
        ''' The row id of the templates editor button. EditElement1 to 3 are taken, so its clicks
        ''' reach EditItem(propertyId).
        ''' </summary>
        Private Const ButtonEditTemplates As Integer = 11

#End Region

#Region " Properties "

        Public ReadOnly Property ValueSets() As TCollection(Of ShoppingProblemsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        Public ReadOnly Property Problems() As TCollection(Of ShoppingProblem)
            Get
                Return _problems
            End Get
        End Property

        Public ReadOnly Property ActiveProblems() As TCollection(Of ShoppingProblem)
            Get
                Return _activeProblems
            End Get
        End Property

        ''' <summary>
        ''' The templates from the templates editor; the active ones are drawn with the active
        ''' problems.
        ''' </summary>
        Public ReadOnly Property ProblemTemplates() As TCollection(Of ShoppingProblemTemplate)
            Get
                Return _problemTemplates
            End Get
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property TemplateEditor() As String
            Get
                Return _templateEditor
            End Get
            Set(ByVal value As String)
                ' As with EditShoppingItems, the row only hosts the edit button.
                value = String.Empty
                _templateEditor = value
            End Set
        End Property

        Public ReadOnly Property ShoppingItems() As TCollection(Of ShoppingItem)
            Get
                Return _shoppingItems
            End Get
        End Property

        Public ReadOnly Property ActiveShoppingItems() As TCollection(Of ShoppingItem)
            Get
                Return _activeShoppingItems
            End Get
        End Property

        <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRowLimited2))> _
      Public Overrides Property ExercisesPerRow() As String
            Get
                Return _exercisesPerRow
            End Get
            Set(ByVal value As String)
                _exercisesPerRow = value
            End Set
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditShoppingItems() As String
            Get
                Return _editShoppingItems
            End Get
            Set(ByVal value As String)
                ' The typed text is thrown away, so the row always shows an empty value. It only
                ' serves to host the edit button that opens the shopping items editor.
                value = String.Empty
                _editShoppingItems = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing in the setters checks Low against High. GenerateNewData reconciles the two with
        ''' CheckMinValue before any random draw.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 5)> _
      Public Property NumberOfShoppingItemsHigh() As Integer
            Get
                Return _numberOfShoppingItemsHigh
            End Get
            Set(ByVal value As Integer)
                _numberOfShoppingItemsHigh = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 5)> _
    Public Property NumberOfShoppingItemsLow() As Integer
            Get
                Return _numberOfShoppingItemsLow
            End Get
            Set(ByVal value As Integer)
                _numberOfShoppingItemsLow = value
            End Set
        End Property

        ''' <summary>
        ''' The quantity range applies to every item chosen for a problem, including items chosen
        ''' for a template's tags.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 6)> _
    Public Property ItemQuantityHigh() As Integer
            Get
                Return _itemQuantityHigh
            End Get
            Set(ByVal value As Integer)
                _itemQuantityHigh = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 6)> _
        Public Property ItemQuantityLow() As Integer
            Get
                Return _itemQuantityLow
            End Get
            Set(ByVal value As Integer)
                _itemQuantityLow = value
            End Set
        End Property

        Public ReadOnly Property ProblemNames() As TCollection(Of ProblemName)
            Get
                Return _problemNames
            End Get
        End Property

        Public ReadOnly Property ActiveNames() As TCollection(Of ProblemName)
            Get
                Return _activeNames
            End Get
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditNames() As String
            Get
                Return _editNames
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _editNames = value
            End Set
        End Property

        ''' <summary>
        ''' These six strings are the only choices. GetProperties makes the row tall enough for one
        ''' radio button per choice.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("0.01", "0.05", "0.10", "0.25", "0.50", "1.00")> _
      Public Property RoundPrices() As String
            Get
                Return _roundPrices
            End Get
            Set(ByVal value As String)
                _roundPrices = value
            End Set
        End Property

        <Browsable(True)> _
        Public Property SalesTaxRate() As Decimal
            Get
                Return _salesTaxRate
            End Get
            Set(ByVal value As Decimal)
                _salesTaxRate = value
            End Set
        End Property

        <Browsable(True)> _
        Public Property Discount() As Decimal
            Get
                Return _discount
            End Get
            Set(ByVal value As Decimal)
                _discount = value
            End Set
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property SelectProblems() As String
            Get
                Return _selectProblems
            End Get
            Set(ByVal value As String)
                ' As with the other editor rows, the value is always cleared; only the button on
                ' the row is used.
                value = String.Empty
                _selectProblems = value
            End Set
        End Property

#End Region

#Region " Methods and Functions "

        ''' <summary>
        ''' Adds this set's rows to the grid between GetInitialProperties and GetFinalProperties.
        ''' The second argument of each AppendProperty call is the row id, and button clicks are
        ''' routed back to this set by that id. Rows that change the drawn numbers carry the
        ''' ExerciseSetGenerate tag, while the editor buttons and the answer-line checkbox carry
        ''' DocumentRefresh.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim initial As PropertyEnumerator = Nothing
            Dim final As PropertyEnumerator = Nothing
            Dim prop As PropertyEnumerator = Nothing
            initial = GetInitialProperties(propGrid)

            ' The bound AnswerLine value is later applied to each exercise by SetAnswerLines.
            prop = propGrid.AppendProperty(initial, 2, _
                                           "Answer Lines", Me, "AnswerLine", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New PropertyCheckboxLook
            prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

            prop = propGrid.AppendProperty(initial, 12, _
                                           "Select Problems", Me, "SelectProblems", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "Opens the problems selector."

            ' Uses the shared constant, so EditItem(propertyId) can recognise this button's clicks
            ' by the same id.
            prop = propGrid.AppendProperty(initial, ButtonEditTemplates, _
                                           "Edit Problem Templates", Me, "TemplateEditor", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "Opens the problem templates editor."

            prop = propGrid.AppendProperty(initial, 3, _
                       "Round Prices To", Me, "RoundPrices", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            ' The multiplier is the count of displayed values, six for RoundPrices, so each radio
            ' button gets its own line.
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Comment = "Rounds prices to the nearest selected value."
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            ' The range text is formatted in the current culture to match what the user types.
            ' With a period as the decimal separator, it reads "1.0 to 99.0".
            Dim lowValue As String = (1.0).ToString("N1", Globalization.CultureInfo.CurrentCulture)
            Dim ITo As String = " to "
            Dim highValue As String = (99.0).ToString("N1", Globalization.CultureInfo.CurrentCulture)
            Dim salesSpec As String = lowValue & ITo & highValue

            prop = propGrid.AppendProperty(initial, 1, _
                                           "Sales Tax", Me, "SalesTaxRate", "")
            ' The grid rejects values outside 1 to 99 before they reach SalesTaxRate. The Discount
            ' row below uses the same limits and the same range text.
            prop.Property.Value.Validator = New PropertyValidatorMinMax(1D, 99D)
            prop.Property.Comment = "Sets the sales tax rate as a percent. Valid values: " & salesSpec
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendProperty(initial, 1, _
                                           "Discount", Me, "Discount", "")
            prop.Property.Value.Validator = New PropertyValidatorMinMax(1D, 99D)
            prop.Property.Comment = "Sets the discount as a percent. Valid values: " & salesSpec
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendProperty(initial, 13, _
                               "Edit Shopping Items", Me, "EditShoppingItems", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "Opens the shopping items editor to add or edit shopping items."

            prop = propGrid.AppendProperty(initial, 14, _
                                               "Edit Problem Names", Me, "EditNames", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "Opens the names editor to add or edit the problem names."

            final = Nothing
            ' Each subcategory groups a High and a Low row. The rows are appended under the
            ' subcategory, which is why final is used here instead of prop.
            prop = propGrid.AppendSubCategory(initial, 1, "Number of Items")
            final = propGrid.AppendProperty(prop, 1, _
                                           "High", Me, "NumberOfShoppingItemsHigh", "")
            final.Property.Comment = "Sets the upper range of the number of items in each problem. Valid values: 1 to 5"
            final.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            final = propGrid.AppendProperty(prop, 1, _
                                           "Low", Me, "NumberOfShoppingItemsLow", "")
            final.Property.Comment = "Sets the low range of the number of items in each problem. Valid values: 1 to 5"
            final.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendSubCategory(initial, 1, "Item Quantity")
            final = propGrid.AppendProperty(prop, 1, _
                                           "High", Me, "ItemQuantityHigh", "")
            final.Property.Comment = "Sets the upper range of the quantity of each item. Valid values: 1 to 6"
            final.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            final = propGrid.AppendProperty(prop, 1, _
                     "Low", Me, "ItemQuantityLow", "")
            final.Property.Comment = "Sets the lower range of the quantity of each item. Valid values: 1 to 6"
            final.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Runs after every row specific to this set, so the rows added by GetFinalProperties
            ' come last in the grid.
            GetFinalProperties(propGrid)

        End Sub

        Public Sub New()

            ' ElementName is also the XML element name that WriteElement writes for this set.
            ElementName = "Money.ShoppingProblems"
            Name = "Shopping Problems"
            Instructions.Text = "Solve."
            HasAnswerBank = True
            HasReferenceList = True

            ' The catalogs load before any generation. Each loader replaces its collection with
            ' defaults when its file cannot be used.
            LoadShoppingProblems()

            LoadShoppingItems()

            LoadTemplates()

            ' LoadNames may return Nothing, and then the default names are used. An empty result
            ' is kept as it is.
            _problemNames = WordProblems.ProblemUtilities.LoadNames( _
                            FormWorkspace.AppSettings.ProblemNamesFilePath)
            If _problemNames Is Nothing Then
                _problemNames = WordProblems.ProblemUtilities.GetDefaultNames()
            End If

        End Sub

        Private Sub LoadShoppingProblems()

            ' Creates fourteen problem kinds numbered 1000 through 1013. Each kind's Value comes
            ' from its number, so the numbering must match ShoppingUtilities.GetProblemValue.
            Dim index As Integer = 1000
            Dim i As Integer

            For i = 0 To 13

                Dim problem As New ShoppingProblem

                problem.Index = index

                problem.Value = ShoppingUtilities.GetProblemValue(index)

                ' Only the first six kinds, 1000 through 1005, start out selected.
                If i < 6 Then
                    problem.Active = True
                End If

                Problems.Add(problem)

                index += 1

            Next

        End Sub

        Private Sub LoadShoppingItems()

            ' An empty result from VerifyFilePath means the configured path cannot be used. The
            ' default items are then loaded, and nothing is read from disk.
            Dim fileSpec As String = FileUtilities.VerifyFilePath( _
                            FormWorkspace.AppSettings.ShoppingItemsFilePath)
            If fileSpec = String.Empty Then
                _shoppingItems = ShoppingUtilities.GetDefaultShoppingItems()
                Exit Sub
            End If

            Dim document As New Xml.XmlDocument
            document = XmlUtilities.GetNewXmlDocumentForRead(fileSpec)
            If document Is Nothing Then
                _shoppingItems = ShoppingUtilities.GetDefaultShoppingItems()
                Exit Sub
            End If

            Dim navigator As Xml.XPath.XPathNavigator = document.CreateNavigator
            If Not XmlUtilities.DataFileTypeIsMatch(navigator, "ShoppingItemCollection") Then
                _shoppingItems = ShoppingUtilities.GetDefaultShoppingItems()
                Exit Sub
            End If

            ' Only the first ShoppingItems element in the file is read. Each of its element
            ' children becomes one item through ShoppingItem.ReadXml.
            Dim iterator As Xml.XPath.XPathNodeIterator = _
               navigator.SelectDescendants("ShoppingItems", "http://www.zallalor.com", True)

            iterator.MoveNext()

            iterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If iterator.Count > 0 Then
                While iterator.MoveNext
                    Dim shopItem As New ShoppingItem

                    shopItem.ReadXml(iterator)

                    ShoppingItems.Add(shopItem)

                    iterator.Current.MoveToParent()
                End While
            End If

            ' A file that parses but holds no items also falls back to the defaults, so the
            ' catalog is never left empty by a load.
            If ShoppingItems.Count = 0 Then
                _shoppingItems = ShoppingUtilities.GetDefaultShoppingItems()
            End If

        End Sub

        Private Sub LoadTemplates()

            ' As in Wages: a missing path, an unreadable file, a file of another type, or a file
            ' with no templates all fall back to the default templates.
            Dim filePath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.TemplatesShoppingFilePath)
            If filePath = String.Empty Then
                _problemTemplates = ShoppingUtilities.GetDefaultTemplates()
                Exit Sub
            End If

            Dim document As Xml.XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(filePath)
            If document Is Nothing Then
                _problemTemplates = ShoppingUtilities.GetDefaultTemplates()
                ' Clearing the saved path means later loads skip the bad file. LoadShoppingItems
                ' leaves its own path setting unchanged in the same cases.
                FormWorkspace.AppSettings.TemplatesShoppingFilePath = String.Empty
                Exit Sub
            End If

            Dim navigator As Xml.XPath.XPathNavigator = document.CreateNavigator
            If Not XmlUtilities.DataFileTypeIsMatch(navigator, "ShoppingProblemTemplates") Then
                _problemTemplates = ShoppingUtilities.GetDefaultTemplates()
                FormWorkspace.AppSettings.TemplatesShoppingFilePath = String.Empty
                Exit Sub
            End If

            Dim iterator As Xml.XPath.XPathNodeIterator = _
               navigator.SelectDescendants("Templates", "http://www.zallalor.com", True)
            iterator.MoveNext()
            iterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            ' Attributes by name, as ShoppingTemplateEditor.SaveCollection writes them.
            Dim isActive As Boolean
            Dim solveFor As Integer
            While iterator.MoveNext
                Dim template As New ShoppingProblemTemplate
                ' A missing or malformed active or solveFor attribute leaves that template
                ' property at its default value instead of failing the load. A missing text
                ' attribute yields an empty template text.
                If Boolean.TryParse(iterator.Current.GetAttribute("active", String.Empty), isActive) Then template.Active = isActive
                If Integer.TryParse(iterator.Current.GetAttribute("solveFor", String.Empty), solveFor) Then template.SolveFor = solveFor
                template.Text = iterator.Current.GetAttribute("text", String.Empty)
                ProblemTemplates.Add(template)
            End While

            If ProblemTemplates.Count = 0 Then
                _problemTemplates = ShoppingUtilities.GetDefaultTemplates()
            End If

        End Sub

        Public Overrides Sub ExerciseSetGenerate()

            ' The order matters here. The active lists must exist before GenerateNewData draws
            ' from them. The reference list is built from ActiveShoppingItems. The exercises wrap
            ' ValueSets, and their structure can only be built once the exercises exist.
            GetActiveElements()
            GenerateNewData()
            CreateReferenceList()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()

        End Sub

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

            ' Value sets and active shopping items already came from the file through ReadElement,
            ' so no new data is drawn here. RefreshStructure then applies the saved fonts and
            ' colours.
            GetActiveElementsAfterOpen()
            CreateReferenceList()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)

        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()

            RefreshStructure()

        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        Private Sub GetActiveElements()

            ' Active entries are cloned, so edits to a catalog after generation do not change the
            ' items behind exercises already drawn.
            ActiveProblems.Clear()
            For Each problem As ShoppingProblem In Problems
                If problem.Active Then
                    ActiveProblems.Add(CType(problem.Clone, ShoppingProblem))
                End If
            Next

            ActiveShoppingItems.Clear()
            For Each shopItem As ShoppingItem In ShoppingItems
                If shopItem.Active Then
                    ' The rounded price is set on the catalog item before cloning, so both the
                    ' catalog entry and its active copy carry it.
                    shopItem.SetUnitPrice(RoundPrices)
                    ActiveShoppingItems.Add(CType(shopItem.Clone, ShoppingItem))
                End If
            Next

            ActiveNames.Clear()
            For Each nameItem As ProblemName In ProblemNames
                If nameItem.Active Then
                    ' Pronouns are filled in on the catalog name first, so the clone carries them
                    ' into each value set.
                    nameItem.SetPronouns()
                    ActiveNames.Add(CType(nameItem.Clone, ProblemName))
                End If
            Next

        End Sub
        ''' <summary>
        ''' Differs from GetActiveElements only by leaving ActiveShoppingItems alone, because after
        ''' opening that list holds the items saved with the document.
        ''' </summary>
        Private Sub GetActiveElementsAfterOpen()

            ActiveProblems.Clear()
            For Each problem As ShoppingProblem In Problems
                If problem.Active Then
                    ActiveProblems.Add(CType(problem.Clone, ShoppingProblem))
                End If
            Next

            ActiveNames.Clear()
            For Each nameItem As ProblemName In ProblemNames
                If nameItem.Active Then
                    nameItem.SetPronouns()
                    ActiveNames.Add(CType(nameItem.Clone, ProblemName))
                End If
            Next

        End Sub

        Public Overrides Sub GenerateNewData()
            Dim itemLastName As Integer
            Dim j As Integer
            Dim valueSet As ShoppingProblemsValueSet = Nothing
            Dim quantityHigh As Integer
            Dim quantityLow As Integer
            Dim itemsHigh As Integer
            Dim itemsLow As Integer
            Dim salesTax As Decimal
            Dim discountRate As Decimal
            Dim nameIndexArray As ArrayList
            Dim i As Integer
            Dim rand As Integer
            Dim counter As Integer
            Dim selectedItems As TCollection(Of ShoppingItem) = Nothing

            itemsLow = NumberOfShoppingItemsLow
            itemsHigh = NumberOfShoppingItemsHigh

            quantityLow = ItemQuantityLow
            quantityHigh = ItemQuantityHigh

            salesTax = SalesTaxRate
            ' A zero rate is raised to 1, so every value set has a nonzero tax rate. The discount
            ' below follows the same rule.
            If salesTax = 0 Then salesTax = 1

            discountRate = Discount
            If discountRate = 0 Then discountRate = 1

            '  Make sure that the low value is less than the high value
            '  before we attempt to get a random number.

            itemsLow = Utilities.CheckMinValue(itemsLow, itemsHigh)
            quantityLow = Utilities.CheckMinValue(quantityLow, quantityHigh)

            ' The active templates are drawn with the active problems.
            Dim activeTemplates As New TCollection(Of ShoppingProblemTemplate)
            ' Templates are only gathered here and are not kept on the set. Their count extends
            ' the range of the random draw below.
            For Each template As ShoppingProblemTemplate In ProblemTemplates
                If template.Active Then activeTemplates.Add(CType(template.Clone, ShoppingProblemTemplate))
            Next

            ' With no problem or template selected, the first entry of Problems is used, so the
            ' random draw below never indexes an empty list.
            If ActiveProblems.Count = 0 AndAlso activeTemplates.Count = 0 Then ActiveProblems.Add(CType(Problems(0).Clone, ShoppingProblem))

            If ActiveNames.Count = 0 Then
                Dim defaultName As New ProblemName
                defaultName.Name = "Default Shopper"
                defaultName.Gender = "male"
                defaultName.Active = True
                defaultName.ObjectivePronoun = "him"
                defaultName.SubjectivePronoun = "he"
                defaultName.PossessivePronoun = "his"
                ActiveNames.Add(defaultName)

            End If

            ValueSets.Clear()
            ' ValueSets is cleared first, so IsDuplicate compares only against sets drawn in this
            ' run.
            DuplicateCount = 0

            selectedItems = Nothing

            '  Create an array of random index that can be used to select a 
            '  random name for a new problem.

            nameIndexArray = Utilities.GetRandomIndexArray(ActiveNames.Count, NumberOfExercises)

            ' nameIndexArray holds one random index into ActiveNames per exercise. The index j
            ' moves through it only when a drawn kind takes its name from this array, so the names
            ' are used in the order drawn.
            For i = 0 To NumberOfExercises - 1

                counter = 0

                Do
                    valueSet = New ShoppingProblemsValueSet

                    ' One draw covers problems and templates together. With 6 active problems and
                    ' 2 active templates, rand lies in 0 to 7: values 0 to 5 pick a problem kind,
                    ' 6 picks template 0 and 7 picks template 1.
                    rand = Utilities.GetRandomInteger(0, ActiveProblems.Count + activeTemplates.Count)

                    If rand < ActiveProblems.Count Then
                        valueSet.ProblemIndex = ActiveProblems(rand).Index
                    Else
                        ' A template keeps kind 1000, which takes no name from the index below;
                        ' its shopper is drawn here.
                        valueSet.ProblemTemplate = activeTemplates(rand - ActiveProblems.Count).Text
                        valueSet.SolveFor = activeTemplates(rand - ActiveProblems.Count).SolveFor
                        valueSet.ProblemName = CType(ActiveNames(Utilities.GetRandomInteger(0, ActiveNames.Count)).Clone, ProblemName)
                    End If

                    ' Kinds 1000, 1005, 1008 and 1011 take no name from nameIndexArray. For a
                    ' built-in kind of these four, no shopper name is set. A template already has
                    ' its shopper from the branch above.
                    Select Case valueSet.ProblemIndex

                        Case 1000, 1005, 1008, 1011

                        Case Else

                            ' The same j is used on every retry for this exercise, so a rejected
                            ' duplicate draw does not use up a name.
                            itemLastName = CInt(nameIndexArray(j))

                            valueSet.ProblemName = CType(ActiveNames(itemLastName).Clone, ProblemName)
                    End Select

                    valueSet.SalesTaxRate = salesTax
                    valueSet.DiscountRate = discountRate

                    If valueSet.ProblemTemplate = String.Empty Then
                        ' Plain problems take a random count of items between the low and high
                        ' settings. A template with three <si> tags asks for exactly three, fewer
                        ' only when fewer items are active.
                        selectedItems = GetShoppingItems(itemsLow, itemsHigh, quantityLow, quantityHigh)
                    Else
                        ' A template takes one item for each of its <si> tags.
                        Dim tags As Integer = System.Text.RegularExpressions.Regex.Matches(valueSet.ProblemTemplate, "<si>").Count
                        selectedItems = GetShoppingItems(tags, tags, quantityLow, quantityHigh)
                    End If

                    ' An empty selection, for example when no shopping item is active, leaves the
                    ' value set without items. The solution is still calculated.
                    If selectedItems IsNot Nothing AndAlso selectedItems.Count <> 0 Then
                        valueSet.AddItems(selectedItems)
                    End If

                    ' The solution must exist before IsDuplicate, because the comparison includes
                    ' ProblemSolution.
                    valueSet.CalculateSolution()

                    If Not IsDuplicate(valueSet) Then
                        ValueSets.Add(valueSet)
                        Exit Do
                    Else
                        ' After 1000 rejected retries the duplicate is kept anyway and counted.
                        ' counter then passes 1000 and the loop ends. So each exercise makes at
                        ' most 1001 attempts and always adds one value set.
                        If counter = 1000 Then
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If

                    counter += 1

                Loop Until counter > 1000

                ' j advances only after an exercise of a kind that used nameIndexArray, matching
                ' the Case list above.
                Select Case valueSet.ProblemIndex

                    Case 1000, 1005, 1008, 1011
                        Continue For

                End Select

                j += 1

            Next

            ' The flag is only ever set here, never cleared, when at least one exercise had to
            ' keep a duplicate.
            If DuplicateCount > 0 Then ShowDuplicates = True

        End Sub

        Private Function GetShoppingItems(ByVal lowItems As Integer, ByVal highItems As Integer, _
                                     ByVal lowQuantity As Integer, ByVal highQuantity As Integer) _
                                      As TCollection(Of ShoppingItem)
            Dim rand As Integer
            Dim selectedItems As New TCollection(Of ShoppingItem)
            ' The upper bound is passed as high + 1, the same exclusive-upper form as the draws
            ' above. With lowItems 1 and highItems 3, itemCount is 1, 2 or 3.
            Dim itemCount As Integer = Utilities.GetRandomInteger(lowItems, highItems + 1)
            ' A scrambled list of all item positions. Taking its first itemCount entries gives
            ' distinct items, so no item repeats within one problem.
            Dim indices As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ActiveShoppingItems.Count)

            ' Caps the count at the number of active items. A draw of 3 with only 2 active items
            ' yields 2 items.
            If itemCount > ActiveShoppingItems.Count Then
                itemCount = ActiveShoppingItems.Count
            End If

            For i As Integer = 0 To itemCount - 1

                Dim shopItem As New ShoppingItem

                shopItem = CType(ActiveShoppingItems(indices(i)).Clone, ShoppingItem)

                ' Each chosen item gets its own quantity. With the default range of 1 to 1, every
                ' quantity is 1.
                rand = Utilities.GetRandomInteger(lowQuantity, highQuantity + 1)

                shopItem.SetQuantity(rand)

                selectedItems.Add(shopItem)

            Next

            Return selectedItems

        End Function

        ''' <summary>
        ''' Two sets match only when the problem type, the template and the solution are equal;
        ''' different items or names with the same answer still count as a duplicate.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As ShoppingProblemsValueSet) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1
                If ValueSets(i).ProblemIndex = valueSet.ProblemIndex And _
                   ValueSets(i).ProblemTemplate = valueSet.ProblemTemplate And _
                   ValueSets(i).ProblemSolution = valueSet.ProblemSolution Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Sub CreateReferenceList()

            ' The price list shows every active item, not only those used by the drawn problems.
            ' It replaces any earlier reference list.
            Dim refList As New ShoppingPricelist(ActiveShoppingItems)
            refList.CreateStructure()
            ReferenceList = refList

        End Sub

        Public Sub CreateExercises()

            ' One exercise per value set, in the same order. ExerciseIndex records the position,
            ' which EditItem later uses to update the matching answer-bank entry.
            Me.Items.Clear()

            For i As Integer = 0 To ValueSets.Count - 1

                Dim problemExercise As New ShoppingProblemsExercise(ValueSets(i))
                problemExercise.ExerciseIndex = i
                Me.Items.Add(problemExercise)

            Next

        End Sub

        Public Sub CreateStructure()

            ' Every item of this set is cast to ShoppingProblemsExercise here and in the layout
            ' loops below, since CreateExercises is the only place that fills Items.
            For Each problemExercise As ShoppingProblemsExercise In Me.Items
                problemExercise.CreateStructure()
            Next

        End Sub

        Public Sub RefreshStructure()

            ' All fonts, colours and numbers are applied before any dimensions are calculated, so
            ' the sizes are measured from the final formatting.
            For Each problemExercise As ShoppingProblemsExercise In Me.Items
                problemExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                problemExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each problemExercise As ShoppingProblemsExercise In Me.Items
                problemExercise.CalculateDimensions()
            Next


        End Sub

        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)

            ' The price list spans every item column, so a 300-unit column over 2 columns gives a
            ' list width of 600.
            Dim shoppingPricelist As ShoppingPricelist = CType(ReferenceList, ShoppingPricelist)
            shoppingPricelist.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, columnWidth * numberOfItemColumns)
            shoppingPricelist.CalculateDimensions()

            Dim longestAnswerLineWidth As Integer
            Dim width As Integer

            For Each problemExercise As ShoppingProblemsExercise In Me.Items
                If problemExercise.AcquireAnswerLabelWidth > longestAnswerLineWidth Then
                    longestAnswerLineWidth = problemExercise.AcquireAnswerLabelWidth
                End If
            Next

            If numberOfItemColumns > 1 Then
                ' Leaves room for the widest answer label plus margins. With columnWidth 300 and a
                ' longest label of 60, the text width is 228 for several columns and 236 for one.
                width = columnWidth - longestAnswerLineWidth - 4 - 8
            Else
                width = columnWidth - longestAnswerLineWidth - 4
            End If

            For Each problemExercise As ShoppingProblemsExercise In Me.Items
                problemExercise.ReCalculateDimensions(width)
            Next

            ' Runs last, after ReCalculateDimensions, so the answer lines use the label widths of
            ' the final layout.
            SetAnswerLines()

        End Sub

        Public Sub SetAnswerLines()

            Dim size As Integer
            Dim longestAnswerLineWidth As Integer

            ' Get the maximum width of the answer lines.

            For Each problemExercise As ShoppingProblemsExercise In Me.Items
                ' Every exercise gets the widest label width, so the answer lines are the same
                ' length and line up. Labels of 40, 55 and 48 give all three exercises a width of
                ' 55.
                size = problemExercise.AcquireAnswerLabelWidth
                If size > longestAnswerLineWidth Then
                    longestAnswerLineWidth = size
                End If
            Next

            For Each problemExercise As ShoppingProblemsExercise In Me.Items
                problemExercise.AnswerLineWidth = longestAnswerLineWidth
                ' Visibility follows the Answer Lines checkbox. The width is set even when the
                ' lines are hidden.
                problemExercise.SetAnswerLineVisibility(AnswerLine)
            Next

        End Sub

        Public Overrides Sub Shuffle()

            Dim indexArray As TCollection(Of Integer)
            Dim newValueSets As New TCollection(Of ShoppingProblemsValueSet)
            Dim newExercises As New ItemCollection
            Dim i As Integer

            ' A single scrambled index list reorders value sets and exercises together, so each
            ' exercise stays paired with its value set at the same position.
            indexArray = Utilities.GetScrambledIntegers(ValueSets.Count)

            For i = 0 To ValueSets.Count - 1
                newValueSets.Add(CType(ValueSets(indexArray(i)).Clone, ShoppingProblemsValueSet))
                newExercises.Add(CType(Me.Items(indexArray(i)).Clone, Exercise))
            Next

            ' Both lists are cleared only after the new order is fully built from clones, so
            ' reading from the old lists is never affected by the clearing.
            ValueSets.Clear()
            Me.Items.Clear()

            For Each valueSet As ShoppingProblemsValueSet In newValueSets
                ValueSets.Add(CType(valueSet.Clone, ShoppingProblemsValueSet))
            Next

            For Each shuffledExercise As Exercise In newExercises
                Me.Items.Add(CType(shuffledExercise.Clone, Exercise))
            Next

        End Sub

        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' The sections are written in the order ValueSets, Problems, ShoppingItems and
            ' ProblemNames. ReadElement finds each one by element name in the same namespace.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As ShoppingProblemsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteStartElement("Problems", "http://www.zallalor.com")
            For Each problem As ShoppingProblem In Problems
                writer = problem.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteStartElement("ShoppingItems", "http://www.zallalor.com")
            ' Only the active items are saved, which lets the reference list and the exercises be
            ' rebuilt after opening without the item catalog.
            For Each shopItem As ShoppingItem In ActiveShoppingItems
                writer = shopItem.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteStartElement("ProblemNames", "http://www.zallalor.com")
            For Each nameItem As ProblemName In ProblemNames
                writer = nameItem.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer

        End Function

        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' Options carry only the settings and the problem-kind selection. No drawn data, items
            ' or names are written, unlike WriteElement.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            writer.WriteStartElement("Problems", "http://www.zallalor.com")
            For Each problem As ShoppingProblem In Problems
                writer = problem.WriteXml(writer)
            Next
            writer.WriteEndElement()

            Return writer

        End Function

        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            ' A Nothing iterator leaves the set unchanged. Each section below is read only when
            ' its element exists and has element children.
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            Dim iterator2 As Xml.XPath.XPathNodeIterator

            Dim iterator3 As Xml.XPath.XPathNodeIterator = _
               iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

            If iterator3.Count > 0 Then
                iterator3.MoveNext()

                iterator3 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If iterator3.Count > 0 Then
                    While iterator3.MoveNext
                        Dim valueSet As New ShoppingProblemsValueSet

                        iterator2 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                        valueSet.ReadXml(iterator2)

                        ValueSets.Add(valueSet)
                    End While
                End If
            End If

            Dim problem As ShoppingProblem

            ' Problems is cleared before reading, so the saved kinds replace the defaults built by
            ' the constructor.
            Problems.Clear()

            iterator3 = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)

            If iterator3.Count > 0 Then
                iterator3.MoveNext()

                iterator3 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If iterator3.Count > 0 Then

                    While iterator3.MoveNext

                        problem = New ShoppingProblem

                        iterator2 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                        problem.ReadXml(iterator2)

                        ' Value is not taken from the file but recomputed from Index, the same way
                        ' LoadShoppingProblems sets it.
                        problem.Value = ShoppingUtilities.GetProblemValue(problem.Index)

                        Problems.Add(problem)

                    End While

                End If

            End If

            Dim shopItem As ShoppingItem

            ' The saved items go straight into ActiveShoppingItems, which
            ' GetActiveElementsAfterOpen leaves alone and CreateReferenceList reads.
            ActiveShoppingItems.Clear()

            iterator3 = iterator.Current.SelectDescendants("ShoppingItems", "http://www.zallalor.com", True)

            If iterator3.Count > 0 Then
                iterator3.MoveNext()

                iterator3 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If iterator3.Count > 0 Then

                    While iterator3.MoveNext

                        shopItem = New ShoppingItem

                        iterator2 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                        shopItem.ReadXml(iterator2)

                        ActiveShoppingItems.Add(shopItem)

                    End While

                End If

            End If

            Dim nameItem As ProblemName

            ' The saved names replace the names loaded at construction. An empty section leaves
            ' ProblemNames empty, and GenerateNewData then uses its default shopper.
            ProblemNames.Clear()

            iterator3 = iterator.Current.SelectDescendants("ProblemNames", "http://www.zallalor.com", True)

            If iterator3.Count > 0 Then
                iterator3.MoveNext()

                iterator3 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If iterator3.Count > 0 Then

                    While iterator3.MoveNext

                        nameItem = New ProblemName

                        iterator2 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                        nameItem.ReadXml(iterator2)

                        ProblemNames.Add(nameItem)

                    End While

                End If

            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)

            Dim problem As ShoppingProblem

            ' Mirrors the Problems part of ReadElement, including recomputing each Value from its
            ' Index.
            Problems.Clear()

            Dim iterator2 As Xml.XPath.XPathNodeIterator
            Dim iterator3 As Xml.XPath.XPathNodeIterator = _
               iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)

            If iterator3.Count > 0 Then

                iterator3.MoveNext()

                iterator3 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If iterator3.Count > 0 Then

                    While iterator3.MoveNext

                        problem = New ShoppingProblem

                        iterator2 = iterator3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                        problem.ReadXml(iterator2)

                        problem.Value = ShoppingUtilities.GetProblemValue(problem.Index)

                        Problems.Add(problem)

                    End While

                End If

            End If

        End Sub

        Public Overrides Function EditItem(ByVal item As Item) As Boolean

            ' Each early exit returns False, the default result of a Visual Basic function, as
            ' does a cancelled edit below.
            If item Is Nothing Then Exit Function
            If item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

            Dim problemExercise As ShoppingProblemsExercise = TryCast(item, ShoppingProblemsExercise)
            If problemExercise Is Nothing Then Exit Function

            If problemExercise.Edit Then
                ' Only the answer-bank entry at this exercise's index is updated, with the
                ' exercise's newly formatted solution.
                AnswerBank.ChangeAnswerBank(problemExercise.ExerciseIndex, problemExercise.AcquireFormattedSolution)
                Return True
            End If

        End Function

        ''' <summary>
        ''' The templates editor button; other ids go to the base set.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean

            If propertyId <> ButtonEditTemplates Then Return MyBase.EditItem(propertyId)

            ' The editor works on a copy, so Cancel leaves the templates untouched.
            Using editor As New ShoppingTemplateEditor(CType(ProblemTemplates.Clone, TCollection(Of ShoppingProblemTemplate)))
            If editor.ShowDialog = DialogResult.OK Then
                ' The editor's result is cloned again, so the set keeps no reference to the
                ' editor's collection once the dialog is disposed.
                _problemTemplates = CType(editor.ProblemTemplates.Clone, TCollection(Of ShoppingProblemTemplate))
                ExerciseSetGenerate()
                Return True
            End If
            End Using

        End Function

        Public Overrides Function EditElement1() As Boolean

            Dim dr As DialogResult
            ' Unlike the templates and names editors, this selector receives the Problems
            ' collection itself rather than a copy. On OK, the editor's collection replaces it and
            ' the set is regenerated.
            Using editor As New ProblemSelector(Problems)
            dr = editor.ShowDialog

            If dr = DialogResult.OK Then
                _problems = editor.Problems
                ExerciseSetGenerate()
                Return True
            End If
            End Using

        End Function

        Public Overrides Function EditElement2() As Boolean

            Dim dr As DialogResult
            ' Also receives the catalog itself. On OK, GetActiveElements re-prices and re-selects
            ' the active items during regeneration.
            Using editor As New ShoppingItemsEditor(ShoppingItems)
            dr = editor.ShowDialog

            If dr = DialogResult.OK Then
                _shoppingItems = editor.ShoppingItems
                ExerciseSetGenerate()
                Return True
            End If
            End Using

        End Function

        Public Overrides Function EditElement3() As Boolean

            Dim dr As DialogResult
            ' Works on a clone, so cancelling the names editor leaves ProblemNames as it was.
            Using editor As New ProblemNamesEditor(CType(ProblemNames.Clone, TCollection(Of ProblemName)))
            dr = editor.ShowDialog

            If dr = DialogResult.OK Then
                _problemNames = CType(editor.ProblemNames.Clone, TCollection(Of ProblemName))
                ExerciseSetGenerate()
                Return True
            End If
            End Using

        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies every field by reference. The five members reassigned below
            ' are given their own copies, so the drawn data, problem kinds, active items, names
            ' and price list of the copy can change without affecting this set.
            Dim copy As ShoppingProblems = CType(MemberwiseClone(), ShoppingProblems)

            copy._valueSets = CType(ValueSets.Clone(), TCollection(Of ShoppingProblemsValueSet))
            copy._activeShoppingItems = CType(ActiveShoppingItems.Clone(), TCollection(Of ShoppingItem))
            copy._problems = CType(Problems.Clone(), TCollection(Of ShoppingProblem))
            copy._problemNames = CType(ProblemNames.Clone(), TCollection(Of ProblemName))
            copy.ReferenceList = CType(ReferenceList.Clone(), ShoppingPricelist)

            copy = CType(Clone(copy), ShoppingProblems)

            Return copy
        End Function


#End Region

    End Class

End Namespace
