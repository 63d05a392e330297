Option Explicit On
Option Strict On

Imports System.Drawing.Imaging
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor


Partial Public Class UDocument
    Inherits System.Windows.Forms.UserControl

#Region " Data Members "

#End Region

#Region " UI Members "

#End Region

#Region " Populate Document Methods "

    Private Function LoadDocumentProperties() As Boolean

        ' Page Color
        Dim ua As System.Drawing.Color = FormWorkspace.AppSettings.KeyColor
        DocumentData.Properties.MyKeyColor = ua

        ' Numbering
        DocumentData.Properties.Numbering = FormWorkspace.AppSettings.Numbering
        DocumentData.Properties.NumberingStyle = FormWorkspace.AppSettings.NumberingStyle

    End Function

    Private Function LoadDefaultHeaderProperties() As Boolean

        ' A clone is stored rather than the shared application default instance.
        DocumentData.Properties.Header = DirectCast(FormWorkspace.AppSettings.DefaultDocumentHeaderProperties.Clone(), DocumentHeaderProperties)

    End Function

    Private Function LoadDefaultFooterProperties() As Boolean

        ' A clone is stored rather than the shared application default instance.
        DocumentData.Properties.Footer = DirectCast(FormWorkspace.AppSettings.DefaultDocumentFooterProperties.Clone(), DocumentFooterProperties)

    End Function

    Friend Sub SetupAfterOpenFromFile()

        ' Update the progress bar
        IncrementProgressBar(2)

        ' Hide the picture box on the scrollable panel used for the doc
        PictureBoxDocument.Hide()

        ' Load the default printer and page settings used
        SetPrinterAndPageSettings()

        ' Add handlers for the document
        AddHandlers()

        ' Make sure every element calls SetupAfterOpen so that a new unique key is assigned
        For Each Section As ZallaLor.MathResourceStudio5.DocData.Section In DocumentData.Sections
            For Each Element As ZallaLor.MathResourceStudio5.DocData.Element In Section.DataElements
                ' Keys are reassigned after every load, so keys from the file are never reused.
                ' The key must be set before SetupAfterOpen runs.
                Element.Key = GetElementKey(Element.Name)
                Element.SetupAfterOpen(DocumentPages.PageInsideWidth)
            Next
        Next

        ' Acquire the active data section index and element index
        If (DocumentData.Sections.Count > 0) Then
            ' The first element of the first section is selected. If that section is empty, the
            ' section itself is selected. With no sections, SelectedObject is left unchanged.
            DocumentData.ActiveDataSectionIndex = 0
            Dim activeSection As ZallaLor.MathResourceStudio5.DocData.Section = AcquireActiveDataSection()
            If (activeSection.DataElements.Count > 0) Then
                activeSection.ActiveDataElementIndex = 0
                Dim selectedElement As ZallaLor.MathResourceStudio5.DocData.Element = activeSection.AcquireActiveDataElement()
                DocumentData.SelectedObject = selectedElement
                ' Load property grid of selected element
                LoadElementPropertyGrid(selectedElement)
            Else
                DocumentData.SelectedObject = activeSection
            End If
        End If

        ' Update all page elements and build the document
        RefreshAllElementsAndBuild()

        ' The document should not be yet marked as changed
        IsChanged = False

    End Sub

#End Region

