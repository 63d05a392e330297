' Turns the document's sections into numbered, paginated pages, and saves or loads a single
' section as a standalone XML "design group" file. BuildDocument rebuilds every display section
' from DocumentData, calls SetDocumentNumbering (which uses NumberByRow and NumberByColumn) before
' pagination, then redraws the page and reports duplicate exercises. Saving writes the active data
' section and a thumbnail of it from the current page into a .dsg file under the user's documents
' folder. Loading parses such a file, builds one section from it, inserts it after the active
' section and rebuilds the document.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio5.Commands
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.ItemSpecifications
Imports ZallaLor.MathResourceStudio5.Paging
Imports ZallaLor.MathResourceStudio5.Printing
Imports ZallaLor.MathResourceStudio5.SectionSpecifications
Imports ZallaLor.MathResourceStudio5.Serialization
Imports ZallaLor.MathResourceStudio5.WindowControls

Partial Public Class UDocument
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Gives every exercise its visible number according to the document's numbering system and
    ''' style, and must run after the display sections are built so the exercises it updates are the
    ''' ones being shown.
    ''' </summary>
    Private Sub SetDocumentNumbering()
        Dim numberFormatString As String = String.Empty
        Dim drawInCircle As Boolean

        ' The style picks the text after the number: Period gives "3.", Parenthesis gives "3)",
        ' and Circle gives a bare "3" drawn inside a circle. Any other style leaves an empty
        ' suffix and no circle.
        Select Case DocumentData.Properties.NumberingStyle
            Case NumberingStyle.Period
                numberFormatString = "."
            Case NumberingStyle.Parenthesis
                numberFormatString = ")"
            Case NumberingStyle.Circle
                numberFormatString = String.Empty
                drawInCircle = True
        End Select

        Dim nextNumber As Integer
        Dim tempElement As Element
        Dim tempSection As Section
        Dim tempExerciseSet As ExerciseSet
        Dim tempExercise As Exercise
        Dim exerciseSetCount As Integer

        Select Case DocumentData.Properties.Numbering
            ' With no numbering, every exercise gets an empty number and no circle.
            Case NumberingSystemEnumeration.None
                For Each tempSection In DocumentData.Sections
                    For Each tempElement In tempSection.DataElements
                        If tempElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            tempExerciseSet = CType(tempElement, ExerciseSet)
                            For Each tempExercise In tempExerciseSet.Items
                                tempExercise.SetExerciseNumber(String.Empty, False)
                            Next
                            exerciseSetCount += 1
                        End If
                    Next
                Next
            ' Document numbering runs one counter across all sections. It is reset to zero only at
            ' a section marked RestartNumbering, so the first exercise of that section becomes 1
            ' again.
            Case NumberingSystemEnumeration.Document
                For Each tempSection In DocumentData.Sections
                    If tempSection.RestartNumbering Then nextNumber = 0
                    ' Sets in column 0 are numbered first and sets in column 1 second, so in a
                    ' two-column section every left-column number comes before every right-column
                    ' number. Sets with any other column index get no new number in this mode.
                    For Each tempElement In tempSection.DataElements
                        If tempElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            tempExerciseSet = CType(tempElement, ExerciseSet)
                            If tempExerciseSet.AssignedColumnIndex = 0 Then
                                If tempExerciseSet.Numbering.Direction = NumberingDirectionEnumeration.ByRow Then
                                    nextNumber = NumberByRow(tempExerciseSet, nextNumber, numberFormatString, drawInCircle)
                                Else
                                    nextNumber = NumberByColumn(tempExerciseSet, nextNumber, numberFormatString, drawInCircle)
                                End If
                            End If
                        End If
                    Next
                    For Each tempElement In tempSection.DataElements
                        If tempElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            tempExerciseSet = CType(tempElement, ExerciseSet)
                            If tempExerciseSet.AssignedColumnIndex = 1 Then
                                If tempExerciseSet.Numbering.Direction = NumberingDirectionEnumeration.ByRow Then
                                    nextNumber = NumberByRow(tempExerciseSet, nextNumber, numberFormatString, drawInCircle)
                                Else
                                    nextNumber = NumberByColumn(tempExerciseSet, nextNumber, numberFormatString, drawInCircle)
                                End If
                            End If
                        End If
                    Next
                Next
            ' Each exercise set starts again at 1, because the counter passed in is always 0. The
            ' returned value is not carried into the next set.
            Case NumberingSystemEnumeration.ExerciseSet
                For Each tempSection In DocumentData.Sections
                    For Each tempElement In tempSection.DataElements
                        If tempElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            tempExerciseSet = CType(tempElement, ExerciseSet)
                            If tempExerciseSet.Numbering.Direction = NumberingDirectionEnumeration.ByRow Then
                                nextNumber = NumberByRow(tempExerciseSet, 0, numberFormatString, drawInCircle)
                            Else
                                nextNumber = NumberByColumn(tempExerciseSet, 0, numberFormatString, drawInCircle)
                            End If
                        End If
                    Next
                Next
            ' Letter-only numbering clears every exercise number, the same as the None case.
            Case NumberingSystemEnumeration.ExerciseSetLetterOnly
                For Each tempSection In DocumentData.Sections
                    For Each tempElement In tempSection.DataElements
                        If tempElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            tempExerciseSet = CType(tempElement, ExerciseSet)
                            For Each tempExercise In tempExerciseSet.Items
                                tempExercise.SetExerciseNumber(String.Empty, False)
                            Next
                            exerciseSetCount += 1
                        End If
                    Next
                Next
        End Select
    End Sub

    ''' <summary>
    '''     Traverse each item by row starting at counter + 1.
    ''' </summary>
    ''' <returns>Last number used.</returns>
    Private Shared Function NumberByRow(ByVal exerciseSet As ExerciseSet, ByVal counter As Integer, _
                                        ByVal decoration As String, ByVal drawInCircle As Boolean) As Integer
        ' Numbers exercises in list order. For example, counter 4 with three items gives 5, 6 and
        ' 7 and returns 7, which the caller passes on as the start for the next set.
        Dim exercise As Exercise
        For Each exercise In exerciseSet.Items
            counter += 1
            exercise.SetExerciseNumber(CType(counter, String) & decoration, drawInCircle)
        Next
        Return counter
    End Function

    ''' <summary>
    '''     Traverse each item by column starting at counter + 1.
    ''' </summary>
    ''' <returns>Last number used.</returns>
    Private Shared Function NumberByColumn(ByVal exerciseSet As ExerciseSet, ByVal counter As Integer, _
                                           ByVal decoration As String, ByVal drawInCircle As Boolean) As Integer
        ' Numbers run down the columns of a grid that is filled row by row, with MyExercisesPerRow
        ' items per row. A value of 0 or less is treated as 1, which gives plain list order.
        Dim columnCount As Integer = Math.Max(exerciseSet.MyExercisesPerRow, 1)
        Dim rowCount As Integer
        Dim itemCount As Integer
        Dim itemsPerColumn As Integer = 0
        Dim itemIndex As Integer = 0
        Dim exercise As Exercise
        For itemCount = 0 To exerciseSet.Items.Count - 1
            counter += 1
            ' itemIndex jumps by columnCount to move down one grid column. When it passes the end
            ' of the list, it wraps to the top of the next column (rowCount, which counts grid
            ' columns here). For example, 7 items and 3 per row visit items 0,3,6,1,4,2,5, so the
            ' first grid row reads 1, 4, 6.
            exercise = CType(exerciseSet.Items.Item(itemIndex), Exercise)
            exercise.SetExerciseNumber(CType(counter, String) & decoration, drawInCircle)
            itemsPerColumn += 1
            itemIndex = columnCount * itemsPerColumn + rowCount
            If itemIndex > exerciseSet.Items.Count - 1 Then
                itemsPerColumn = 0
                rowCount += 1
                itemIndex = columnCount * itemsPerColumn + rowCount
            End If
        Next
        Return counter
    End Function

    ''' <summary>
    ''' Builds one warning that lists each exercise set with duplicates pending as "Key:  count". It
    ''' shows the warning only if at least one set qualifies.
    ''' </summary>
    Friend Sub ShowDuplicatesWarning()
        Dim message As String = String.Empty
        Dim duplicates As String = String.Empty
        Dim newline As String = ControlChars.NewLine

        message = My.Resources.MessageDuplicateExercises _
                  & newline & newline

        For Each dataSection As Section In DocumentData.Sections
            Dim element As Element
            For Each element In dataSection.DataElements
                If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As ExerciseSet = CType(element, ExerciseSet)
                    ' A set is reported only when it has both duplicate flags set and its messages
                    ' are not blocked. Clearing ShowDuplicates stops the same set from being
                    ' reported on the next rebuild unless the flag is set again.
                    If Not exerciseSet.BlockMessages And exerciseSet.ShowDuplicateWarning And exerciseSet.ShowDuplicates Then
                        exerciseSet.ShowDuplicates = False
                        duplicates += exerciseSet.Key & ":  " & exerciseSet.DuplicateCount & newline
                    End If
                End If
            Next
        Next

        If duplicates <> String.Empty Then
            message = message & duplicates
            MessageBox.Show(message, My.Application.Info.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, _
                            Utilities.GetMessageBoxOptions)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole visual document from DocumentData. It throws away all display sections
    ''' and pages first, so nothing from a previous build survives.
    ''' </summary>
    Private Sub BuildDocument()
        DocumentDisplay.Sections.Clear()

        DocumentPages.Pages.Clear()
        DocumentPages.ConstructHeader(DocumentData.Properties.Header)
        DocumentPages.ConstructFooter(DocumentData.Properties.Footer)
        ' Header and footer are built before the first empty page is added, so that page and the
        ' pages made during pagination can use them.
        DocumentPages.AddNewPage()

        Dim displaySection As DisplaySection
        For Each dataSection As Section In DocumentData.Sections
            ' Each data section maps to exactly one display section that takes its layout,
            ' spacing, colour and page-break settings, all sized to the page's inside width.
            displaySection = New DisplaySection(dataSection.SectionType, DocumentPages.PageInsideWidth, _
                                                dataSection.Padding, dataSection.Border, dataSection.ColumnSpacing, _
                                                dataSection.ColumnWidth, dataSection.Index, _
                                                dataSection.BackgroundColor, dataSection.StartOnNewPage)
            Dim element As Element
            Select Case dataSection.SectionType
                Case SectionTypeEnumeration.OneColumn
                    'load the element into the visual parts of the exercise set.
                    For Each element In dataSection.DataElements
                        element.AddToDisplayColumn(displaySection.Columns(0))
                    Next
                Case SectionTypeEnumeration.TwoColumn
                    'load the element into the visual parts of the exercise set.
                    For Each element In dataSection.DataElements
                        ' Elements with a column index other than 0 go to the right-hand column.
                        If element.AssignedColumnIndex = 0 Then
                            element.AddToDisplayColumn(displaySection.Columns(0))
                        Else
                            element.AddToDisplayColumn(displaySection.Columns(1))
                        End If
                    Next
                ' Auto-column sections are loaded into their first column only, the same as
                ' one-column sections.
                Case SectionTypeEnumeration.AutoColumn
                    For Each element In dataSection.DataElements
                        element.AddToDisplayColumn(displaySection.Columns(0))
                    Next
            End Select
            displaySection.TakePrintFlagsFromClasses(dataSection)
            DocumentDisplay.Sections.Add(displaySection)
        Next
        'number the document.
        SetDocumentNumbering()
        'paginate the document.
        For Each displaySection In DocumentDisplay.Sections
            ' Numbering has already been applied above, so sections are placed on pages with their
            ' final exercise numbers.
            DocumentPages.AddDisplaySectionToPages(displaySection)
        Next

        ' An index that no longer fits falls back to the last page. For example, index 5 with
        ' three pages becomes 2.
        If Not IsValidPageIndex(CurrentPageIndex) Then CurrentPageIndex = Me.DocumentPages.Pages.Count - 1
        DrawPage(CurrentPageIndex)
        ' Every rebuild marks the document as changed and refreshes the save button.
        IsChanged = True

        FormWorkspace.UpdateSaveButton()

        ShowDuplicatesWarning()
    End Sub

    ''' <summary>
    ''' Returns False for any index outside 0 to Pages.Count - 1, because a Function that ends
    ''' without a Return gives False.
    ''' </summary>
    Private Function IsValidPageIndex(ByVal pageIndex As Integer) As Boolean
        If pageIndex >= 0 AndAlso pageIndex <= DocumentPages.Pages.Count - 1 Then
            Return True
        End If
    End Function

#Region "Save Design group"

    ''' <summary>
    '''     Creates a new design object using the provided information then saves it in the user's
    '''     Design Objects folder.
    ''' </summary>
    ''' <returns>True if successful; false otherwise.</returns>
    Public Function SaveDesignGroup() As Boolean
        ' An empty documents path means there is nowhere to save, so the method gives up before
        ' asking the user anything.
        Dim docsPath As String = FileUtilities.AcquireValriTecDocumentsPath()
        If docsPath = String.Empty Then
            Return False
        End If
        Dim designGroupsPath As String = docsPath & _
                                         "\Design Objects"

        ' Each failure to create the folder is reported with the exception text and returns False,
        ' so no dialog is shown.
        If Not (Directory.Exists(designGroupsPath)) Then
            Try
                Directory.CreateDirectory(designGroupsPath)
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As NotSupportedException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As PathTooLongException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As DirectoryNotFoundException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As IOException
                Utilities.ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            End Try
        End If

        Dim thumbnail As Image = Nothing
        'get a preview image for a current page.
        Dim previewRenderingRatio As Decimal
        ' Zoom is a percentage, so a zoom of 150 renders the preview at a ratio of 1.5.
        previewRenderingRatio = Zoom * 0.01
        ' A page with no section segments has nothing to preview or save. The gallery button is
        ' collapsed so the user sees the warning.
        If DocumentPages.Pages(CurrentPageIndex).SectionSegments.Count = 0 Then
            FormWorkspace.ButtonItemDesignGallery.Expanded = False
            Utilities.ShowWarningMessage("No section selected.")
            Return False
        End If

        Dim segment As PageSectionSegment
        ' The thumbnail comes from the active section's segment on the current page. If that
        ' section is not on this page, the thumbnail stays Nothing and the dialog opens without a
        ' preview.
        For Each segment In DocumentPages.Pages(CurrentPageIndex).SectionSegments
            If (segment.SectionIndex = AcquireActiveDataSection.Index) Then
                thumbnail = ImageUtilities.GetDesignGroupThumbnail(segment, previewRenderingRatio, 120, 120)
                Exit For
            End If
        Next

        Dim form As New FormAddDesignObject
        form.PictureBoxThumbnail.Image = thumbnail
        Dim result As DialogResult = form.ShowDialog()
        If (result = Windows.Forms.DialogResult.OK) Then
            ' The file name is the text typed in the dialog plus ".dsg". File.Create replaces any
            ' existing design group with that name.
            Dim designGroupName As String = designGroupsPath & "\" & form.TextBoxName.Text & ".dsg"
            form.Dispose()
            Dim fs As FileStream
            Try
                ' Any failure to create the file returns False without a message.
                fs = File.Create(designGroupName)
            Catch ex As ArgumentNullException
                Return False
            Catch ex As ArgumentException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            Catch ex As NotSupportedException
                Return False
            Catch ex As DirectoryNotFoundException
                Return False
            Catch ex As PathTooLongException
                Return False
            Catch ex As FileNotFoundException
                Return False
            Catch ex As IOException
                Return False
            End Try

            WriteDesignGroup(fs)
            fs.Close()
            ' A cancelled dialog falls through and returns the default False after the form is
            ' disposed.
            Return True
        End If
        form.Dispose()
    End Function

    Private Sub DeleteDesignGroup(ByVal path As String)
        'path is the design group name.
        Dim designGroupsPath As String = FileUtilities.AcquireValriTecDocumentsPath() & _
                                         "\Design Objects"
    End Sub

    ''' <summary>
    ''' Writes the design group as indented UTF-16 XML: a root DesignGroup element that holds the
    ''' application info, a Sections element with only the active data section, and then the
    ''' thumbnail. The stream is closed here once the writer is flushed.
    ''' </summary>
    Private Function WriteDesignGroup(ByVal fs As FileStream) As Boolean
        Dim writer As New XmlTextWriter(fs, Encoding.Unicode)
        writer.Formatting = Formatting.Indented
        writer.Indentation = 4
        writer.WriteStartDocument()

        ' Three resource strings are written as XML comments ahead of the root element.
        writer.WriteComment(My.Resources.TextCompanyWebsite)
        writer.WriteComment(My.Resources.TextCompanyEmail)
        writer.WriteComment(My.Resources.MessageXMLWarning)
        writer.WriteStartElement("DesignGroup", "http://www.zallalor.com")
        ' The helper writers return the writer they were given, and each one is assigned back so
        ' all output goes through the same writer.
        writer = WriteApplicationInfo(writer)
        writer.WriteStartElement("Sections", "http://www.zallalor.com")
        writer = AcquireActiveDataSection.WriteElement(writer)
        writer.WriteEndElement()
        writer = WriteDesignGroupThumbnail(writer)

        writer.WriteEndElement()
        writer.WriteEndDocument()

        writer.Flush()
        fs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Renders the thumbnail again at write time, using the same zoom ratio and 120 by 120 size as
    ''' the dialog preview, and stores it as Base64 text.
    ''' </summary>
    Private Function WriteDesignGroupThumbnail(ByVal writer As XmlTextWriter) As XmlTextWriter
        'get a preview image for a current page.
        Dim previewRenderingRatio As Decimal
        Dim thumbnail As Image = Nothing
        previewRenderingRatio = Zoom * 0.01
        Dim segment As PageSectionSegment
        ' Only the first segment of the active section on the current page is used. If none
        ' matches, no Thumbnail element is written.
        For Each segment In DocumentPages.Pages(CurrentPageIndex).SectionSegments
            If (segment.SectionIndex = AcquireActiveDataSection.Index) Then
                thumbnail = ImageUtilities.GetDesignGroupThumbnail(segment, previewRenderingRatio, 120, 120)

                ' A failed render leaves out the Thumbnail element but still ends the search.
                If thumbnail IsNot Nothing Then
                    writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
                    writer.WriteElementString("image", ImageUtilities.ImageToBase64String(thumbnail))
                    writer.WriteEndElement()
                End If
                Return writer
            End If
        Next
        Return writer
    End Function

#End Region

#Region "Open Design Group"

    ''' <summary>
    ''' Reads a .dsg file and inserts the section it describes after the active section. It returns
    ''' False if the file cannot be opened, is not valid XML, or has application info that is
    ''' rejected.
    ''' </summary>
    Public Function LoadDesignGroup(ByVal filePath As String) As Boolean
        Dim fs As FileStream = Nothing
        ' The template flag is set before any check, so it stays set even when loading fails.
        m_isTemplate = True

        'firstly, let's open the file to read its contents and display the information it contains.
        'try to open the file in read/write mode first. if it fails, try to open it in readOnly model.
        Dim openMessage As String = Utilities.OpenFileStreamReadWrite(fs, filePath)

        ' Read/write access is tried first and read-only only if that fails. Only when both fail
        ' is the user warned, with the reason from the second attempt.
        If (openMessage <> String.Empty) Then
            openMessage = Utilities.OpenFileStreamReadOnly(fs, filePath)
            If (openMessage <> String.Empty) Then
                Utilities.ShowWarningMessage(My.Resources.MessageDesignGroupCannotBeOpened & " " & openMessage)
                Return False
            End If
        End If

        Dim xmlDoc As New XmlDocument()
        ' With no resolver, the parser does not fetch external DTDs or entities named in the file.
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(fs)
        Catch xmlException As XmlException
            Utilities.ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened & " " & _
                                         xmlException.Message & " " & xmlException.StackTrace)
            'close the file.
            fs.Close()
            'return false indicating failure.
            Return False
        End Try

        Dim xmlNav As XPathNavigator = xmlDoc.CreateNavigator()

        Dim sectionIterator As XPathNodeIterator
        Dim nodeIterator As XPathNodeIterator

        Try
        ' Only the first Info element in the namespace is checked. An Info element with no child
        ' elements is skipped instead of being rejected.
        sectionIterator = xmlNav.SelectDescendants("Info", "http://www.zallalor.com", True)
        sectionIterator.MoveNext()
        nodeIterator = sectionIterator.Current.SelectChildren(XPathNodeType.Element)
        If nodeIterator.Count > 0 Then
            If Not ReadApplicationInfo(nodeIterator) Then
                'close the file.
                fs.Close()
                Return False
            End If
        End If

        ' The children of the first Sections element are the section nodes passed to
        ' ReadDesignGroupSection, which also inserts the result and rebuilds the document.
        sectionIterator = xmlNav.SelectDescendants("Sections", "http://www.zallalor.com", True)
        sectionIterator.MoveNext()
        nodeIterator = sectionIterator.Current.SelectChildren(XPathNodeType.Element)
        If nodeIterator.Count > 0 Then
            ReadDesignGroupSection(nodeIterator)
        End If
        fs.Close()
        Return True
        Finally
            fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds a Section from each child of the Sections element. Each layout is recognised by
    ''' either of two element names.
    ''' </summary>
    Friend Sub ReadDesignGroupSection(ByVal iterator As XPathNodeIterator)
        Dim sectionIterator As XPathNodeIterator
        Dim sectionNode As XPathNodeIterator
        Dim sectionName As String = String.Empty
        Dim newSection As Section = Nothing
        While (iterator.MoveNext)
            sectionNode = iterator.Current.SelectChildren(XPathNodeType.Element)
            sectionName = sectionNode.Current.Name
            Select Case sectionName
                Case "SectionOneColumn", "OneColumn"
                    'create a new one column section.
                    newSection = New OneColumnSection()
                Case "SectionTwoColumn", "TwoColumn"
                    'create a new two column section.
                    newSection = New TwoColumnSection()
                Case "SectionAutoFlow", "AutoColumn"
                    newSection = New AutoColumnSection()
                ' An unknown section name leaves the method at once, so nothing from the file is
                ' inserted, not even sections already read in this loop.
                Case Else
                    Exit Sub
            End Select

            newSection.ReadElement(sectionNode)

            ' Elements are read from the first Elements descendant of the section node, and only
            ' if it has child elements.
            sectionIterator = sectionNode.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
            sectionIterator.MoveNext()
            Dim elementNode As XPathNodeIterator = sectionIterator.Current.SelectChildren(XPathNodeType.Element)
            If elementNode.Count > 0 Then
                ReadElements(elementNode, newSection)
            End If
        End While

        ' newSection is replaced on each pass, so only the last section read is set up and
        ' inserted.
        SetupAfterDesignGroupOpen(newSection)
        LoadDesignGroupSection(newSection)
    End Sub

    ''' <summary>
    ''' Inserts the loaded section right after the active one and makes it the active and selected
    ''' section. With no active section it is appended and becomes index 0. For example, active
    ''' index 2 puts the new section at 3 and moves the active index to 3.
    ''' </summary>
    Private Sub LoadDesignGroupSection(ByVal newSection As Section)
        Dim insertSection As Section = AcquireActiveDataSection()
        If insertSection IsNot Nothing Then
            DocumentData.Sections.InsertAfter(insertSection.Index, newSection)
            DocumentData.ActiveDataSectionIndex += 1
        Else
            DocumentData.Sections.Add(newSection)
            DocumentData.ActiveDataSectionIndex = 0
        End If
        DocumentData.SelectedObject = newSection

        ' The active section is looked up again so the bar shows the inserted section with a
        ' 1-based number, such as "Section 4" for index 3.
        insertSection = AcquireActiveDataSection()
        Bar1.Text = "Section " & CType(insertSection.Index + 1, String) & " " & insertSection.ColumnType
        CheckBoxSaveOptions.Enabled = True

        ' The rebuild has to come before the page lookup, because the pages that hold the new
        ' section exist only after pagination.
        RefreshActiveElementAndBuild()
        CurrentPageIndex = GetCurrentPageForSection()
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Prepares loaded elements for this document. Each element gets the new section's index and a
    ''' key made by GetElementKey from its name instead of keeping one from the file. It is then set
    ''' up for the current page inside width.
    ''' </summary>
    Friend Sub SetupAfterDesignGroupOpen(ByVal newSection As Section)
        Dim element As Element
        For Each element In newSection.DataElements
            element.SectionIndex = newSection.Index
            element.Key = GetElementKey(element.Name)
            element.SetupAfterOpen(DocumentPages.PageInsideWidth)
        Next
    End Sub

#End Region
End Class
