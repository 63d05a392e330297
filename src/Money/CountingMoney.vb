' Builds and maintains a counting-money exercise set in which each exercise shows a random group
' of coin images whose total the learner adds up. MoneyImages holds the available coins for the
' chosen currency, loaded from an image folder or from built-in generic resources. GenerateNewData
' draws ValueSets from the active coins, and SetOptions, SetSolutions and
' AddMoneyImagesToMoneyUnits then decorate those sets in that order. CreateExercises and
' CreateStructure turn the sets into exercise items, and the XML read and write methods persist
' the active coin choices and value sets. Generation, update, reopen and currency change each run
' their own subset of this pipeline.
Imports System.Globalization
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio5.Properties.CustomPropertyAttributes
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Documents

Namespace Money
    ''' <summary>
    ''' Exercise set whose exercises are built from ValueSets: one value set per exercise, kept at
    ''' the same position as its item in Items.
    ''' </summary>
    Public Class CountingMoney
        Inherits ExerciseSet
#Region " Private Variables "
        ''' <summary>
        ''' One value set per generated exercise, each holding the money units drawn for it; Shuffle
        ''' reorders it in step with Items.
        ''' </summary>
        Private _valueSets As New TCollection(Of CountingMoneyValueSet)
        ''' <summary>
        ''' Backing value for the "Money Units" grid row; it holds no data and always reads back as
        ''' an empty string.
        ''' </summary>
        Private _selectMoneyImages As String = String.Empty
        Private _moneyImages As New TCollection(Of MoneyImage)
        ''' <summary>
        ''' Pipe-delimited unit counts passed to GetRandomIntegerArray, which yields the
        ''' per-exercise number of coins that GenerateNewData reads by exercise index.
        ''' </summary>
        Private _numberOfUnits As String = "3|4|5"
        Private _currency As CountingMoneyCurrencyEnumeration = CountingMoneyCurrencyEnumeration.UnitedStates
        Private _answerCents As Boolean
        Private _unitOrder As CountingMoneyUnitOrderEnumeration = CountingMoneyUnitOrderEnumeration.Random
        Private _unitSide As CountingMoneyUnitSideEnumeration = CountingMoneyUnitSideEnumeration.Obverse
        ''' <summary>
        ''' Coin size as a percentage of actual size; the MoneySize validator limits it to 50
        ''' through 125.
        ''' </summary>
        Private _moneySize As Integer = 100
        Private _unitLines As Boolean

#End Region

#Region " Public Properties "
        Public ReadOnly Property ValueSets() As TCollection(Of CountingMoneyValueSet)
            Get
                Return _valueSets
            End Get
        End Property
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property SelectMoneyImages() As String
            Get
                Return _selectMoneyImages
            End Get
            Set(ByVal Value As String)
                ' Any assigned value is replaced by an empty string before storing, so this
                ' property only supplies a row in the grid and never carries a selection; active
                ' coins live in MoneyImages instead.
                Value = String.Empty
                _selectMoneyImages = Value
            End Set
        End Property
        Public ReadOnly Property MoneyImages() As TCollection(Of MoneyImage)
            Get
                Return _moneyImages
            End Get
        End Property
        ''' <summary>
        ''' The string goes through a custom editor and converter, and GenerateNewData passes it
        ''' unparsed to GetRandomIntegerArray.
        ''' </summary>
        <Editor(GetType(EditorMoneyUnits), GetType(UITypeEditor)), TypeConverter(GetType(ConverterGeneric)), Browsable(True)> _
        Public Property NumberOfUnits() As String
            Get
                Return _numberOfUnits
            End Get
            Set(ByVal Value As String)
                _numberOfUnits = Value
            End Set
        End Property
        ''' <summary>
        ''' The displayed names are listed in the order the grid maps them onto the enumeration
        ''' values, eight in all.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("AUD", "CAD", "EUR", "GBP", "NZD", "USD", "Generic", "Custom")> _
        Public Property Currency() As CountingMoneyCurrencyEnumeration
            Get
                Return _currency
            End Get
            Set(ByVal Value As CountingMoneyCurrencyEnumeration)
                _currency = Value
            End Set
        End Property
        <Browsable(True), PropertyValueDisplayedAs("Yes", "No")> _
        Public Property AnswerCents() As Boolean
            Get
                Return _answerCents
            End Get
            Set(ByVal Value As Boolean)
                _answerCents = Value
            End Set
        End Property
        <Browsable(True), PropertyValueDisplayedAs("Descending", "Ascending", "Random")> _
        Public Property UnitOrder() As CountingMoneyUnitOrderEnumeration
            Get
                Return _unitOrder
            End Get
            Set(ByVal Value As CountingMoneyUnitOrderEnumeration)
                _unitOrder = Value
            End Set
        End Property
        <Browsable(True), PropertyValueDisplayedAs("Obverse", "Reverse", "Mixed")> _
        Public Property UnitSide() As CountingMoneyUnitSideEnumeration
            Get
                Return _unitSide
            End Get
            Set(ByVal Value As CountingMoneyUnitSideEnumeration)
                _unitSide = Value
            End Set
        End Property
        ''' <summary>
        ''' The validator bounds the grid input to 50 through 125; the setter itself accepts any
        ''' integer.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 125)> _
        Public Property MoneySize() As Integer
            Get
                Return _moneySize
            End Get
            Set(ByVal Value As Integer)
                _moneySize = Value
            End Set
        End Property
        <Browsable(True), PropertyValueDisplayedAs("Show", "Hide")> _
        Public Property UnitLines() As Boolean
            Get
                Return _unitLines
            End Get
            Set(ByVal Value As Boolean)
                _unitLines = Value
            End Set
        End Property

