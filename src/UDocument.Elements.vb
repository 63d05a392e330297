' Adds, removes, copies, pastes, reorders and regenerates the elements and sections of a document
' control, and writes application info and a thumbnail into XML. Each editing method follows the
' same order: change DocumentData and its active section and element indexes, set SelectedObject,
' load the property grid, rebuild the layout, find the page holding the selection, then draw that
' page. The page lookups read DocumentPages, so they run only after a rebuild. Element keys are
' numbered through the shared field i and the m_setNumbering array, and new sections get keys from
' their one-based index.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.DocData
Imports System.Xml
Partial Public Class UDocument
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' Counts the keys GetElementKey has issued. It sizes m_setNumbering and chooses the slot for
    ''' each new name, so it must stay in step with that array.
    ''' </summary>
    Private i As Integer
#End Region

#Region "Functions"
    ''' <summary>
    ''' Writes an Info element in a fixed namespace holding the product name and the major, minor,
    ''' build and revision numbers as text. The caller must have the writer where a child element is
    ''' allowed. It returns the same writer so calls can be chained.
    ''' </summary>
    Private Shared Function WriteApplicationInfo(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("Info", "http://www.zallalor.com")
        Dim majorVersion As Integer = My.Application.Info.Version.Major
        Dim minorVersion As Integer = My.Application.Info.Version.Minor
        Dim buildVersion As Integer = My.Application.Info.Version.Build
        Dim revisionVersion As Integer = My.Application.Info.Version.Revision
        writer.WriteElementString("application", My.Application.Info.ProductName)
        writer.WriteElementString("versionMajor", CStr(majorVersion))
        writer.WriteElementString("versionMinor", CStr(minorVersion))
        writer.WriteElementString("versionBuild", CStr(buildVersion))
        writer.WriteElementString("versionRevision", CStr(revisionVersion))
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Builds a thumbnail of the first page by passing 60 and 75 to ImageUtilities and stores it as
    ''' a Base64 string inside a Thumbnail element. Pages(0) requires the document to have at least
    ''' one laid-out page. If no image comes back, nothing is written.
    ''' </summary>
    Private Function WriteDocumentThumbnail(ByVal writer As XmlTextWriter) As XmlTextWriter
        Dim page As Page = Me.DocumentPages.Pages(0)
        Dim thumbImage As Image = Nothing
        thumbImage = ImageUtilities.GetDocumentThumbnail(page, 60, 75)
        If Not thumbImage Is Nothing Then
            writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
            writer.WriteElementString("image", ImageUtilities.ImageToBase64String(thumbImage))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Returns the section at ActiveDataSectionIndex, or Nothing when there are no sections or when
    ''' the indexer throws ArgumentOutOfRangeException for a stale index. Callers that use the
    ''' result without checking rely on a section being present.
    ''' </summary>
    Public Function AcquireActiveDataSection() As Section
        If Me.DocumentData.Sections.Count < 1 Then
            Return Nothing
        Else
            Try
                Return Me.DocumentData.Sections(Me.DocumentData.ActiveDataSectionIndex)
            Catch ex As ArgumentOutOfRangeException
                Return Nothing
            End Try
        End If
    End Function

#End Region

#Region "Subs"

#Region "Processing of Elements and Sections"

    ''' <summary>
    ''' Finds the first set reference whose ListName matches and builds the full type name from its
    ''' ClassName. It loads options, optionally blocks messages, generates the exercises, then hands
    ''' the element to ProcessNewElement. If nothing matches, nothing is added.
    ''' </summary>
    Public Sub AddSetElement(ByVal listName As String, ByVal blockMessages As Boolean)
        'determine which list is selected and create the object
        For Each setRef As SetReference In FormWorkspace.SetReferences.Items

            Dim theType As String
            If setRef.ListName = listName Then
                ' The class name is stored without the root namespace, so the namespace prefix is
                ' added before the type is created by name.
                theType = "ZallaLor.MathResourceStudio5." & setRef.ClassName
                'create the type
                Dim newElement As Element = CType(Utilities.CreateInstance(theType), Element)
                ' Exit For sits inside this check, so if creation returns Nothing the loop goes on
                ' to later references with the same list name.
                If Not newElement Is Nothing Then
                    'LoadElementOptions must be called before adding the element to the collection
                    Me.LoadElementOptions(newElement)
                    If blockMessages Then newElement.BlockMessages = True
                    ' Exercises are generated before the element enters a section, so the first
                    ' build already lays out its items.
                    newElement.ExerciseSetGenerate()
                    Me.ProcessNewElement(newElement)
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps the display name of a design list entry to its element class. It loads that class's
    ''' saved options and then adds the element through the shared ProcessNewElement path.
    ''' </summary>
    Friend Sub AddDesignElement(ByVal listName As String)
        'determine which list is selected and create the object
        Dim newElement As Element = Nothing
        Select Case listName
            Case "Horizontal Line"
                newElement = New LineElement
            Case "Text Block"
                newElement = New TextElement
            Case "Title"
                newElement = New TitleElement
            Case "Vertical Space"
                newElement = New LineSpaceElement
            Case "Number Line"
                newElement = New NumberLineElement
            Case "Fraction Line"
                newElement = New FractionLineElement
        End Select
        Me.LoadElementOptions(newElement)
        Me.ProcessNewElement(newElement)
    End Sub
    ''' <summary>
    ''' Creates an EpigraphElement and fills it with random custom text after loading options, so
    ''' the text is present when the page is first built.
    ''' </summary>
    Friend Sub AddCustomTextDesignElement()
        Dim newElement As New EpigraphElement(False)

        Me.LoadElementOptions(newElement)
        newElement.GetRandomCustomText()
        Me.ProcessNewElement(newElement)
    End Sub

    ''' <summary>
    ''' The image height becomes FrameHeight, so the frame starts out fitting the picture.
    ''' selectedImage must not be Nothing, because its Height is read.
    ''' </summary>
    Friend Sub AddPictureDesignElement(ByVal selectedImage As Image)

        Dim newElement As New ImageElement()

        Me.LoadElementOptions(newElement)
        newElement.CurrentImage = selectedImage
        newElement.FrameHeight = selectedImage.Height
        Me.ProcessNewElement(newElement)
    End Sub

    ''' <summary>
    ''' Adds an element to the active section and makes it the selection. It guarantees a section
    ''' exists, issues a unique key, rebuilds every element, then moves the view to the page where
    ''' the element landed.
    ''' </summary>
    Friend Sub ProcessNewElement(ByVal newElement As Element)
        'if the document doesn't have a section, add one
        If Me.DocumentData.Sections.Count < 1 Then
            ' AddSection also makes the new section active, so AcquireActiveDataSection below
            ' returns it.
            Me.AddSection(SectionTypeEnumeration.OneColumn)
        End If
        ' newElement.Name is the list name used for numbering; for example, a second element with
        ' the same name gets the key "Name 2".
        Dim activeSection As Section = Me.AcquireActiveDataSection()

        'set the element key (title)
        newElement.Key = Me.GetElementKey(newElement.Name)

        'add the new element to the active section
        activeSection.ProcessNewElement(newElement)

        'set the selected object to the new element
        Me.DocumentData.SelectedObject = CType(newElement, DocObject)
        'load the element property grid
        Me.LoadElementPropertyGrid(newElement)
        'build the page
        Me.RefreshAllElementsAndBuild()

        ' The page lookup walks DocumentPages, so it must come after RefreshAllElementsAndBuild.
        ' Both branches use the design-element lookup by the active section and element indexes.
        If newElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
            Me.CurrentPageIndex = Me.GetCurrentPageForDesignElement
        Else
            Me.CurrentPageIndex = Me.GetCurrentPageForDesignElement
        End If


        'draw the page
        Me.DrawPage(Me.CurrentPageIndex)
    End Sub
    ''' <summary>
    ''' Creates a section of the requested column type, loads its saved options and inserts it after
    ''' the active section, or as the only one. It then selects it, rebuilds without refreshing
    ''' elements, and shows the page where it starts.
    ''' </summary>
    Friend Sub AddSection(ByVal sectionType As SectionTypeEnumeration)
        'create the new section object
        Dim newSection As Section = Nothing
        Select Case sectionType
            Case SectionTypeEnumeration.OneColumn
                newSection = New OneColumnSection
            Case SectionTypeEnumeration.TwoColumn
                newSection = New TwoColumnSection
            Case SectionTypeEnumeration.AutoColumn
                newSection = New AutoColumnSection
        End Select
        Me.LoadSectionOptions(newSection)
        'add it to the sections
        If Me.DocumentData.Sections.Count < 1 Then
            ' The first section goes in at index 0, which becomes the active index.
            Me.DocumentData.Sections.Add(newSection)
            Me.DocumentData.ActiveDataSectionIndex = 0
        Else
            ' Inserting after the active section and then adding one to the index makes the new
            ' section active. For example, with active index 1 the new section is inserted after
            ' it and the active index becomes 2.
            Me.DocumentData.Sections.InsertAfter(Me.DocumentData.ActiveDataSectionIndex, newSection)
            Me.DocumentData.ActiveDataSectionIndex += 1
        End If

        ' The key uses the one-based position plus the column type; a section with Index 2 gets
        ' "Section 3 " followed by its ColumnType.
        Dim activeSection As Section = newSection
        'set the selected object to the active section
        Me.DocumentData.SelectedObject = activeSection
        'set the section key (title)
        activeSection.Key = "Section " & CType((activeSection.Index + 1), String) & " " & activeSection.ColumnType
        Me.LoadElementPropertyGrid(activeSection)
        'build the page
        Me.RefreshNoElementsAndBuild()
        Me.CurrentPageIndex = Me.GetCurrentPageForSection

        'draw the page
        Me.DrawPage(Me.CurrentPageIndex)
    End Sub
    ''' <summary>
    ''' Returns the page number of the first item in the active element. The loop exits after one
    ''' item. If the element has no items, the function returns the Integer default of 0.
    ''' </summary>
    Private Function GetCurrentPageForExerciseSet() As Integer
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        Dim activeDataElement As Element = activeSection.AcquireActiveDataElement()
        For Each thisItem As Items.Item In activeDataElement.Items
            GetCurrentPageForExerciseSet = thisItem.PageNumber
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Searches pages in order and returns the first page that has an element segment belonging to
    ''' both the active section and the active element. If no segment matches, the result is 0.
    ''' </summary>
    Private Function GetCurrentPageForDesignElement() As Integer
        For Each thisPage As Page In Me.DocumentPages.Pages
            For Each segmentThat As PageSectionSegment In thisPage.SectionSegments
                If segmentThat.SectionIndex = Me.DocumentData.ActiveDataSectionIndex Then
                    For Each column As PageSectionColumn In segmentThat.Columns

                        For Each element As PageElementSegment In column.ElementSegments
                            ' DataElementIndex is compared with the active element index of the
                            ' active section, so segments of other sections were already filtered
                            ' out by the SectionIndex test above.
                            If element.DataElementIndex = Me.AcquireActiveDataSection.ActiveDataElementIndex Then
                                Return element.PageNumber
                            End If
                        Next
                    Next

                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Returns the page of the first section segment whose SectionIndex equals the active section
    ''' index, which is the page where that section begins. If none is found, the result is 0.
    ''' </summary>
    Private Function GetCurrentPageForSection() As Integer
        For Each page As Page In Me.DocumentPages.Pages
            For Each segment As PageSectionSegment In page.SectionSegments
                If segment.SectionIndex = Me.DocumentData.ActiveDataSectionIndex Then
                    Return segment.PageNumber
                End If

            Next
        Next
    End Function
    ''' <summary>
    ''' Numbers elements per list name by appending the name to m_setNumbering and counting how
    ''' often it appears. For example, with calls for "A", "B" and "A", the array becomes [A, B, A,
    ''' Nothing] and the third key is "A 2".
    ''' </summary>
    Friend Function GetElementKey(ByVal elementListName As String) As String
        'add the current list name to the unique numbering array
        i += 1
        ' ReDim Preserve to index i gives i + 1 slots. The name goes into slot i - 1, leaving the
        ' last slot empty until the next call.
        ReDim Preserve m_setNumbering(i)
        m_setNumbering(i - 1) = elementListName

        Dim idx As Integer
        Dim occurence As Integer
        ' The name was just stored, so at least one match is always counted and the suffix starts
        ' at 1.
        For idx = 0 To m_setNumbering.Length - 1
            If m_setNumbering(idx) = elementListName Then
                occurence += 1
                ' The count is stored in the String return variable through implicit conversion
                ' and is read again below to build "name count".
                GetElementKey = occurence
            End If
        Next
        GetElementKey = elementListName & " " & GetElementKey
    End Function

    ''' <summary>
    ''' Clones the selected section or element before deleting it. DeleteObject disposes a removed
    ''' element, so the returned copy must not share that instance. The branch is chosen by the
    ''' ObjectType of SelectedObject.
    ''' </summary>
    Friend Function CutSelectedObject() As DocObject
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If Me.DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            Dim clipboard As Section = CType(activeSection.Clone, Section)
            Me.DeleteObject()
            Return clipboard
        Else
            Dim selectedElement As Element = activeSection.AcquireActiveDataElement
            Dim clipboard As Element = CType(selectedElement.Clone, Element)
            Me.DeleteObject()
            Return clipboard
        End If
    End Function
    ''' <summary>
    ''' Returns a clone of the selected section or active element without changing the document, or
    ''' Nothing when there is no active section.
    ''' </summary>
    Friend Function CopyActiveObject() As DocObject
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If activeSection Is Nothing Then Return Nothing
        If Me.DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            Dim clipboard As Section = CType(activeSection.Clone, Section)
            Return clipboard
        Else
            Dim selectedElement As Element = activeSection.AcquireActiveDataElement
            Dim clipboard As Element = CType(selectedElement.Clone, Element)
            Return clipboard
        End If
    End Function
    ''' <summary>
    ''' Clones the clipboard object again on each paste, so one copy can be pasted many times
    ''' without sections or elements sharing instances. Sections are inserted around the active
    ''' section by position; elements go into the active section through PasteNewElement. The wait
    ''' cursor is shown for the whole operation.
    ''' </summary>
    Friend Sub PasteObject(ByVal clipboardObject As DocObject, _
                            ByVal position As Enumerations.PastePositionEnumeration)
        If clipboardObject Is Nothing Then Exit Sub
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If clipboardObject.ObjectType = ObjectTypeEnumeration.Section Then
            'convert the clipboard object to a section
            Dim clipboardSection As Section = CType(clipboardObject, Section)
            Dim newSection As Section = CType(clipboardSection.Clone(), Section)
            'add it to the sections
            If position = PastePositionEnumeration.PasteAfter Then
                ' For PasteAfter, the pasted section goes after the active one and the index moves
                ' forward onto it, or it becomes section 0 in an empty document.
                If Me.DocumentData.Sections.Count < 1 Then
                    Me.DocumentData.Sections.Add(newSection)
                    Me.DocumentData.ActiveDataSectionIndex = 0
                Else
                    Me.DocumentData.Sections.InsertAfter(Me.DocumentData.ActiveDataSectionIndex, newSection)
                    Me.DocumentData.ActiveDataSectionIndex += 1
                End If
            Else
                ' For PasteBefore the active index is left as it is, and whatever section is then
                ' read at that index becomes the selection below.
                Me.DocumentData.Sections.InsertBefore(Me.DocumentData.ActiveDataSectionIndex, newSection)
            End If
            Dim activeSection As Section = Me.AcquireActiveDataSection()
            'set the selected object to the active section
            Me.DocumentData.SelectedObject = CType(activeSection, DocObject)
            'set the active element of the active section
            If activeSection.DataElements.Count > 0 Then
                ' The first element of the pasted section becomes active, so later element lookups
                ' in it have a valid index.
                activeSection.ActiveDataElementIndex = 0
            End If
            'set the section key (title)
            activeSection.Key = "Section " & CType((activeSection.Index + 1), String) & " " & activeSection.ColumnType
            Me.LoadElementPropertyGrid(activeSection)
            'build the page
            Me.RefreshAllElementsAndBuild()
            Me.CurrentPageIndex = Me.GetCurrentPageForSection

            'draw the page
            Me.DrawPage(Me.CurrentPageIndex)

        Else
            'if the document doesn't have a section, add one
            If Me.DocumentData.Sections.Count < 1 Then
                ' An element can only live in a section, so pasting into an empty document first
                ' creates a one-column section.
                Me.AddSection(SectionTypeEnumeration.OneColumn)
            End If
            Dim activeSection As Section = Me.AcquireActiveDataSection()

            Dim element As Element = CType(clipboardObject, Element)
            ' A pasted element gets a new key like a newly added one, so duplicates are numbered
            ' separately from the original.
            Dim newElement As Element = CType(element.Clone(), Element)
            'set the element key (title)
            newElement.Key = Me.GetElementKey(newElement.Name)
            'add the new element to the active section
            activeSection.PasteNewElement(newElement, position)

            'set the selected object to the new element
            Me.DocumentData.SelectedObject = CType(newElement, DocObject)
            'load the element property grid
            Me.LoadElementPropertyGrid(newElement)
            'build the page
            Me.RefreshAllElementsAndBuild()

            If newElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                'This needs to be done because exercise sets aren't re-generated (redistributed)
                'when they're pasted.
                Me.CurrentPageIndex = Me.GetCurrentPageForExerciseSet
            Else
                Me.CurrentPageIndex = Me.GetCurrentPageForDesignElement
            End If
            'draw the page
            Me.DrawPage(Me.CurrentPageIndex)

        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Removes the selected section or element and picks a new selection at the same index, clamped
    ''' to the last remaining entry. Nothing is selected once the document has no sections. The
    ''' layout is rebuilt but the page is not redrawn here.
    ''' </summary>
    Friend Sub DeleteObject()
        If Me.DocumentData.SelectedObject Is Nothing Then Exit Sub
        If Me.DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            Dim sectionIndex As Integer = Me.DocumentData.ActiveDataSectionIndex
            Me.DocumentData.Sections.RemoveItemAt(sectionIndex)
            ' The index is clamped to the last remaining section. For example, deleting index 2 of
            ' three sections leaves a count of 2, so the index becomes 1; deleting the only
            ' section gives -1.
            If Me.DocumentData.Sections.Count - 1 < sectionIndex Then
                sectionIndex = Me.DocumentData.Sections.Count - 1
            End If
            If sectionIndex > -1 Then
                Me.DocumentData.ActiveDataSectionIndex = sectionIndex
                Dim activeSection As Section = Me.AcquireActiveDataSection()
                ' After a section is deleted, selection falls to the new active section's active
                ' element when it has elements, otherwise to the section itself with its key
                ' refreshed.
                If activeSection.DataElements.Count > 0 Then
                    Dim activeDataElement As Element = activeSection.AcquireActiveDataElement
                    Me.DocumentData.SelectedObject = activeDataElement
                    Me.LoadElementPropertyGrid(activeDataElement)
                Else
                    'if there aren't any elements selected the section
                    Me.DocumentData.SelectedObject = activeSection
                    activeSection.Key = "Section " & CType((activeSection.Index + 1), String) & " " & activeSection.ColumnType
                    Me.LoadElementPropertyGrid(activeSection)
                End If

            Else
                ' With no sections left, the selection and the property grid are cleared.
                Me.DocumentData.SelectedObject = Nothing
                Me.LoadElementPropertyGrid(Nothing)
            End If
        Else
            Dim activeSection As Section = Me.AcquireActiveDataSection()
            Dim elementIndex As Integer = activeSection.ActiveDataElementIndex
            Dim activeDataElement As Element = activeSection.AcquireActiveDataElement
            ' The element reference was taken before removal, so it can still be disposed after it
            ' leaves the collection.
            activeSection.DataElements.RemoveItemAt(elementIndex)
            'tidy up
            activeDataElement.Dispose()
            ' Same clamping as for sections. If the section is now empty, elementIndex becomes -1
            ' and the section itself is selected.
            If activeSection.DataElements.Count - 1 < elementIndex Then
                elementIndex = activeSection.DataElements.Count - 1
            End If
            If elementIndex > -1 Then
                activeSection.ActiveDataElementIndex = elementIndex
                activeDataElement = activeSection.AcquireActiveDataElement
                Me.DocumentData.SelectedObject = activeDataElement
                Me.LoadElementPropertyGrid(activeDataElement)
            Else
                Me.DocumentData.SelectedObject = activeSection
                Me.LoadElementPropertyGrid(activeSection)
            End If

        End If
        'build the page
        Me.RefreshAllElementsAndBuild()

    End Sub
    ''' <summary>
    ''' MoveElementUp returns whether the active element moved. Only then is the element reselected,
    ''' the layout rebuilt, its page found and drawn, and the workspace move buttons updated.
    ''' </summary>
    Public Sub MoveItemUp()
        Dim activeSection As Section = Me.AcquireActiveDataSection
        If activeSection.MoveElementUp() Then
            ' A NullReferenceException anywhere in the refresh is caught and ignored, so the move
            ' stays in the data even if the redraw is skipped.
            Try
                Dim selectedElement As Element = activeSection.AcquireActiveDataElement
                Me.DocumentData.SelectedObject = selectedElement
                Me.LoadElementPropertyGrid(Me.DocumentData.SelectedObject)
                Me.RefreshAllElementsAndBuild()
                ' ElementType is read from SelectedObject, which was just set to the moved
                ' element.
                If Me.DocumentData.SelectedObject.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    'This needs to be done because exercise sets aren't re-generated (redistributed)
                    'when they're moved.
                    Me.CurrentPageIndex = Me.GetCurrentPageForExerciseSet
                Else
                    Me.CurrentPageIndex = Me.GetCurrentPageForDesignElement
                End If
                Me.DrawPage(Me.CurrentPageIndex)

                ' The move buttons are updated after the move so their state matches the element's
                ' new position.
                FormWorkspace.UpdateMoveButtons()
            Catch ex As NullReferenceException
                'do nothing
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Same sequence as MoveItemUp for a downward move, without catching exceptions.
    ''' </summary>
    Public Sub MoveItemDown()
        Dim activeSection As Section = Me.AcquireActiveDataSection
        If activeSection.MoveElementDown() Then
            Dim selectedElement As Element = activeSection.AcquireActiveDataElement
            Me.DocumentData.SelectedObject = selectedElement
            Me.LoadElementPropertyGrid(Me.DocumentData.SelectedObject)
            Me.RefreshAllElementsAndBuild()
            If Me.DocumentData.SelectedObject.ElementType = ElementTypeEnumeration.ExerciseSet Then
                'This needs to be done because exercise sets aren't re-generated (redistributed)
                'when they're moved.
                Me.CurrentPageIndex = Me.GetCurrentPageForExerciseSet
            Else
                Me.CurrentPageIndex = Me.GetCurrentPageForDesignElement
            End If

            Me.DrawPage(Me.CurrentPageIndex)

            FormWorkspace.UpdateMoveButtons()
        End If
    End Sub