#Region " Read Document Methods "

    Public Function Open(ByVal filePath As String, ByVal isTemplate As Boolean) As Boolean

        Dim fs As System.IO.FileStream = Nothing

        ' Only new documents will be marked as a template
        m_isTemplate = isTemplate

        ' Open the file
        Dim errorType As String
        ' Read-write is tried first; read-only is the fallback, so a file that cannot be opened
        ' for writing still opens. The warning appears only when both attempts return a non-empty
        ' error text.
        errorType = Utilities.OpenFileStreamReadWrite(fs, filePath)
        If errorType <> String.Empty Then
            errorType = Utilities.OpenFileStreamReadOnly(fs, filePath)
            If errorType <> String.Empty Then
                Utilities.ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened + " " + errorType)
                Return False
            End If
        End If

        ' Create a new xml document class and load the file
        Dim xmlDoc As New XmlDocument
        ' External DTDs and entities are not resolved, so loading a worksheet never fetches
        ' outside resources.
        xmlDoc.XmlResolver = Nothing

        Try
            xmlDoc.Load(fs) ' Loads the stream based on the encoding we set in the file
        Catch ex As XmlException
            Utilities.ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened + " " + ex.Message + " " + ex.StackTrace)
            fs.Close()
            Return False
        End Try

        ' The file is open so increment the progress bar
        IncrementProgressBar(2)

        ' Create the navigator for this xml document
        Dim navigator As XPathNavigator = xmlDoc.CreateNavigator

        ' Gather the application information used to save this document
        Dim iterator As XPathNodeIterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
        ' Only the first matching Info element is used. The same holds for Properties and Sections
        ' below.
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        ' AndAlso skips ReadApplicationInfo when Info has no children. Only a False result aborts,
        ' and the stream is closed and the progress bar hidden first.
        If iterator.Count > 0 AndAlso ReadApplicationInfo(iterator) = False Then
            fs.Close()
            HideProgressBar()
            Return False
        End If

        ' Gather the properties for this document
        iterator = navigator.SelectDescendants("Properties", "http://www.zallalor.com", True)
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' load the document header information
        If iterator.Count > 0 Then
            ReadDocumentProperties(iterator)
        End If

        ' Create a node iterator and gather all of the sections
        iterator = navigator.SelectDescendants("Sections", "http://www.zallalor.com", True)
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Load the sections
        If iterator.Count > 0 Then
            ' Sections are appended to DocumentData.Sections, which is not cleared here.
            Me.ReadSections(iterator)
        End If

        ' All done with the file
        fs.Close()

        Return True

    End Function

    Private Shared Function ReadApplicationInfo(ByVal iterator As XPathNodeIterator) As Boolean

        While iterator.MoveNext
            Select Case iterator.Current.Name
                Case "application"
                Case "versionMajor"
                Case "versionMinor"
                Case "versionBuild"
                Case "versionRevision"
            End Select
        End While

        Return True

    End Function

    Private Function ReadDocumentProperties(ByVal iterator As XPathNodeIterator) As Boolean

        ' Read the properties of the document
        DocumentData.Properties.ReadProperties(iterator)

        ' Read the page settings of the document
        DocumentPages.PrintSettings.ReadProperties(iterator)

    End Function

    Friend Sub ReadSections(ByVal iterator As XPathNodeIterator)

        ' Create temps
        Dim myElementName As String = String.Empty
        Dim newSectionIterator As XPathNodeIterator
        Dim newSection As ZallaLor.MathResourceStudio5.DocData.Section = Nothing

        ' Iterate through the sections
        While iterator.MoveNext

            ' Acquire the section info
            newSectionIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' Before MoveNext, Current still refers to the node the children were selected from,
            ' so this is the section's own tag name, not its first child's.
            myElementName = newSectionIterator.Current.Name

            ' Assign the new section
            Select Case myElementName
                ' Older and newer tag names map to the same section type. Any unknown name falls
                ' back to a one-column section instead of failing the open.
                Case "SectionOneColumn", "OneColumn"
                    newSection = New DocData.OneColumnSection
                Case "SectionTwoColumn", "TwoColumn"
                    newSection = New DocData.TwoColumnSection
                Case "SectionAutoFlow", "AutoColumn"
                    newSection = New DocData.AutoColumnSection
                Case Else
                    newSection = New DocData.OneColumnSection
            End Select

            ' Gather the section info
            newSection.ReadElement(newSectionIterator)

            ' Get the elements
            Dim elementIterator As XPathNodeIterator = newSectionIterator.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
            elementIterator.MoveNext()
            elementIterator = elementIterator.Current.SelectChildren(XPathNodeType.Element)

            If elementIterator.Count > 0 Then

                ' Load the elements
                Me.ReadElements(elementIterator, newSection)

            End If

            ' Add the new section
            DocumentData.Sections.Add(newSection)

            ' Set the active index to this section
            DocumentData.ActiveDataSectionIndex = newSection.Index

        End While

    End Sub

    Friend Sub ReadElements(ByVal iterator As XPathNodeIterator, _
                            ByVal newSection As ZallaLor.MathResourceStudio5.DocData.Section)

        Dim newElement As ZallaLor.MathResourceStudio5.DocData.Element = Nothing
        Dim elementIterator As XPathNodeIterator
        Dim myElementName As String = String.Empty

        ' Iterate through the section elements
        While iterator.MoveNext

            ' Acquire the info for an element
            elementIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' As with sections, this reads the element's own tag name because MoveNext has not
            ' been called on the child iterator yet.
            myElementName = elementIterator.Current.Name

            ' Assign the new element
            Select Case myElementName
                Case "LineElement"
                    newElement = New DocData.LineElement
                Case "TextBlockElement"
                    newElement = New DocData.TextElement
                Case "TitleElement"
                    newElement = New DocData.TitleElement
                Case "ImageElement"
                    newElement = New DocData.ImageElement
                Case "EpigraphElement", "QuoteElement"
                    ' m_isTemplate is assigned at the start of Open, so it must be set before
                    ' ReadSections reaches here.
                    newElement = New DocData.EpigraphElement(m_isTemplate)
                Case "CustomTextElement"
                    newElement = New DocData.EpigraphElement(m_isTemplate)
                Case "LineSpace", "LineSpaceElement"
                    newElement = New DocData.LineSpaceElement
                Case "NumberLineElement"
                    newElement = New DocData.NumberLineElement
                Case "FractionLineElement"
                    newElement = New DocData.FractionLineElement
                Case Else
                    ' Names with no built-in element are only created when the current edition
                    ' allows them. Otherwise the element is skipped silently and the section loads
                    ' without it.
                    If IsValidElement(myElementName) Then
                        newElement = GetExerciseSet(myElementName)
                    Else
                        newElement = Nothing ' Prevent elements from being created unless it meets our compiled elements (prevents the appearance of the 'non-existing' sets).
                    End If
            End Select

            If newElement IsNot Nothing Then

                ' Acquire the info for this element
                newElement.ReadElement(elementIterator)

                ' Add the element to the new element list
                newSection.DataElements.Add(newElement)

            End If

        End While

    End Sub

    Private Shared Function GetExerciseSet(ByVal className As String) As ZallaLor.MathResourceStudio5.DocData.Element

        ' The tag name becomes a class name, e.g. "Addition" gives
        ' "ZallaLor.MathResourceStudio5.Addition".
        Dim fullClassName As String = "ZallaLor.MathResourceStudio5." + className
        fullClassName = HandleClassNameChanges(fullClassName)
        Return DirectCast(Utilities.CreateInstance(fullClassName), ZallaLor.MathResourceStudio5.DocData.Element)

    End Function

    Private Function IsValidElement(ByVal className As String) As Boolean

        ' Is the item supposed to be installed with this version
        Select Case True
            ' Select Case True takes the first flag that is True. If both Facts and Basic are set,
            ' only the Facts list is used. Every other edition accepts any class name.
            Case MyGlobalVariables.Facts
                ' Loop through set references
                For Each reference As SetReference In FormWorkspace.SetReferences.Items
                    If reference.ClassName = className AndAlso reference.FactsSet Then
                        Return True
                    End If
                Next
                Return False
            Case MyGlobalVariables.Basic
                ' Loop through set references
                For Each reference As SetReference In FormWorkspace.SetReferences.Items
                    If reference.ClassName = className AndAlso reference.BasicSet Then
                        Return True
                    End If
                Next
                Return False
            Case Else
                Return True
        End Select

    End Function

    Private Shared Function HandleClassNameChanges(ByVal className As String) As String

        Select Case className
            Case "ZallaLor.MathResourceStudio5.MultipleOperations" ' Also handles the case where it was previously EverythingElse.MultipleOperations
                Return "ZallaLor.MathResourceStudio5.AdvancedOps.MultipleOperations"
            Case Else
                Return className
        End Select

    End Function