#End Region

#Region " Public Methods "
        ''' <summary>
        ''' Appends this set's rows after the base rows from GetInitialProperties and before
        ''' GetFinalProperties. Each row's Tag names the refresh level the change needs:
        ''' DocumentRefresh for Answer Lines, Money Size and Unit Lines; ExerciseSetGenerate for
        ''' unit count, money units and order; ExerciseSetUpdate for side and cents;
        ''' ExerciseSetUpdateSecondary for currency.
        ''' </summary>
        Public Overloads Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            ' Pre-conditions
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            ' Set the category
            Dim categoryIterator As PropertyEnumerator = Nothing
            Dim propertyIterator As PropertyEnumerator = Nothing

            ' Get the base properties
            categoryIterator = Me.GetInitialProperties(propGrid)

            ' Answer Lines
            propertyIterator = propGrid.AppendProperty(categoryIterator, 2, "Answer Lines", Me, "AnswerLine", String.Empty)
            ' Answer Lines binds to the inherited AnswerLine property, which SetAnswerLines later
            ' pushes to every exercise.
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyIterator.Property.Value.Look = New PropertyCheckboxLook()
            propertyIterator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propertyIterator.Property.Comment = "Determines whether an answer line is provided for each exercise."

            '  Number of Exercise Units
            propertyIterator = propGrid.AppendProperty(categoryIterator, 1, "Number of Units", Me, "NumberOfUnits", String.Empty)
            propertyIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyIterator.Property.Comment = "Sets the number of money units in each exercise."

            ' Currency
            propertyIterator = propGrid.AppendProperty(categoryIterator, 3, "Currency", Me, "Currency", String.Empty)
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyIterator.Property.Value.Look = New PropertyRadioButtonLook
            ' Gives the radio list one row per option so that all choices show at once; for
            ' Currency that is eight rows, one for each displayed name.
            propertyIterator.Property.HeightMultiplier = propertyIterator.Property.Value.GetDisplayedValues.Length
            propertyIterator.Property.Comment = "Sets the currency for the activity."
            propertyIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary

            ' Money Units
            propertyIterator = propGrid.AppendProperty(categoryIterator, 12, "Money Units", Me, "SelectMoneyImages", String.Empty)
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propertyIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyIterator.Property.Comment = "Selects the active money units."

            ' Unit Order
            propertyIterator = propGrid.AppendProperty(categoryIterator, 3, "Unit Order", Me, "UnitOrder", String.Empty)
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyIterator.Property.Value.Look = New PropertyRadioButtonLook
            propertyIterator.Property.HeightMultiplier = propertyIterator.Property.Value.GetDisplayedValues.Length
            propertyIterator.Property.Comment = "Determines the order the money units are presented in."
            propertyIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Unit Side
            propertyIterator = propGrid.AppendProperty(categoryIterator, 3, "Unit Side", Me, "UnitSide", String.Empty)
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propertyIterator.Property.Value.Look = New PropertyRadioButtonLook
            propertyIterator.Property.HeightMultiplier = propertyIterator.Property.Value.GetDisplayedValues.Length
            propertyIterator.Property.Comment = "Sets the facing side of the money."
            propertyIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            ' Money Size
            propertyIterator = propGrid.AppendProperty(categoryIterator, 5, "Money Size", Me, "MoneySize", String.Empty)
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propertyIterator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propertyIterator.Property.Comment = "Sets the size of the money as a percent of actual size. Valid values: 50% - 125%."

            ' Unit Lines
            propertyIterator = propGrid.AppendProperty(categoryIterator, 2, "Unit Lines", Me, "UnitLines", String.Empty)
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyIterator.Property.Value.Look = New PropertyCheckboxLook()
            propertyIterator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propertyIterator.Property.Comment = "Determines whether a line is provided under each money unit."

            ' Answer as Cents
            propertyIterator = propGrid.AppendProperty(categoryIterator, 2, "Answer as Cents", Me, "AnswerCents", String.Empty)
            propertyIterator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyIterator.Property.Value.Look = New PropertyCheckboxLook()
            propertyIterator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            propertyIterator.Property.Comment = "Determines whether the answer is in cents for currencies based on the dollar."

            ' Post condition
            Me.GetFinalProperties(propGrid)

        End Sub
        ''' <summary>
        ''' Sets the XML element name used by WriteElement, plus the default title and instructions,
        ''' and turns on the answer bank that EditItem updates.
        ''' </summary>
        Public Sub New()
            ElementName = "Money.CountingMoney"
            Name = "Counting Money"
            Instructions.Text = "Add the coins."
            HasAnswerBank = True
        End Sub
        ''' <summary>
        ''' Full rebuild with new random content. Images must exist before GenerateNewData because
        ''' it draws only from active MoneyImages, so an empty collection is filled first, from disk
        ''' or from the generic defaults. Side, solution and image linking then fill the new value
        ''' sets before exercise items are built from them, and the base generate runs last.
        ''' </summary>
        Public Overloads Overrides Sub ExerciseSetGenerate()

            'If no money images are available, load images automatically using default objects
            If MoneyImages.Count = 0 Then If Not LoadMoneyImages() Then LoadDefaultMoneyImages()

            ' Generate new data, setup the exercises, activate exercise data behaviours
            GenerateNewData()

            ' Load correct answer and exercise data
            SetOptions()
            ' Solutions need each set's currency and cents flag, which SetSolutions copies in
            ' before calculating.
            SetSolutions()
            AddMoneyImagesToMoneyUnits()

            ' Set the objects
            CreateExercises()

            ' Set the structure for each exercise and access to the objects
            CreateStructure()

            ' Base processing runs after the items and structures exist.
            MyBase.ExerciseSetGenerate()

        End Sub
        ''' <summary>
        ''' Rebuilds the runtime objects after a document is read. ReadElement has already reloaded
        ''' MoneyImages and filled ValueSets, so no new data is drawn here. Units are relinked to
        ''' images by value, and the exercises and their layout are recreated from the stored sets.
        ''' </summary>
        Public Overloads Overrides Sub SetupAfterOpen(ByVal width As Integer)

            ' Setup object data
            SetSolutions()
            AddMoneyImagesToMoneyUnits()

            ' Set the objects
            CreateExercises()

            ' Set the structure for each exercise and access to the objects
            CreateStructure()

            ' Set the exercise set structure
            Me.RefreshStructure()

            ' The base setup receives the width only after this set's own structure has been
            ' refreshed.
            MyBase.SetupAfterOpen(width)

        End Sub
        ''' <summary>
        ''' Light update for Unit Side and Answer as Cents: it keeps the existing value sets and
        ''' exercise items, re-rolls sides, recalculates solutions and relinks images.
        ''' </summary>
        Public Overloads Overrides Sub ExerciseSetUpdate()

            ' The base update runs first here, unlike the generate paths, where the base call
            ' comes last.
            MyBase.ExerciseSetUpdate()

            ' Setup object data
            SetOptions()
            SetSolutions()
            AddMoneyImagesToMoneyUnits()


        End Sub
        ''' <summary>
        ''' Currency-change path. Images are always reloaded from the new currency's folder, which
        ''' resets every coin's Active flag, so a fresh set of exercises is drawn. It finishes with
        ''' the base generate rather than a base secondary update.
        ''' </summary>
        Public Overloads Overrides Sub ExerciseSetUpdateSecondary()

            ' If the folder cannot be read, the generic resource coins are used instead.
            If Not LoadMoneyImages() Then LoadDefaultMoneyImages()
            GenerateNewData()

            ' Load correct answer and exercise data
            SetOptions()
            SetSolutions()
            AddMoneyImagesToMoneyUnits()

            ' Set the objects
            CreateExercises()

            ' Set the structure for each exercise and access to the objects
            CreateStructure()

            MyBase.ExerciseSetGenerate()

        End Sub
        ''' <summary>
        ''' The base refresh runs first, then every exercise's format, numbering, dimensions and
        ''' line visibility are reapplied.
        ''' </summary>
        Public Overloads Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub
        ''' <summary>
        ''' Rebuilds MoneyImages from the .jpg files in the current currency's folder under the
        ''' startup path. An obverse file gives each coin its image and value; a reverse file is
        ''' then paired with the obverse file of the same name. It returns False, leaving
        ''' MoneyImages untouched, only when the folder itself cannot be listed; files that fail
        ''' individually are warned about and skipped, and True is still returned.
        ''' </summary>
        Private Function LoadMoneyImages() As Boolean

            ' Create a file path (dev)
            Dim imagePath As String = String.Empty

            ' Each enumeration value maps to its own subfolder; a value outside these cases leaves
            ' the path empty.
            Select Case Currency

                Case CountingMoneyCurrencyEnumeration.UnitedStates
                    imagePath = Application.StartupPath & "\images\money\USD\"

                Case CountingMoneyCurrencyEnumeration.Canadian
                    imagePath = Application.StartupPath & "\images\money\CAD\"

                Case CountingMoneyCurrencyEnumeration.Australian
                    imagePath = Application.StartupPath & "\images\money\AUD\"

                Case CountingMoneyCurrencyEnumeration.NewZealand
                    imagePath = Application.StartupPath & "\images\money\NZD\"

                Case CountingMoneyCurrencyEnumeration.European
                    imagePath = Application.StartupPath & "\images\money\EUR\"

                Case CountingMoneyCurrencyEnumeration.GreatBritain
                    imagePath = Application.StartupPath & "\images\money\GBP\"


                Case CountingMoneyCurrencyEnumeration.Generic
                    imagePath = Application.StartupPath & "\images\money\Generic\"


                Case CountingMoneyCurrencyEnumeration.Custom
                    imagePath = Application.StartupPath & "\images\money\Custom\"

            End Select

            ' Get the file information
            Dim iFolder As New IO.DirectoryInfo(imagePath)

            ' Sorting by ordinal name fixes the file order, which matters because each
            ' MoneyImage.Index stores a position in this array and the reverse pass looks files up
            ' by that index.
            Dim iFiles() As IO.FileInfo
            Try
                iFiles = iFolder.GetFiles("*.jpg")
                ' List the pictures by name, so the coins keep the same order on every system.
                Array.Sort(iFiles, Function(a, b) String.CompareOrdinal(a.Name, b.Name))
            Catch ex As Security.SecurityException
                Utilities.ShowWarningMessage("Money image could not be accessed. Details: " & ex.Message)
                Return False
            Catch ex As ArgumentNullException
                Utilities.ShowWarningMessage("Money image could not be accessed. Details: " & ex.Message)
                Return False
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage("Money image could not be accessed. Details: " & ex.Message)
                Return False
            End Try
            ' Working variables shared by both passes.
            Dim iFile As IO.FileInfo
            Dim mImage As MoneyImage = Nothing
            Dim iStart As Integer
            Dim isFirst As Boolean
            Dim mCount As Integer = 0
            Dim mFind As String = String.Empty

            ' OBVERSE
            Dim r As New Text.RegularExpressions.Regex("obverse", Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Clearing happens only after the folder was listed, so a failed listing keeps the
            ' previous images.
            MoneyImages.Clear()
            ' A For loop with an index is used so that each image can record its position in the
            ' sorted file array.
            For fileIndex As Integer = 0 To iFiles.Length - 1
                iFile = iFiles(fileIndex)

                ' This is an obverse image
                If r.IsMatch(iFile.Name) Then

                    ' Create a new money image
                    mImage = New MoneyImage

                    ' Store the file position
                    mImage.Index = fileIndex

                    ' Set the obverse image
                    Try
                        mImage.ObverseImage = Drawing.Image.FromFile(iFile.FullName)

                    Catch ex As OutOfMemoryException
                        Utilities.ShowWarningMessage("Money image could not be accessed. Details: " & ex.Message)
                        Continue For
                    Catch ex As IO.FileNotFoundException
                        Utilities.ShowWarningMessage("Money image could not be accessed. Details: " & ex.Message)
                        Continue For
                    End Try

                    ' Set the money image active status
                    mImage.Active = True

                    ' Remove the money value from the filename
                    Dim mLength As Integer = 0
                    ' mInFileName becomes True once the extension's dot is passed going right to
                    ' left, so mLength then counts the dot plus the characters before it, up to
                    ' the nearest underscore.
                    Dim mInFileName As Boolean = False
                    For iStart = iFile.Name.Length - 1 To 0 Step -1

                        If iFile.Name.Substring(iStart, 1) = "." Then mInFileName = True
                        If iFile.Name.Substring(iStart, 1) = "_" Then
                            ' Example: "USD_obverse_25.jpg". Scanning back, the dot sets the flag
                            ' and counts 1, then "5" and "2" bring mLength to 3, and at "_" the
                            ' code takes 2 characters after it, "25".
                            mFind = iFile.Name.Substring(iStart + 1, mLength - 1)
                            Exit For
                        End If

                        If mInFileName Then mLength += 1

                    Next

                    ' Set the money value
                    Dim mValueInt As Integer
                    ' A non-numeric tail gives a warning, and the image is not added, so it never
                    ' becomes a coin.
                    If Not Integer.TryParse(mFind, mValueInt) Then
                        Utilities.ShowWarningMessage("Money value in file name is in the wrong format.")
                    Else
                        ' The file number is in cents, so 25 becomes 0.25 in currency units.
                        mImage.Value = mValueInt * 0.01
                        MoneyImages.Add(mImage)
                    End If

                End If

            Next

            ' REVERSE
            Dim f As New Text.RegularExpressions.Regex("reverse", Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' The second pass runs after all obverse images are in MoneyImages, so each reverse
            ' file can find its partner.
            For Each iFile In iFiles

                ' This is a reverse image
                If f.IsMatch(iFile.Name) Then

                    ' Prepare image: pair with the obverse image of the same file name
                    mImage = Nothing
                    ' The replacement text is lowercase, but the name comparison below ignores
                    ' case, so "Reverse" and "Obverse" spellings still pair.
                    Dim oName As String = f.Replace(iFile.Name, "obverse")
                    For Each m As MoneyImage In MoneyImages
                        ' Looks up the file name through the stored Index into the same sorted
                        ' array; when several images match, the last one wins.
                        If String.Equals(iFiles(m.Index).Name, oName, StringComparison.OrdinalIgnoreCase) Then mImage = m
                    Next
                    mCount = mCount + 1
                    ' A reverse file without a matching obverse file is reported and ignored; it
                    ' never creates a coin of its own.
                    If mImage Is Nothing Then
                        Utilities.ShowWarningMessage("Money image has no matching obverse image: " & iFile.Name)
                        Continue For
                    End If

                    ' Set the reverse image
                    Try
                        ' Load failures leave the coin without a reverse image but keep it in
                        ' MoneyImages.
                        mImage.ReverseImage = Drawing.Image.FromFile(iFile.FullName)
                    Catch ex As OutOfMemoryException
                        Utilities.ShowWarningMessage("Money image could not be accessed. Details: " & ex.Message)
                    Catch ex As IO.FileNotFoundException
                        Utilities.ShowWarningMessage("Money image could not be accessed. Details: " & ex.Message)
                    Catch ex As NullReferenceException
                    End Try

                End If

            Next

            ' True here means the folder was read, even if no coin images resulted.
            Return True
        End Function
        ''' <summary>
        ''' Fallback set built from embedded resources: nine generic coins from 0.01 to 2, with
        ''' Index matching their order. The 0.02, 0.2 and 2 coins start inactive, so new exercises
        ''' draw only from the other six until the user enables them. It shows a warning every time
        ''' it runs.
        ''' </summary>
        Private Function LoadDefaultMoneyImages() As Boolean

            Utilities.ShowWarningMessage("Money image files could not be accessed. Default generic images will be loaded instead.")

            MoneyImages.Clear()

            ' Add images
            Dim nImage As New MoneyImage
            nImage.Index = 0
            nImage.ObverseImage = My.Resources.GEN_obverse_01
            nImage.ReverseImage = My.Resources.GEN_reverse_01
            nImage.Value = 0.01D
            nImage.Active = True
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 1
            nImage.ObverseImage = My.Resources.GEN_obverse_02
            nImage.ReverseImage = My.Resources.GEN_reverse_02
            nImage.Value = 0.02D
            nImage.Active = False
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 2
            nImage.ObverseImage = My.Resources.GEN_obverse_05
            nImage.ReverseImage = My.Resources.GEN_reverse_05
            nImage.Value = 0.05D
            nImage.Active = True
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 3
            nImage.ObverseImage = My.Resources.GEN_obverse_10
            nImage.ReverseImage = My.Resources.GEN_reverse_10
            nImage.Value = 0.1D
            nImage.Active = True
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 4
            nImage.ObverseImage = My.Resources.GEN_obverse_20
            nImage.ReverseImage = My.Resources.GEN_reverse_20
            nImage.Value = 0.2D
            nImage.Active = False
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 5
            nImage.ObverseImage = My.Resources.GEN_obverse_25
            nImage.ReverseImage = My.Resources.GEN_reverse_25
            nImage.Value = 0.25D
            nImage.Active = True
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 6
            nImage.ObverseImage = My.Resources.GEN_obverse_50
            nImage.ReverseImage = My.Resources.GEN_reverse_50
            nImage.Value = 0.5D
            nImage.Active = True
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 7
            nImage.ObverseImage = My.Resources.GEN_obverse_100
            nImage.ReverseImage = My.Resources.GEN_reverse_100
            nImage.Value = 1D
            nImage.Active = True
            MoneyImages.Add(nImage)

            nImage = New MoneyImage
            nImage.Index = 8
            nImage.ObverseImage = My.Resources.GEN_obverse_200
            nImage.ReverseImage = My.Resources.GEN_reverse_200
            nImage.Value = 2D
            nImage.Active = False
            MoneyImages.Add(nImage)

            ' Always returns True; callers ignore the result.
            Return True

        End Function
        ''' <summary>
        ''' Draws new random value sets. The unit count for exercise v comes from the random array
        ''' built from NumberOfUnits, and each unit is a uniformly chosen active coin whose Index
        ''' and Value are copied into a MoneyUnit. If no coin is active, it returns before clearing,
        ''' so the previous ValueSets and DuplicateCount remain.
        ''' </summary>
        Public Overloads Overrides Sub GenerateNewData()

            ' Get all the exercises units
            Dim mExerciseUnits() As Integer = MyMath.Utilities.GetRandomIntegerArray(NumberOfUnits, 100)

            ' Gather all the active money images
            Dim activeMoney As New TCollection(Of MoneyImage)
            ' Only active coins are candidates; copies are used, so the selection does not depend
            ' on later changes to MoneyImages during the draw.
            For Each mImage As MoneyImage In MoneyImages
                If mImage.Active Then activeMoney.Add(CType(mImage.Clone, MoneyImage))
            Next

            ' There are no money images
            If activeMoney.Count = 0 Then Exit Sub

            ' Create the object
            ValueSets.Clear()
            DuplicateCount = 0

            ' Loop through and get the random money units for each value set
            Dim mUnitCount As Integer
            For v As Integer = 0 To NumberOfExercises - 1

                ' Get a valid exercise
                For c1 = 0 To 1000
                    ' Each retry builds a fresh value set with the same unit count for this
                    ' exercise.
                    mUnitCount = mExerciseUnits(v)
                    Dim valueSet As New CountingMoneyValueSet

                    ' Get the correct number of money units
                    For u As Integer = 0 To mUnitCount - 1

                        ' Picks an index into the active list, so each active coin is equally
                        ' likely for every unit.
                        Dim r As Integer = MyRandom.Next(0, activeMoney.Count)
                        Dim mUnit As New MoneyUnit
                        mUnit.ImageIndex = activeMoney.Item(r).Index
                        mUnit.Value = activeMoney.Item(r).Value
                        valueSet.MoneyUnits.Add(mUnit)

                        ' Sort the order
                        Select Case UnitOrder

                            ' The list is re-sorted after every addition; for Ascending or
                            ' Descending the final set comes out sorted by value, and Random keeps
                            ' the draw order.
                            Case CountingMoneyUnitOrderEnumeration.Random


                            Case CountingMoneyUnitOrderEnumeration.Ascending
                                valueSet.MoneyUnits.Sort(New CompareByValue(True))


                            Case CountingMoneyUnitOrderEnumeration.Descending
                                valueSet.MoneyUnits.Sort(New CompareByValue(False))


                            Case Else

                        End Select

                    Next

                    ' Up to 1001 attempts (c1 from 0 to 1000) are made to find a set not already
                    ' in ValueSets; on the last attempt a duplicate is accepted and counted.
                    If Not IsDuplicate(valueSet) Then
                        ValueSets.Add(valueSet)
                        Exit For
                    Else
                        If c1 = 1000 Then
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                Next
            Next
            ' Raises the duplicate flag for the caller when any exercise had to reuse an existing
            ' set.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub
        ''' <summary>
        ''' Linear scan over the sets generated so far, using the value set's own IsEqual test; it
        ''' returns False for an empty collection.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As CountingMoneyValueSet) As Boolean
            For c1 = 0 To ValueSets.Count - 1
                If ValueSets(c1).IsEqual(valueSet) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Stamps a side onto every unit of every set according to UnitSide. It must run after the
        ''' value sets exist and before the exercises are built, since the exercises read the unit
        ''' side.
        ''' </summary>
        Private Sub SetOptions()

            ' Set the unit side
            Select Case UnitSide

                Case CountingMoneyUnitSideEnumeration.Obverse
                    For Each valueSet As CountingMoneyValueSet In ValueSets
                        For Each mUnit As MoneyUnit In valueSet.MoneyUnits
                            mUnit.UnitSide = CountingMoneyUnitSideEnumeration.Obverse
                        Next
                    Next


                Case CountingMoneyUnitSideEnumeration.Reverse
                    For Each valueSet As CountingMoneyValueSet In ValueSets
                        For Each mUnit As MoneyUnit In valueSet.MoneyUnits
                            mUnit.UnitSide = CountingMoneyUnitSideEnumeration.Reverse
                        Next
                    Next

                Case CountingMoneyUnitSideEnumeration.Mixed
                    For Each valueSet As CountingMoneyValueSet In ValueSets
                        For Each mUnit As MoneyUnit In valueSet.MoneyUnits
                            ' Mixed assigns the integer from MyRandom.Next(2) directly as the
                            ' side, relying on the enumeration's numeric values, so each unit is
                            ' re-rolled on every call.
                            mUnit.UnitSide = MyRandom.Next(2)
                        Next
                    Next

            End Select

        End Sub
        ''' <summary>
        ''' Links units to pictures by comparing values, not indexes, so it also works after
        ''' MoneyImages has been reloaded. A unit whose value has no image keeps its current images,
        ''' and when several images share a value, the last one wins.
        ''' </summary>
        Private Sub AddMoneyImagesToMoneyUnits()

            ' Link the images to the money units
            For Each valueSet As CountingMoneyValueSet In ValueSets
                For Each mUnit As MoneyUnit In valueSet.MoneyUnits
                    For Each mImage As MoneyImage In MoneyImages
                        If mImage.Value = mUnit.Value Then
                            mUnit.ObverseImage = mImage.ObverseImage
                            mUnit.ReverseImage = mImage.ReverseImage
                        End If
                    Next
                Next
            Next

        End Sub
        ''' <summary>
        ''' Copies the set-wide AnswerCents and Currency into each value set before it calculates,
        ''' so property changes reach the solutions only when this runs.
        ''' </summary>
        Private Sub SetSolutions()

            For Each valueSet As CountingMoneyValueSet In ValueSets
                valueSet.AnswerCents = Me.AnswerCents
                valueSet.Currency = Me.Currency
                valueSet.CalculateSolution()
            Next

        End Sub
        ''' <summary>
        ''' Rebuilds Items from scratch, one CountingMoneyExercise per value set, so Items and
        ''' ValueSets line up by position.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            For e = 0 To ValueSets.Count - 1
                Dim exer As New CountingMoneyExercise(ValueSets(e))
                ' ExerciseIndex records the position that EditItem later uses to update the answer
                ' bank entry.
                exer.ExerciseIndex = e
                Items.Add(exer)
            Next
        End Sub
        ''' <summary>
        ''' Builds each exercise's internal layout objects; it must follow CreateExercises.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exer As Exercise In Items
                exer.CreateStructure()
            Next
        End Sub
        ''' <summary>
        ''' Applies the set's font, colors, money size and unit line setting to each exercise, then
        ''' numbering, then recomputes dimensions with that formatting in place. Line visibility is
        ''' set last for all exercises.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each exer As CountingMoneyExercise In Items
                exer.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, MoneySize, UnitLines)
                exer.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
                exer.CalculateDimensions()
            Next
            ' Answer lines use the inherited AnswerLine value, and unit lines use the UnitLines
            ' property.
            SetAnswerLines()
            SetUnitLines()
        End Sub
        ''' <summary>
        ''' Shows or hides each exercise's answer line from AnswerLine.
        ''' </summary>
        Public Sub SetAnswerLines()
            For Each exer As Exercise In Items
                exer.SetAnswerLineVisibility(AnswerLine)
            Next
        End Sub
        ''' <summary>
        ''' Shows or hides the line under each coin from UnitLines.
        ''' </summary>
        Public Sub SetUnitLines()
            For Each exer As CountingMoneyExercise In Items
                exer.SetUnitLineVisibility(UnitLines)
            Next
        End Sub
        ''' <summary>
        ''' Reorders value sets and exercise items with the same permutation so they stay paired.
        ''' Example: with three sets and scrambled indexes (2, 0, 1), slot 0 receives old set 2
        ''' together with old exercise 2.
        ''' </summary>
        Public Overloads Overrides Sub Shuffle()

            ' Set the objects
            Dim mValue As New TCollection(Of CountingMoneyValueSet)
            Dim mExer As New ItemCollection
            ' One index per value set; mIndex(c1) is the source position for new slot c1.
            Dim mIndex As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            ' Move the values
            For c1 = 0 To ValueSets.Count - 1
                ' Items is indexed with the same value as ValueSets, which assumes both
                ' collections have the same count.
                mValue.Add(CType(ValueSets(mIndex(c1)).Clone, CountingMoneyValueSet))
                mExer.Add(CType(Items(mIndex(c1)).Clone, Exercise))
            Next

            ' Clear and move the old items back
            ValueSets.Clear()
            Items.Clear()

            ' The sets are copied back into the original collection, so references to the
            ' ValueSets collection object remain valid.
            For Each valueSet As CountingMoneyValueSet In mValue
                ValueSets.Add(CType(valueSet.Clone, CountingMoneyValueSet))
            Next

            ' Each cloned exercise is re-pointed at the value set now at its position, so later
            ' updates through ValueSets reach the exercise shown.
            For Each exer As Exercise In mExer
                Items.Add(CType(exer.Clone, Exercise))
                ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
                CType(Items(Items.Count - 1), CountingMoneyExercise).ValueSet = ValueSets(Items.Count - 1)
            Next

        End Sub
        ''' <summary>
        ''' Writes the full set as one element: properties, then the base content, then a MoneyUnits
        ''' list of every coin with its active flag, then the value sets. ReadElement finds the
        ''' lists by element name.
        ''' </summary>
        Public Overloads Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' All child elements below use the same namespace, which ReadElement passes to its
            ' descendant searches.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            ' Store properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            ' BASE INSTANCE
            writer = MyBase.WriteElement(writer)

            ' Store money units
            writer.WriteStartElement("MoneyUnits", "http://www.zallalor.com")
            ' Every coin is written, active or not, so a reload can restore each coin's flag by
            ' value.
            For Each mImage As MoneyImage In MoneyImages
                writer = mImage.WriteXml(writer)
            Next
            writer.WriteEndElement()

            ' Store value sets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            ' Value sets are saved so that a reopened document shows the same exercises instead of
            ' drawing new ones.
            For Each valueSet As CountingMoneyValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            ' Closes the outer element opened above; the two inner lists are already closed.
            writer.WriteEndElement()
            Return writer

        End Function
        ''' <summary>
        ''' Saves the reusable settings only: the same properties, base options and coin list as
        ''' WriteElement, but with no value sets and no wrapping element of its own.
        ''' </summary>
        Public Overloads Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' Store properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            ' BASE INSTANCE
            writer = MyBase.WriteOptions(writer)

            ' Store money units
            writer.WriteStartElement("MoneyUnits", "http://www.zallalor.com")
            For Each mImage As MoneyImage In MoneyImages
                writer = mImage.WriteXml(writer)
            Next
            writer.WriteEndElement()

            ' The caller's current element stays open.
            Return writer

        End Function
        ''' <summary>
        ''' Restores a saved set. Coins are reloaded from disk for the restored currency, which
        ''' makes every file coin active. Saved flags are then applied by matching values, so a
        ''' saved coin with no file is ignored, and a file coin absent from the saved list stays
        ''' active. Stored value sets are appended to ValueSets.
        ''' </summary>
        Public Overloads Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
            ' A missing iterator leaves the object unchanged.
            If iterator Is Nothing Then Exit Sub

            ' Get the properties
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Properties are read before the images are loaded, so LoadMoneyImages uses the
            ' restored Currency.
            MyBase.ReadElement(iterator)


            ' Load the money images to send to the CountingMoneyValueSet object
            If Not LoadMoneyImages() Then LoadDefaultMoneyImages()

            ' Set the array to store the active money images
            Dim mImages As New ArrayList
            Dim mImagesNI As XPath.XPathNodeIterator
            Dim mImage As SelectedMoneyImage
            Dim mImageIterator As XPath.XPathNodeIterator

            ' Get the selected image values
            mImagesNI = iterator.Current.SelectDescendants("MoneyUnits", "http://www.zallalor.com", True)

            ' There are selected images
            If mImagesNI.Count > 0 Then

                ' Get the money units
                mImagesNI.MoveNext()
                mImageIterator = mImagesNI.Current.SelectChildren(XPath.XPathNodeType.Element)

                If mImageIterator.Count > 0 Then

                    While mImageIterator.MoveNext
                        mImage = New SelectedMoneyImage

                        ' Read the properties
                        mImageIterator.Current.MoveToFirstAttribute()
                        ' Attributes are read by position: the first is taken as the value, the
                        ' second is skipped, and the third is taken as the active flag, so this
                        ' depends on the attribute order MoneyImage writes.
                        mImage.Value = MyMath.Utilities.DecimalStringToInvariantDecimal(mImageIterator.Current.Value)
                        mImageIterator.Current.MoveToNextAttribute()
                        mImageIterator.Current.MoveToNextAttribute()
                        ' CBool accepts the "True" and "False" text of a saved Boolean.
                        mImage.Active = CBool(mImageIterator.Current.Value)

                        ' Avoid errors with attribute iterators
                        mImageIterator.Current.MoveToParent()

                        ' Add image to the LoadMoneyImage function
                        mImages.Add(mImage)
                    End While

                End If

            End If

            ' Use images loaded from hard drive. If the image has not been selected do not make it available
            Dim j As MoneyImage
            ' Each saved entry switches matching coins on or off; values are compared exactly, so
            ' a saved value must equal a loaded coin's value to have any effect.
            For index As Integer = 0 To mImages.Count - 1

                ' Get selected image
                mImage = CType(mImages(index), SelectedMoneyImage)

                'Select corresponding pre-loaded money image
                For Each j In MoneyImages
                    If j.Value = mImage.Value Then
                        If mImage.Active Then
                            j.Active = True
                        Else
                            j.Active = False
                        End If
                    End If
                Next

            Next

            Dim oIterator2 As XPath.XPathNodeIterator
            Dim oIterator3 As XPath.XPathNodeIterator

            ' Takes the first ValueSets element under the current node and iterates its child
            ' elements, one per saved exercise.
            oIterator2 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            oIterator2.MoveNext()
            oIterator2 = oIterator2.Current.SelectChildren(XPath.XPathNodeType.Element)

            If oIterator2.Count > 0 Then

                ' Create a value set
                Dim valueSet As CountingMoneyValueSet

                While oIterator2.MoveNext
                    valueSet = New CountingMoneyValueSet

                    ' Set monetary units
                    oIterator3 = oIterator2.Current.SelectChildren(XPath.XPathNodeType.Element)
                    ' Each value set reads its own units from its child elements.
                    valueSet.ReadXml(oIterator3)

                    ' Add the valueset
                    ValueSets.Add(valueSet)
                End While

            End If

        End Sub
        ''' <summary>
        ''' Same settings restore as ReadElement, including reloading coins for the restored
        ''' currency and reapplying saved active flags by value, but it leaves ValueSets untouched.
        ''' </summary>
        Public Overloads Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            ' Get the properties
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)


            ' Load the money images to send to the CountingMoneyValueSet object
            If Not LoadMoneyImages() Then LoadDefaultMoneyImages()

            ' Set the array to store the active money images
            Dim mImages As New ArrayList
            Dim mImagesNI As XPath.XPathNodeIterator
            Dim mImage As SelectedMoneyImage
            Dim mImageIterator As XPath.XPathNodeIterator

            ' Get the selected image values
            mImagesNI = iterator.Current.SelectDescendants("MoneyUnits", "http://www.zallalor.com", True)

            ' There are selected images
            If mImagesNI.Count > 0 Then

                ' Get the money units
                mImagesNI.MoveNext()
                mImageIterator = mImagesNI.Current.SelectChildren(XPath.XPathNodeType.Element)

                If mImageIterator.Count > 0 Then

                    While mImageIterator.MoveNext
                        mImage = New SelectedMoneyImage

                        ' Read the properties
                        mImageIterator.Current.MoveToFirstAttribute()
                        ' Same positional attribute reading as ReadElement: first is the value,
                        ' the third is the active flag.
                        mImage.Value = MyMath.Utilities.DecimalStringToInvariantDecimal(mImageIterator.Current.Value)
                        mImageIterator.Current.MoveToNextAttribute()
                        mImageIterator.Current.MoveToNextAttribute()
                        mImage.Active = CBool(mImageIterator.Current.Value)

                        ' Avoid errors with attribute iterators
                        mImageIterator.Current.MoveToParent()

                        ' Add image to the LoadMoneyImage function
                        mImages.Add(mImage)
                    End While

                End If

            End If

            ' Use images loaded from hard drive. If the image has not been selected do not make it available
            Dim j As MoneyImage
            ' Coins without a saved entry keep the Active = True given by LoadMoneyImages.
            For index As Integer = 0 To mImages.Count - 1

                ' Get selected image
                mImage = CType(mImages(index), SelectedMoneyImage)

                'Select corresponding pre-loaded money image
                For Each j In MoneyImages
                    If j.Value = mImage.Value Then
                        If mImage.Active Then
                            j.Active = True
                        Else
                            j.Active = False
                        End If
                    End If
                Next

            Next

        End Sub
        ''' <summary>
        ''' Only counting-money exercises are editable here. A confirmed edit replaces that
        ''' exercise's answer bank entry with its newly formatted solution, found by ExerciseIndex.
        ''' Every other case returns False.
        ''' </summary>
        Public Overloads Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing Then Return False
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim counting As CountingMoneyExercise = TryCast(item, CountingMoneyExercise)
                If counting IsNot Nothing Then
                    If counting.Edit Then
                        ' The answer bank is updated only when the exercise's own Edit reports a
                        ' change.
                        AnswerBank.ChangeAnswerBank(counting.ExerciseIndex, counting.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Opens the coin selector over MoneyImages and, on OK, copies each checked or unchecked
        ''' state back to the coin whose current-culture currency text matches the list entry. It
        ''' then regenerates all exercises, so new random sets replace the old ones.
        ''' </summary>
        Public Overloads Overrides Function EditElement1() As Boolean

            ' The Using block disposes the dialog on every path, including the early return.
            Using regionalEdit As New MoneySelector(MoneyImages)
            Dim result As DialogResult = regionalEdit.ShowDialog()

            If result = Windows.Forms.DialogResult.OK Then
                For p = 0 To regionalEdit.CheckListValues.Items.Count - 1
                    For Each mImage As MoneyImage In MoneyImages
                        ' Matching is done on text; for example 0.25 formatted with "C" under a US
                        ' English culture gives "$0.25", which must equal the list item text. The
                        ' first matching coin ends the search.
                        If regionalEdit.CheckListValues.Items(p).ToString = mImage.Value.ToString("C", CultureInfo.CurrentCulture) Then
                            ' An indeterminate check state leaves the coin's Active flag as it
                            ' was.
                            If regionalEdit.CheckListValues.GetItemCheckState(p) = CheckState.Checked Then
                                mImage.Active = True
                            ElseIf regionalEdit.CheckListValues.GetItemCheckState(p) = CheckState.Unchecked Then
                                mImage.Active = False
                            End If
                            Exit For
                        End If
                    Next
                Next
                ' A full generate is needed because the pool of active coins changed.
                ExerciseSetGenerate()
                Return True
            End If
            End Using

            ' A cancelled dialog changes nothing and reports False.
            Return False

        End Function
        ''' <summary>
        ''' MemberwiseClone copies every field by reference, so the copy shares the MoneyImages
        ''' collection with the original; only the value set collection is replaced by a clone
        ''' before the base class finishes the copy.
        ''' </summary>
        Public Overloads Overrides Function Clone() As Object

            ' Clone
            Dim cntCoins As CountingMoney = CType(Me.MemberwiseClone, CountingMoney)

            ' Deep clone objects
            cntCoins._valueSets = CType(Me.ValueSets.Clone, TCollection(Of CountingMoneyValueSet))

            ' Clone base
            cntCoins = CType(MyBase.Clone(cntCoins), CountingMoney)

            ' The object returned is the one the base Clone returned, cast back to CountingMoney.
            Return cntCoins

        End Function

#End Region

    End Class
End Namespace