#End Region

#Region "Batch Processing of Elements"

    ''' <summary>
    ''' Regenerates only the active element, and only when it is an exercise set. Only the active
    ''' element is then refreshed, not the whole document.
    ''' </summary>
    Friend Sub GenerateSet()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'find the active ExerciseSet and run the generate subroutine
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If Not activeSection Is Nothing Then
            Dim activeExerciseSet As Element = activeSection.AcquireActiveDataElement
            'make sure that we've got an exercise set
            If activeExerciseSet IsNot Nothing AndAlso activeExerciseSet.ElementType = ElementTypeEnumeration.ExerciseSet Then
                ' Advances the progress bar by 2 before the work starts.
                Me.IncrementProgressBar(2)
                Dim currentSet As ExerciseSet = CType(activeExerciseSet, ExerciseSet)
                currentSet.ExerciseSetGenerate()
                Me.RefreshActiveElementAndBuild()
            End If
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Regenerates every exercise set in every section, then does one full rebuild after the loops
    ''' rather than one per set.
    ''' </summary>
    Friend Sub GenerateSets()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.IncrementProgressBar(2)
        'find all of the ExerciseSets and run the generate subroutine
        Dim thisElement As Element
        Dim currentSet As ExerciseSet
        Dim thisSection As Section
        For Each thisSection In Me.DocumentData.Sections
            For Each thisElement In thisSection.DataElements
                If thisElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    currentSet = CType(thisElement, ExerciseSet)
                    currentSet.ExerciseSetGenerate()
                End If
            Next
        Next
        Me.RefreshAllElementsAndBuild()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Shuffles the active exercise set and refreshes only that element. It exits quietly when
    ''' there is no active section or the active element is not an exercise set.
    ''' </summary>
    Friend Sub ShuffleSet()
        'find the active ExerciseSet and run the shuffle subroutine
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If activeSection Is Nothing Then Exit Sub
        Dim activeExerciseSet As Element = activeSection.AcquireActiveDataElement
        If activeExerciseSet Is Nothing OrElse activeExerciseSet.ElementType <> ElementTypeEnumeration.ExerciseSet Then
            Exit Sub
        End If
        Me.IncrementProgressBar(2)
        Dim currentSet As ExerciseSet = CType(activeExerciseSet, ExerciseSet)
        currentSet.Shuffle()
        Me.RefreshActiveElementAndBuild()
    End Sub

    ''' <summary>
    ''' Shuffles every exercise set in the document, then does a single full rebuild.
    ''' </summary>
    Friend Sub ShuffleSets()
        Me.IncrementProgressBar(2)
        'find all of the ExerciseSets and run the shuffle subroutine
        Dim thisElement As Element
        Dim currentSet As ExerciseSet
        Dim thisSection As Section
        For Each thisSection In Me.DocumentData.Sections
            For Each thisElement In thisSection.DataElements
                If thisElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    currentSet = CType(thisElement, ExerciseSet)
                    currentSet.Shuffle()
                End If
            Next
        Next
        Me.RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' Sets the answer bank visibility of every exercise set to the same value, then rebuilds all
    ''' elements so the layout reflects the change.
    ''' </summary>
    Friend Sub ShowAnswerBanks(ByVal visible As Boolean)
        Me.IncrementProgressBar(2)
        'find all of the ExerciseSets and set the visible property
        Dim thisElement As Element
        Dim currentSet As ExerciseSet
        Dim thisSection As Section
        For Each thisSection In Me.DocumentData.Sections
            For Each thisElement In thisSection.DataElements
                If thisElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    currentSet = CType(thisElement, ExerciseSet)
                    currentSet.AnswerBank.Visible = visible
                End If
            Next
        Next
        Me.RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' Same guards as ShuffleSet. It calls ExerciseSetUpdate on the active exercise set instead of
    ''' regenerating it, then refreshes only that element.
    ''' </summary>
    Friend Sub UpdateSet()
        'This method is only for the FrameCaption and, possibly, NumberedList classes
        'find the active ExerciseSet and run the update subroutine
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If activeSection Is Nothing Then Exit Sub
        Dim activeExerciseSet As Element = activeSection.AcquireActiveDataElement
        If activeExerciseSet Is Nothing OrElse activeExerciseSet.ElementType <> ElementTypeEnumeration.ExerciseSet Then
            Exit Sub
        End If
        Me.IncrementProgressBar(2)
        Dim currentSet As ExerciseSet = CType(activeExerciseSet, ExerciseSet)
        currentSet.ExerciseSetUpdate()
        Me.RefreshActiveElementAndBuild()
    End Sub
    ''' <summary>
    ''' Same guards as UpdateSet, but it runs ExerciseSetUpdateSecondary on the active exercise set.
    ''' </summary>
    Friend Sub UpdateSetSecondary()
        'This method is only for the FrameCaption and, possibly, NumberedList classes
        'find the active ExerciseSet and run the secondary update subroutine
        Dim activeSection As Section = Me.AcquireActiveDataSection()
        If activeSection Is Nothing Then Exit Sub
        Dim activeExerciseSet As Element = activeSection.AcquireActiveDataElement
        If activeExerciseSet Is Nothing OrElse activeExerciseSet.ElementType <> ElementTypeEnumeration.ExerciseSet Then
            Exit Sub
        End If
        Me.IncrementProgressBar(2)
        Dim currentSet As ExerciseSet = CType(activeExerciseSet, ExerciseSet)
        currentSet.ExerciseSetUpdateSecondary()
        Me.RefreshActiveElementAndBuild()
    End Sub
#End Region

#Region "View Handling"

    ''' <summary>
    ''' Toggles the answer key flag and redraws the current page. No rebuild is needed because only
    ''' the drawing changes.
    ''' </summary>
    Friend Sub ShowKey()
        'redraw the page to show the Answer Key
        If Me.m_answerKey = False Then
            Me.m_answerKey = True
        Else
            Me.m_answerKey = False
        End If
        Me.DrawPage(Me.CurrentPageIndex)
    End Sub
    Public Sub SaveItemOptions()
        ' Options are saved only when the save-options check box is ticked. Each section's options
        ' are saved before those of its elements.
        If Me.CheckBoxSaveOptions.Checked Then
            For Each section As Section In Me.DocumentData.Sections
                Me.SaveSectionOptions(section)
                For Each element As Element In section.DataElements
                    Me.SaveElementOptions(element)
                Next
            Next
        End If
    End Sub
#End Region

#End Region

End Class