#End Region

#Region " Save Document Methods "

    Friend Function Save() As Boolean

        ' Save the problems so that the file path can be acquired by opening a save file dialog
        ' Open a filestream using the path
        If _filePath = String.Empty Then
            ' VB's = treats Nothing as equal to String.Empty, so a document whose path was never
            ' set also goes to Save As.
            Return Me.TrySaveAs
        Else
            Try
                Dim fs As System.IO.FileStream = System.IO.File.Create(_filePath)
                ' On False, SaveDocument has already shown the error message.
                If Me.SaveDocument(fs) Then
                    fs.Close()
                    Return True
                Else
                    fs.Close()
                    Return False
                End If
            Catch ex As ArgumentNullException
                Return TrySaveAs()
            Catch ex As ArgumentException
                Return TrySaveAs()
            Catch ex As UnauthorizedAccessException
                Return TrySaveAs()
            Catch ex As NotSupportedException
                Return TrySaveAs()
            Catch ex As System.IO.DirectoryNotFoundException
                Return TrySaveAs()
            Catch ex As System.IO.PathTooLongException
                Return TrySaveAs()
            Catch ex As System.IO.FileNotFoundException
                Return TrySaveAs()
            Catch ex As System.IO.IOException
                Return TrySaveAs()
            End Try
        End If

    End Function

    Private Function TrySaveAs() As Boolean
        If SaveAs() Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Function SaveAs() As Boolean

        Dim newFilePath As String = Nothing

        ' Open a save file dialog
        Dim saveDialog As New SaveFileDialog
        ' AddExtension with DefaultExt appends ".mrd" when the user types a name without it.
        saveDialog.InitialDirectory = FileUtilities.AcquireDocumentsDirectory
        saveDialog.AddExtension = True
        saveDialog.Filter = "Math Resource Document (*.mrd)|*.mrd"
        saveDialog.CheckPathExists = True
        saveDialog.ValidateNames = True
        saveDialog.OverwritePrompt = True
        saveDialog.DefaultExt = ".mrd"

        ' Store the title of the document
        saveDialog.FileName = Title

        Select Case saveDialog.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                If saveDialog.FileName IsNot Nothing Then
                    newFilePath = saveDialog.FileName
                Else
                    saveDialog.Dispose()
                    Return False
                End If
            Case Else
                saveDialog.Dispose()
                Return False
        End Select

        ' Update the current directory for documents folder
        If System.IO.Path.GetDirectoryName(newFilePath) <> My.Forms.FormWorkspace.AppSettings.DocumentsFolder Then
            My.Forms.FormWorkspace.AppSettings.DocumentsFolder = System.IO.Path.GetDirectoryName(newFilePath)
        End If

        ' Dispose of the dialog
        saveDialog.Dispose()

        ' Make sure the file isn't open first
        If newFilePath <> FilePath AndAlso My.Forms.FormWorkspace.IsOpen(newFilePath) Then
            ' Saving over a file that is open in another document is refused. Saving to this
            ' document's own path is allowed.
            Return False
        End If

        ' To be on the safe side we will create the file instead of opening it
        ' If it exists it will be overwritten or else a new one will be created
        Dim fs As System.IO.FileStream = Nothing
            Try
                fs = System.IO.File.Create(newFilePath)
            Catch ex As ArgumentNullException
                Return False
            Catch ex As ArgumentException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            Catch ex As NotSupportedException
                Return False
            Catch ex As System.IO.DirectoryNotFoundException
                Return False
            Catch ex As System.IO.PathTooLongException
                Return False
            Catch ex As System.IO.FileNotFoundException
                Return False
            Catch ex As System.IO.IOException
                Return False
            End Try
            ' Using closes the stream on every exit from this block, including the Return.
            Using fs

            ' Save the document. On False the path, title and recent documents are left as they were.
            If Not Me.SaveDocumentOrCloseQuietly(fs) Then Return False

            ' Store the path so that the document can be saved again using the save method
            FilePath = newFilePath
            ' The title becomes the file name with its extension, e.g. "Fractions.mrd".
            Title = System.IO.Path.GetFileName(newFilePath)

            ' Save the path to the list of recent documents
            RecentDocumentUtilities.AddToRecentDocuments(FilePath)

            Return True

        End Using

    End Function

    Friend Function SaveAsTemplate() As Boolean

        ' Check for the path existing
        Dim docsPath As String = FileUtilities.AcquireValriTecDocumentsPath()
        If docsPath = String.Empty Then
            Return False
        End If
        Dim documentsPath As String = docsPath + "\Quick Documents"

        If Not System.IO.Directory.Exists(documentsPath) Then
            Try
                System.IO.Directory.CreateDirectory(documentsPath)
            Catch ex As System.UnauthorizedAccessException
                Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " + ex.Message)
                Return False
            Catch ex As System.NotSupportedException
                Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " + ex.Message)
                Return False
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " + ex.Message)
                Return False
            Catch ex As System.IO.PathTooLongException
                Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " + ex.Message)
                Return False
            Catch ex As System.IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " + ex.Message)
                Return False
            Catch ex As System.IO.IOException
                Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " + ex.Message)
                Return False
            End Try
        End If

        ' Pages(0) requires the document to have at least one page.
        Dim firstPage As Page = DocumentPages.Pages(0)
        Dim thumbnail As System.Drawing.Image = Nothing
        ' The thumbnail is 60 by 75 pixels and is darkened before it is shown in the dialog.
        thumbnail = ImageUtilities.GetDocumentThumbnail(firstPage, 60, 75)
        thumbnail = ImageUtilities.DarkenImage(thumbnail)

        ' Open the regular save file dialog
        Dim dialog As New FormAddQuickDocument
        If thumbnail IsNot Nothing Then
            dialog.PictureBox.Image = thumbnail
        End If

        ' Any result other than OK falls through, and the function returns False by default.
        Select Case dialog.ShowDialog
            Case Windows.Forms.DialogResult.OK
                ' The typed name is used as-is. Invalid characters surface as ArgumentException
                ' from File.Create below.
                Dim path As String = documentsPath + "\" + dialog.TextBoxName.Text + ".mrd"
                dialog.Dispose()
                Dim fs As System.IO.FileStream = Nothing
                    Try
                        ' File.Create replaces an existing quick document of the same name without
                        ' asking.
                        fs = System.IO.File.Create(path)
                    Catch ex As ArgumentNullException
                        Return False
                    Catch ex As ArgumentException
                        Return False
                    Catch ex As UnauthorizedAccessException
                        Return False
                    Catch ex As NotSupportedException
                        Return False
                    Catch ex As System.IO.DirectoryNotFoundException
                        Return False
                    Catch ex As System.IO.PathTooLongException
                        Return False
                    Catch ex As System.IO.FileNotFoundException
                        Return False
                    Catch ex As System.IO.IOException
                        Return False
                    End Try
                    Using fs

                    ' Save the document
                    Return Me.SaveDocumentOrCloseQuietly(fs)
                End Using
        End Select
        dialog.Dispose()

    End Function

    ''' <summary>
    ''' On False, SaveDocument has already shown the error message. Closing the stream retries the
    ''' write that failed, so its IOException is not reported a second time.
    ''' </summary>
    Private Function SaveDocumentOrCloseQuietly(ByVal fs As System.IO.FileStream) As Boolean
        If Me.SaveDocument(fs) Then Return True
        Try
            fs.Close()
        Catch ex As System.IO.IOException
        End Try
        Return False
    End Function

    Private Function SaveDocument(ByVal fs As System.IO.FileStream) As Boolean

        '******************************************
        ' Create a document data structure and save
        '******************************************
        Try
            ' Update the progress bar by 2
            IncrementProgressBar(2)

            ' Create the xml text writer for the content
            Dim writer As New XmlTextWriter(fs, System.Text.Encoding.Unicode)

            ' Set the format to Indented
            writer.Formatting = Formatting.Indented

            ' Set indentation to 4
            writer.Indentation = 4

            ' Begin the document
            writer.WriteStartDocument()

            ' Write comments
            writer.WriteComment(My.Resources.TextCompanyWebsite)
            ' These comments come before the root element and are ignored when the file is read
            ' back.
            writer.WriteComment(My.Resources.TextCompanyEmail)
            writer.WriteComment(My.Resources.MessageXMLWarning)

            ' Set the namespace
            writer.WriteStartElement("Document", "http://www.zallalor.com")

            ' Write the application info
            writer = WriteApplicationInfo(writer)

            ' Save the property values
            writer.WriteStartElement("Properties", "http://www.zallalor.com")
            ' Print settings are written inside Properties, so ReadDocumentProperties can read
            ' both from the same Properties children.
            DocumentData.Properties.WriteGeneralProperties(writer)
            DocumentData.Properties.WriteHeaderProperties(writer)
            DocumentData.Properties.WriteFooterProperties(writer)
            DocumentPages.PrintSettings.WriteProperties(writer)
            writer.WriteEndElement()

            ' Begin the sections element
            writer.WriteStartElement("Sections", "http://www.zallalor.com")
            For Each section As ZallaLor.MathResourceStudio5.DocData.Section In DocumentData.Sections
                ' Update the progress bar by 2
                IncrementProgressBar(2)
                ' WriteElement returns the writer to keep using, so its result replaces the local
                ' reference.
                writer = section.WriteElement(writer)
            Next
            writer.WriteEndElement()

            ' Write document thumbnail to file - greyscale version of first page
            WriteDocumentThumbnail(writer)

            ' Update the progress bar by 2
            IncrementProgressBar(2)

            ' End the document
            writer.WriteEndElement()

            ' End the file
            writer.WriteEndDocument()

            ' Flush out the data to the file stream
            writer.Flush()

            ' Hide the progress bar
            HideProgressBar()

            ' Set the documents as saved
            IsChanged = False
            FormWorkspace.UpdateSaveButton()

            ' Return a value indicating success
            Return True

        Catch ex As System.IO.IOException
            Utilities.ShowErrorMessage("Document could not be saved. Reason: " + ex.Message)
        Catch xmlException As XmlException
            Utilities.ShowErrorMessage("Document could not be saved. Reason: " + xmlException.Message)
        Finally
            ' This runs on every path. After a caught IOException or XmlException the message is
            ' shown and the function returns False. Any other exception propagates to the caller.
            HideProgressBar()
        End Try

    End Function

#End Region

End Class
