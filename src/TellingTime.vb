' Builds a worksheet of clock-reading exercises. GenerateNewData draws distinct hour and minute
' pairs into ValueSets. SetOptions stamps each pair with a clock face, clock type, 24 hour format
' and conversion direction. CreateExercises wraps each pair in a TellingTimeExercise, and
' CreateStructure and RefreshStructure lay the exercises out. CreateExercises and Shuffle keep
' ValueSets and Items parallel, so the exercise at position n wraps value set n, which EditItem
' relies on through ExerciseIndex. The XML methods save and restore both the options and the
' generated pairs, so a reopened document shows the same times.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections

Public Class TellingTime
    Inherits DocData.ExerciseSet

#Region "Public Properties"

    ''' <summary>
    ''' Holds the generated hour and minute pairs. This is what gets saved and what the exercises
    ''' are rebuilt from, while Items is derived from it by CreateExercises.
    ''' </summary>
    Private _valueSets As New TCollection(Of TellingTimeValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of TellingTimeValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _conversion As TellingTimeConversionEnumeration = TellingTimeConversionEnumeration.AnalogToDigital
    <Browsable(True), PropertyValueDisplayedAs( _
     New String() {"Digital to Analog", "Analog to Digital", "Mixed"})> _
    Public Property Conversion() As TellingTimeConversionEnumeration
        Get
            Return _conversion
        End Get
        Set(ByVal value As TellingTimeConversionEnumeration)
            _conversion = value
        End Set
    End Property

    ''' <summary>
    ''' Limits which minutes GenerateNewData may draw, so existing pairs may not fit a new setting.
    ''' </summary>
    Private _increments As TellingTimeIncrementEnumeration = TellingTimeIncrementEnumeration.Minute1
    <Browsable(True), PropertyValueDisplayedAs( _
     New String() {"1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes"})> _
    Public Property Increments() As TellingTimeIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal value As TellingTimeIncrementEnumeration)
            _increments = value
        End Set
    End Property

    ''' <summary>
    ''' Decides where GenerateNewData starts its hour draw: 0 on the 24 hour clock, 1 otherwise.
    ''' SetOptions also copies it onto each value set.
    ''' </summary>
    Private _clockType As TimeClockEnumeration = TimeClockEnumeration.Hour12
    <Browsable(True), PropertyValueDisplayedAs( _
     New String() {"12 Hour", "24 Hour"})> _
    Public Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Private _format24Hour As TimeFormat24HourEnumeration = TimeFormat24HourEnumeration.Colon
    <Browsable(True), PropertyValueDisplayedAs( _
     New String() {"12:00", "1200"})> _
    Public Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    ''' <summary>
    ''' Treated as a combination of bit flags rather than a single choice, since the grid shows it
    ''' with check boxes. SelectedClockFaceArray decodes it.
    ''' </summary>
    Private _clockFace As TellingTimeClockFaceEnumerations = TellingTimeClockFaceEnumerations.Standard
    <Browsable(True), PropertyValueDisplayedAs( _
     New String() {"Standard", "Minimal", "Roman Numeral", "No Minute Ticks"})> _
    Public Property ClockFace() As TellingTimeClockFaceEnumerations
        Get
            Return _clockFace
        End Get
        Set(ByVal value As TellingTimeClockFaceEnumerations)
            _clockFace = value
        End Set
    End Property

    ''' <summary>
    ''' Applied to both the analog clock's diameter and the digital clock's width in
    ''' RefreshStructure.
    ''' </summary>
    Private _clockDiameter As Integer = 140
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 400)> _
    Public Property ClockDiameter() As Integer
        Get
            Return _clockDiameter
        End Get
        Set(ByVal value As Integer)
            _clockDiameter = value
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ' This is the element name WriteElement opens for the set in XML.
        ElementName = "TellingTime"
        Name = "Telling Time"
        Instructions.Text = "Show the time for each clock."
        HasAnswerBank = False
        OkToPrintForLimited = True
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Appends this set's options between the shared initial and final groups. Each radio-button
    ''' row gets a height multiplier equal to its option count, so every choice is visible. The tags
    ''' follow each option's effect. Increments and ClockType change what GenerateNewData may draw,
    ''' so they are tagged for a generate. Conversion, Format24Hour and ClockFace only feed
    ''' SetOptions, so an update suffices. ClockDiameter is used only by RefreshStructure, so it
    ''' gets a document refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim myGroup As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim myProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing


        myGroup = GetInitialProperties(propGrid)

        myProperty = propGrid.AppendProperty(myGroup, 3, _
             "Conversion", Me, "Conversion", "")
        myProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        myProperty.Property.Value.Look = _
            New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        myProperty.Property.HeightMultiplier = _
            myProperty.Property.Value.GetDisplayedValues().Length
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        myProperty.Property.Comment = "Sets the direction for time conversion."

        myProperty = propGrid.AppendProperty(myGroup, 3, _
             "Increments", Me, "Increments", "")
        myProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        myProperty.Property.Value.Look = _
            New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        myProperty.Property.HeightMultiplier = _
            myProperty.Property.Value.GetDisplayedValues().Length
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myProperty.Property.Comment = _
            "Sets the increments for the generated time."

        myProperty = propGrid.AppendProperty(myGroup, 3, _
             "Clock Type", Me, "ClockType", "")
        myProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        myProperty.Property.Value.Look = _
            New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        myProperty.Property.HeightMultiplier = _
            myProperty.Property.Value.GetDisplayedValues().Length
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        myProperty.Property.Comment = _
            "Sets the clock type."

        myProperty = propGrid.AppendProperty(myGroup, 3, _
             "24 Hour Clock Format", Me, "Format24Hour", "")
        myProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        myProperty.Property.Value.Look = _
            New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        myProperty.Property.HeightMultiplier = _
            myProperty.Property.Value.GetDisplayedValues().Length
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        myProperty.Property.Comment = _
            "Sets the the format for 24 hour time."

        ' Uses a check-box feel so several faces can be picked at once. SelectedClockFaceArray
        ' turns the combined value into a list.
        myProperty = propGrid.AppendProperty(myGroup, 2, _
             "Clock Face", Me, "ClockFace", "")
        myProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myProperty.Property.Value.Look = _
            New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        myProperty.Property.HeightMultiplier = _
            myProperty.Property.Value.GetDisplayedValues().Length
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        myProperty.Property.Comment = _
            "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."


        myProperty = propGrid.AppendProperty(myGroup, 5, _
             "Clock Diameter", Me, "ClockDiameter", "")
        myProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        myProperty.Property.Comment = _
            "Sets the diameter of the clock in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Each step reads what the previous one produced: new times, then options stamped onto them,
    ''' then exercises wrapping them, then their structure. Reordering would build exercises from
    ''' stale or empty value sets.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetOptions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Re-applies sizes, fonts and colours without touching times or options.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets already carry their stored faces and conversions, so SetOptions is
    ''' skipped and only the exercises and their layout are rebuilt.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Keeps the current times but re-runs SetOptions. Faces are therefore drawn again from the
    ''' selected ones, and a Mixed conversion is randomised again.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetOptions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises pairs, retrying each draw until the pair differs from
    ''' all earlier ones. A small pool cannot stay unique. For example, 60 minute increments on a 12
    ''' hour clock give only 12 distinct times, so a 20 exercise set must repeat. In that case the
    ''' 1001st attempt is accepted anyway, counted in DuplicateCount, and ShowDuplicates is set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ValueSets.Clear()
        Me.DuplicateCount = 0
        Dim Index As Integer
        Dim Duplicate As Boolean
        Dim RandomHour As Integer
        Dim RandomMinutes As Integer
        For n As Integer = 0 To Me.NumberOfExercises - 1
            Dim Counter As Integer = 0
            Do
                ' Minutes are a multiple of the chosen increment. The 5 minute step multiplies the
                ' draw by 5, giving values such as 0, 5 or 55. The 60 minute setting yields whole
                ' hours only.
                Select Case Increments
                    Case TellingTimeIncrementEnumeration.Minute1
                        RandomMinutes = MyRandom.Next(60)
                    Case TellingTimeIncrementEnumeration.Minutes5
                        RandomMinutes = MyRandom.Next(12) * 5
                    Case TellingTimeIncrementEnumeration.Minutes10
                        RandomMinutes = MyRandom.Next(6) * 10
                    Case TellingTimeIncrementEnumeration.Minutes15
                        RandomMinutes = MyRandom.Next(4) * 15
                    Case TellingTimeIncrementEnumeration.Minutes30
                        RandomMinutes = MyRandom.Next(2) * 30
                    Case TellingTimeIncrementEnumeration.Minutes60
                        RandomMinutes = 0
                End Select
                If ClockType = TimeClockEnumeration.Hour24 Then
                    RandomHour = MyRandom.Next(0, 24)
                Else
                    RandomHour = MyRandom.Next(1, 13)
                End If

                ' Compares only against the n pairs already added in this run. For the first
                ' exercise the loop is empty, and Duplicate keeps its initial False.
                For Index = 0 To n - 1
                    If RandomMinutes = ValueSets(Index).Minutes And _
                        RandomHour = ValueSets(Index).Hour Then
                        Duplicate = True
                        Exit For
                    Else : Duplicate = False
                    End If
                Next
                If Duplicate = False Then
                    Dim tmpEntry As New TellingTimeValueSet
                    tmpEntry.Minutes = RandomMinutes
                    tmpEntry.Hour = RandomHour
                    ValueSets.Add(tmpEntry)
                    Exit Do
                End If
                'If duplicate add after 1000 tries
                If Counter = 1000 Then
                    Dim tmpEntry As New TellingTimeValueSet
                    tmpEntry.Minutes = RandomMinutes
                    tmpEntry.Hour = RandomHour
                    ValueSets.Add(tmpEntry)
                    Me.DuplicateCount += 1
                End If
                Counter += 1
            Loop While Counter <= 1000
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Stamps the set-wide options onto every value set. Each value set gets a face picked at
    ''' random from the selected faces, so selecting two faces mixes them across the sheet. With
    ''' Mixed, each value set independently gets 0 or 1, so one sheet can hold both directions.
    ''' </summary>
    Private Sub SetOptions()
        Dim RandomClockFace As Integer
        Dim RandomFace As Integer
        'VALID SOLUTIONS
        Dim ValidFaces As New Collections.ArrayList()
        ValidFaces = SelectedClockFaceArray()

        For Each v As TellingTimeValueSet In ValueSets
            RandomFace = MyMath.Utilities.GetRandomInteger(0, ValidFaces.Count)
            RandomClockFace = CInt(ValidFaces(RandomFace))
            v.ClockFace = RandomClockFace

            'Set other values
            v.ClockType = ClockType
            v.Format24Hour = Format24Hour

            'Determine Conversion
            Select Case Conversion
                ' Direction is stored on the value set as a number: 0 for digital to analog, 1 for
                ' analog to digital.
                Case TellingTimeConversionEnumeration.DigitalToAnalog
                    v.Conversion = 0
                Case TellingTimeConversionEnumeration.AnalogToDigital
                    v.Conversion = 1
                Case TellingTimeConversionEnumeration.Mixed
                    'Mixed setting
                    v.Conversion = MyRandom.Next(2)
            End Select
        Next


    End Sub


    ''' <summary>
    ''' Replaces Items with one exercise per value set. ExerciseIndex records the position, which
    ''' EditItem uses to update the matching answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For n As Integer = 0 To ValueSets.Count - 1
            Dim tmpExercise As New TellingTimeExercise(ValueSets(n))
            tmpExercise.ExerciseIndex = n
            Items.Add(tmpExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim myExercise As Exercise
        ' Every item must be an Exercise, or the cast throws.
        For Each myItem As Item In Items
            myExercise = DirectCast(myItem, Exercise)
            myExercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Sets each clock's size from ClockDiameter and applies formatting and numbering. Only then
    ''' does it call CalculateDimensions, so the layout is measured with the new sizes and fonts.
    ''' Items must hold only TellingTimeExercise objects, as CreateExercises produces.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim myExercise As TellingTimeExercise
        For Each myItem As Item In Items
            myExercise = DirectCast(myItem, TellingTimeExercise)
            myExercise.AnalogClock.Diameter = Me.ClockDiameter
            myExercise.DigitalClock.Width = Me.ClockDiameter
            myExercise.RefreshStructureFormat( _
                Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            myExercise.RefreshExerciseNumber( _
                Me.Numbering.MyFont, Me.Numbering.MyColor)
            myExercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Decodes the ClockFace flags into the face indexes SetOptions picks from: flag 1 adds face 0,
    ''' 2 adds face 1, 4 adds face 2 and 8 adds face 3. For example, ClockFace = 5 (1 + 4) yields
    ''' {0, 2}. With nothing selected the list falls back to {0}, matching the grid's note, so
    ''' SetOptions always has a face to choose.
    ''' </summary>
    Private Function SelectedClockFaceArray() As Collections.ArrayList
        'Setup collection
        Dim tmpArray As New Collections.ArrayList
        Dim RandomNumber As Integer
        RandomNumber = Me.ClockFace
        Select Case RandomNumber
            Case 1, 3, 5, 7, 9, 11, 13, 15
                tmpArray.Add(0)
        End Select
        Select Case RandomNumber
            Case 2, 3, 6, 7, 10, 11, 14, 15
                tmpArray.Add(1)
        End Select

        Select Case RandomNumber
            Case 4, 5, 6, 7, 12, 13, 14, 15
                tmpArray.Add(2)
        End Select

        Select Case RandomNumber
            Case 8, 9, 10, 11, 12, 13, 14, 15
                tmpArray.Add(3)
        End Select

        If tmpArray.Count = 0 Then tmpArray.Add(0)
        Return tmpArray


    End Function
    
    ''' <summary>
    ''' Reorders value sets and exercises with the same scrambled index list, so position n still
    ''' pairs up in both collections. Both are copied into temporary lists before the originals are
    ''' cleared, since clearing first would lose the sources being read.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim tmpValueSets As New TCollection(Of TellingTimeValueSet)
        Dim tmpItems As New ItemCollection
        Dim rndList As TCollection(Of Integer) = _
            MathResourceStudio5.MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For n As Integer = 0 To ValueSets.Count - 1
            tmpValueSets.Add(DirectCast(ValueSets.Item(rndList.Item(n)).Clone(), _
                TellingTimeValueSet))
            tmpItems.Add(DirectCast(Items.Item(rndList.Item(n)).Clone(), Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        For Each myValueSet As TellingTimeValueSet In tmpValueSets
            ValueSets.Add(DirectCast(myValueSet.Clone(), TellingTimeValueSet))
        Next

        For Each myItem As Exercise In tmpItems
            Me.Items.Add(DirectCast(myItem.Clone(), Exercise))
            ' Point the copy back at its reordered value set, so edits and updates reach ValueSets.
            DirectCast(Me.Items(Me.Items.Count - 1), TellingTimeExercise).ValueSet = ValueSets(Me.Items.Count - 1)
        Next

    End Sub

    ''' <summary>
    ''' Writes the options, then the base part, then a ValueSets element holding each pair in order.
    ''' ReadElement reads back these same parts.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Open element
        writer.WriteStartElement(ElementName, "http://www.publisher.example")

        'Write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write standard part
        writer = MyBase.WriteElement(writer)

        'Write individual problems
        writer.WriteStartElement("ValueSets", "http://www.publisher.example")

        For Each myValueSet As TellingTimeValueSet In ValueSets
            writer = myValueSet.WriteXml(writer)
        Next

        writer.WriteEndElement()

        'Close element
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the options and base settings, without the generated pairs.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write standard part
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Mirrors WriteElement. After the options and base part, it finds the ValueSets element and
    ''' turns each child element into a TellingTimeValueSet by passing that child's elements to
    ''' ReadXml. Items are not built here; SetupAfterOpen rebuilds them from ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read standard part
        MyBase.ReadElement(iterator)

        'Read individual problems
        'Create child iterator of existing iterator.
        Dim childIterator As Xml.XPath.XPathNodeIterator
        Dim valueSetIterator As Xml.XPath.XPathNodeIterator

        childIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.publisher.example", True)
        childIterator.MoveNext()
        valueSetIterator = childIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If valueSetIterator.Count > 0 Then
            While valueSetIterator.MoveNext()
                'Build a temporary iterator that pick off the properties of each set.
                Dim propertiesIterator As Xml.XPath.XPathNodeIterator
                Dim tmpValueSet As New TellingTimeValueSet()
                propertiesIterator = valueSetIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                tmpValueSet.ReadXml(propertiesIterator)
                ValueSets.Add(tmpValueSet)
            End While
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read standard part
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Accepts only a TellingTimeExercise. After Edit returns True, the answer-bank entry at the
    ''' exercise's index is replaced with its new formatted solution. When Edit returns False,
    ''' nothing is changed here.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
        Dim ex As TellingTimeExercise = TryCast(item, TellingTimeExercise)
        If ex Is Nothing Then Return False
        If ex.Edit() = True Then
            Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the reference to the value set collection. The copy therefore gets
    ''' its own collection from ValueSets.Clone instead of sharing this one, and Clone(newObj) then
    ''' handles the base class's part.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newObj As TellingTime = DirectCast(MemberwiseClone(), TellingTime)
        newObj._valueSets = DirectCast(Me.ValueSets.Clone, Global.ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of TellingTimeValueSet))
        newObj = DirectCast(Clone(newObj), TellingTime)
        Return newObj
    End Function

#End Region

End Class
