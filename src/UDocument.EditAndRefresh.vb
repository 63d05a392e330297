' Turns user and main-form actions into changes on the document data and then rebuilds the
' laid-out pages. A point on a page is hit-tested from the page down through section segments,
' columns, element segments and items to pick an editor. Property-grid, font, color and
' answer-line changes instead walk every section's data elements. Each path ends in one of three
' refresh routines that differ only in which elements they refresh; all three recompute numbering,
' call BuildDocument and then AddUndo, in that order. Shared drawing helpers paint section
' brackets, dashed column outlines and triangular column arrows, scaling unzoomed coordinates by a
' zoom factor.
Imports ZallaLor.MathResourceStudio5.DocData
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.MyMath

Partial Public Class UDocument
    Inherits System.Windows.Forms.UserControl

#Region "/* DEPRECATED SECTION */"

    ''' <summary>
    ''' Draws a dashed outline for every column of a section segment, plus a three-stroke bracket in
    ''' the left margin whose color marks the segment's state. Segment geometry is unzoomed and is
    ''' scaled here by zoom.
    ''' </summary>
    Public Sub DrawSectionIndicator(ByVal graphics As Graphics, ByVal zoom As Single, ByVal sectionSegment As PageSectionSegment)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim indicatorColor As Color
        Dim activeSection As DocData.Section = AcquireActiveDataSection()
        ' When a section itself is the selected object, only that section's segment is drawn in
        ' SteelBlue. Otherwise the active data section's segment gets Orchid. Every other segment
        ' is LightGray in both cases.
        If DocumentData.SelectedObject.ObjectType = Enumerations.ObjectTypeEnumeration.Section Then
            If sectionSegment.SectionIndex = DocumentData.SelectedObject.Index Then
                indicatorColor = Color.SteelBlue
            Else
                indicatorColor = Color.LightGray
            End If
        Else
            If sectionSegment.SectionIndex = activeSection.Index Then
                indicatorColor = Color.Orchid
            Else
                indicatorColor = Color.LightGray
            End If
        End If


        For Each column As PageSectionColumn In sectionSegment.Columns
            Dim indicatorLeft As Integer = CType(column.Left * zoom, Integer)
            Dim indicatorTop As Integer = CType(column.Top * zoom, Integer)
            Dim iWidth As Integer = CType(column.Width * zoom, Integer)
            Dim iHeight As Integer = CType(column.Height * zoom, Integer)
            ' A new dashed pen is created and disposed for each column. The pattern 1, 2 draws one
            ' unit on and two off, measured in multiples of the pen width.
            Dim dP As New Pen(Color.DarkGray, 1)
            With dP
                .DashPattern = New Single() {1.0F, 2.0F}
            End With
            Dim rect As New Rectangle(indicatorLeft, indicatorTop, iWidth, iHeight)
            graphics.DrawRectangle(dP, rect)
            dP.Dispose()
        Next

        ' The bracket spans x 6 to 16 before zoom: a top tick, a vertical bar over the segment's
        ' full height, and a bottom tick. At zoom 1.5 with Top 100 and Height 40, the bar runs at
        ' x 9 from y 150 to 210, and the ticks reach x 24.
        Dim p As New Pen(indicatorColor, 2)
        Dim x1 As Single = 6.0F * zoom
        Dim x2 As Single = 16 * zoom
        Dim y1 As Single = sectionSegment.Top * zoom
        Dim y2 As Single = sectionSegment.Top * zoom
        graphics.DrawLine(p, x1, y1, x2, y2)

        x1 = 6 * zoom
        x2 = 6 * zoom
        y1 = sectionSegment.Top * zoom
        y2 = (sectionSegment.Top + sectionSegment.Height) * zoom
        graphics.DrawLine(p, x1, y1, x2, y2)

        x1 = 6 * zoom
        x2 = 16 * zoom
        y1 = (sectionSegment.Top + sectionSegment.Height) * zoom
        y2 = (sectionSegment.Top + sectionSegment.Height) * zoom
        graphics.DrawLine(p, x1, y1, x2, y2)

        p.Dispose()

    End Sub

    ''' <summary>
    ''' Marks a column with SteelBlue arrows outside one of its edges. All geometry stays unzoomed
    ''' until DrawArrow scales it, and the arrows are 9 units wide and 16 tall.
    ''' </summary>
    Public Shared Sub DrawActiveColumnIndicator(ByVal graphics As Graphics, ByVal zoom As Single, ByVal column As PageSectionColumn, ByVal columnIndex As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If column Is Nothing Then Throw New ArgumentNullException("column")
        'ALL VALUES CONSIDERED UNZOOMED
        '------------------------------------------------------
        Dim indicatorHeight As Integer = 16
        Dim indicatorWidth As Integer = 9
        Dim indicatorLeft As Integer
        Dim indicatorTop As Integer
        Dim columnHeight As Integer = column.Height
        Dim pointLeft As Boolean
        ' For column 0, the arrow's base sits 14 units left of the column and its tip points right
        ' to 5 units short of the edge. Any other index mirrors this: the base sits 14 units past
        ' the right edge and the tip points back to 5 units past it.
        If columnIndex = 0 Then
            indicatorLeft = column.Left - indicatorWidth - 5
        Else
            indicatorLeft = column.Left + column.Width + 5 + indicatorWidth
            indicatorTop = column.Top
            pointLeft = True
        End If
        ' The arrow count grows with column height. Under 50 there is one centered arrow; from 50
        ' to 200 there is one at the top and one at the bottom; over 200 there are top, middle and
        ' bottom arrows. For Top 100 and Height 40, the single arrow's top is 100 + (20 - 8) =
        ' 112.
        If columnHeight < 50 Then
            indicatorTop = column.Top + ((column.Height \ 2) - (indicatorHeight \ 2))
            DrawArrow(graphics, zoom, indicatorLeft, indicatorTop, indicatorWidth, indicatorHeight, pointLeft)
        ElseIf columnHeight >= 50 AndAlso columnHeight <= 200 Then
            indicatorTop = column.Top
            DrawArrow(graphics, zoom, indicatorLeft, indicatorTop, indicatorWidth, indicatorHeight, pointLeft)
            indicatorTop = column.Top + column.Height - indicatorHeight
            DrawArrow(graphics, zoom, indicatorLeft, indicatorTop, indicatorWidth, indicatorHeight, pointLeft)
        ElseIf columnHeight > 200 Then
            indicatorTop = column.Top
            DrawArrow(graphics, zoom, indicatorLeft, indicatorTop, indicatorWidth, indicatorHeight, pointLeft)
            indicatorTop = column.Top + ((column.Height \ 2) - (indicatorHeight \ 2))
            DrawArrow(graphics, zoom, indicatorLeft, indicatorTop, indicatorWidth, indicatorHeight, pointLeft)
            indicatorTop = column.Top + column.Height - indicatorHeight
            DrawArrow(graphics, zoom, indicatorLeft, indicatorTop, indicatorWidth, indicatorHeight, pointLeft)
        End If

    End Sub

    ''' <summary>
    ''' Fills a SteelBlue triangle whose base is a vertical edge at startX, running from startY to
    ''' startY + triangleBase. Its tip lies triangleHeight to the right, or to the left when
    ''' pointLeft is set, at half the base height. Column indicators pass width 9 as triangleHeight
    ''' and height 16 as triangleBase.
    ''' </summary>
    Public Shared Sub DrawArrow(ByVal graphics As Graphics, ByVal zoom As Single, ByVal startX As Integer, ByVal startY As Integer, ByVal triangleHeight As Integer, ByVal triangleBase As Integer, ByVal pointLeft As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim fillBrush As New SolidBrush(Color.SteelBlue)

        Dim xOffset As Integer = triangleBase \ 2

        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        ' Each scaled Single product is converted to Integer on assignment, so the points land on
        ' whole pixels. With startX 86, startY 112, zoom 1 and pointing right, the path runs
        ' (86,112) to (95,120) to (86,128), and CloseFigure joins it back to the start.
        Using triangle As New System.Drawing.Drawing2D.GraphicsPath
            If Not pointLeft Then
                x1 = (startX * zoom)
                y1 = (startY * zoom)
                x2 = ((startX + triangleHeight) * zoom)
                y2 = ((startY + xOffset) * zoom)
                triangle.AddLine(x1, y1, x2, y2)
                x1 = ((startX + triangleHeight) * zoom)
                y1 = ((startY + xOffset) * zoom)
                x2 = (startX * zoom)
                y2 = ((startY + triangleBase) * zoom)
                triangle.AddLine(x1, y1, x2, y2)
            Else
                x1 = (startX * zoom)
                y1 = (startY * zoom)
                x2 = ((startX - triangleHeight) * zoom)
                y2 = ((startY + xOffset) * zoom)
                triangle.AddLine(x1, y1, x2, y2)
                x1 = ((startX - triangleHeight) * zoom)
                y1 = ((startY + xOffset) * zoom)
                x2 = (startX * zoom)
                y2 = ((startY + triangleBase) * zoom)
                triangle.AddLine(x1, y1, x2, y2)
            End If
            triangle.CloseFigure()
            graphics.FillPath(fillBrush, triangle)
        End Using

        fillBrush.Dispose()

    End Sub

#End Region

#Region "Edit"

    ''' <summary>
    ''' Finds the item under a point and opens its editor. Points above the header band's bottom
    ''' less 15 units open the header dialog, and points below the footer band's top plus 10 open
    ''' the footer dialog. Otherwise the search descends through section segment, column, element
    ''' segment and item against zoomed bounds, and the first editable item hit ends the method.
    ''' </summary>
    Private Sub EditExercise(ByVal pageIndex As Integer, ByVal x As Integer, ByVal y As Integer, ByVal shiftDown As Boolean)
        'pageIndex is 0-based
        'x,y are unadjusted for zoom and in screen values
        Dim item As Items.Item = Nothing
        Dim element As Element = Nothing
        Dim sectionSegment As PageSectionSegment = Nothing
        Dim column As PageSectionColumn = Nothing
        Dim elementSegment As PageElementSegment = Nothing
        Dim page As Page = DocumentPages.Pages(pageIndex)
        ' Zoom is a percentage, so 150 becomes 1.5. With InsideTop 50 and HeaderHeight 100, the
        ' header test is y < (50 + 100 - 15) * 1.5 = 202.5, so a point at y 200 opens the header
        ' dialog.
        Dim iZoom As Single = CType(Me.Zoom * 0.01, Single)

        If y < ((page.InsideTop + page.HeaderHeight - 15) * iZoom) Then
            'edit header
            FormWorkspace.OpenHeaderFooterDialog(True)
            Exit Sub
        ElseIf y > ((page.InsideTop + page.InsideHeight - page.FooterHeight + 10) * iZoom) Then
            'edit footer
            FormWorkspace.OpenHeaderFooterDialog(False)
            Exit Sub
        End If

        Dim success As Boolean

        For Each sectionSegment In page.SectionSegments
            ' Section and column tests use strict bounds, while element segments include their
            ' edges. A point lying exactly on a column border therefore matches no column.
            If y > (sectionSegment.Top * iZoom) And y < ((sectionSegment.Top + sectionSegment.Height) * iZoom) Then
                For Each column In sectionSegment.Columns
                    If x > (column.Left * iZoom) And x < ((column.Left + column.Width) * iZoom) Then
                        For Each elementSegment In column.ElementSegments
                            If y >= (elementSegment.Top * iZoom) And y <= ((elementSegment.Top + elementSegment.Height) * iZoom) And x >= (elementSegment.Left * iZoom) And x <= ((elementSegment.Left + elementSegment.Width) * iZoom) Then
                                For Each item In elementSegment.Items
                                    If x > (item.Left * iZoom) And x < ((item.Left + item.Width) * iZoom) _
                                    AndAlso y > (item.Top * iZoom) And y < ((item.Top + item.Height) * iZoom) Then
                                        Select Case item.ItemType
                                            Case Enumerations.ItemTypeEnumeration.Exercise, Enumerations.ItemTypeEnumeration.Image, Enumerations.ItemTypeEnumeration.TextLine
                                                Try
                                                    ' The element is looked up by the item's
                                                    ' ElementIndex in the active data section. An
                                                    ' out-of-range index leaves the Select, and the loop
                                                    ' moves on to the next item.
                                                    element = AcquireActiveDataSection.DataElements(item.ElementIndex)
                                                Catch ex As ArgumentOutOfRangeException
                                                    Exit Select
                                                End Try
                                                ' Design elements are edited through the same
                                                ' property id the grid's first edit button uses;
                                                ' other elements edit the specific item that was
                                                ' hit. Only a reported success triggers the rebuild
                                                ' and grid refresh, but the method returns either
                                                ' way.
                                                If element.ElementType = Enumerations.ElementTypeEnumeration.DesignElement Then
                                                    success = element.EditItem(Enumerations.PropertyIdEnumeration.ButtonEditElement1)
                                                Else
                                                    success = element.EditItem(item)
                                                End If
                                                If success Then
                                                    RefreshActiveElementAndBuild()
                                                    Me.ElementPropertyGrid.Refresh()
                                                End If
                                                Exit Sub
                                            ' Instruction items edit the owning exercise set's
                                            ' instruction text in a modal text editor. The text is
                                            ' written back and the document rebuilt only when the
                                            ' dialog returns OK. Elements that are not exercise
                                            ' sets do nothing, but they still end the method.
                                            Case Enumerations.ItemTypeEnumeration.Instructions
                                                Try
                                                    element = AcquireActiveDataSection.DataElements(item.ElementIndex)
                                                Catch ex As ArgumentOutOfRangeException
                                                    Exit Select
                                                End Try
                                                If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                                                    Dim exerciseSet As ExerciseSet = CType(element, ExerciseSet)
                                                    Dim textEditor As New Dialogs.FormTextEditor
                                                    textEditor.MyText = exerciseSet.Instructions.Text
                                                    If textEditor.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                                        exerciseSet.Instructions.Text = textEditor.MyText
                                                        RefreshActiveElementAndBuild()
                                                        Me.ElementPropertyGrid.Refresh()
                                                    End If
                                                    textEditor.Dispose()
                                                End If
                                                Exit Sub
                                        End Select
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Reports the active element's type, treating a missing active section or element as
    ''' DesignElement.
    ''' </summary>
    Private Function GetActiveElementType() As Enumerations.ElementTypeEnumeration
        Dim activeSection As DocData.Section = Me.AcquireActiveDataSection()
        If activeSection Is Nothing Then Return Enumerations.ElementTypeEnumeration.DesignElement
        Dim activeElement As Element = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Return Enumerations.ElementTypeEnumeration.DesignElement
        Return activeElement.ElementType
    End Function

    ''' <summary>
    ''' Returns 0 when there is no active section or no active element.
    ''' </summary>
    Public Function AcquireActiveColumnWidth() As Integer
        Dim activeSection As DocData.Section = Me.AcquireActiveDataSection()
        If activeSection Is Nothing Then Return 0
        Dim activeElement As Element = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Return 0
        ' The width of the display column BuildDocument lays the element out in: the second column
        ' of a two-column section when the element's AssignedColumnIndex is not 0, else the first.
        Dim displaySection As DisplaySection = DocumentDisplay.Sections(activeSection.Index)
        If activeSection.SectionType = Enumerations.SectionTypeEnumeration.TwoColumn AndAlso activeElement.AssignedColumnIndex <> 0 Then
            Return displaySection.Columns(1).Width
        End If
        Return displaySection.Columns(0).Width
    End Function

#Region "RESPONDS TO METHODS ON THE MAIN FORM"

    ''' <summary>
    ''' Font changes go through RefreshAllElementsAndBuild, so every element runs Refresh before
    ''' layout. The color changes below rebuild without refreshing any element.
    ''' </summary>
    Public Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As Font)
        IncrementProgressBar(2)
        For Each section As DocData.Section In DocumentData.Sections
            For Each element As DocData.Element In section.DataElements
                ' Each element gets its own copy, since an element disposes its font when deleted.
                element.ApplyFontChange(applyChangeTo, DirectCast(newFont.Clone, Font))
            Next
        Next
        RefreshAllElementsAndBuild()
    End Sub

    Public Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As Color)
        ' The same Color is handed to every element; being a structure, it is passed by value and
        ' needs no per-element clone, unlike the font above.
        For Each section As DocData.Section In DocumentData.Sections
            For Each element As DocData.Element In section.DataElements
                element.ApplyFontColorChange(applyChangeTo, newColor)
            Next
        Next
        RefreshNoElementsAndBuild()
    End Sub

    ''' <summary>
    ''' Only exercise-set elements receive the key color; other element types are left unchanged.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal newColor As Color)
        For Each section As DocData.Section In DocumentData.Sections
            For Each element As DocData.Element In section.DataElements
                If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    element.ApplyKeyColorChange(newColor)
                End If
            Next
        Next
        RefreshNoElementsAndBuild()
    End Sub

    'These are used to change the document properties
    'To acquire document properties, use Me.DocumentData.properties.xxxx

    Private Sub OnDocumentRefresh(ByVal sender As Object, ByVal e As MyEventArgs)
        IncrementProgressBar(2)
        RefreshActiveElementAndBuild()
    End Sub

    ''' <summary>
    ''' Moves one page forward when e.NextPage is set and one page back otherwise, then rebuilds
    ''' with only the active element refreshed.
    ''' </summary>
    Private Sub OnChangePage(ByVal sender As Object, ByVal e As ChangePageEventArgs)
        IncrementProgressBar(2)
        If e.NextPage Then
            CurrentPageIndex += 1
        Else
            CurrentPageIndex -= 1
        End If
        RefreshActiveElementAndBuild()
    End Sub

    Private Sub OnExerciseSetGenerate(ByVal sender As Object, ByVal e As MyEventArgs)
        GenerateSet()
    End Sub

    Private Sub OnExerciseSetUpdate(ByVal sender As Object, ByVal e As MyEventArgs)
        UpdateSet()
    End Sub

    Private Sub OnExerciseSetUpdateSecondary(ByVal sender As Object, ByVal e As MyEventArgs)
        UpdateSetSecondary()
    End Sub

    ''' <summary>
    ''' Maps the property grid's three edit-button ids to EditElement1 through EditElement3 and
    ''' sends any other id to EditItem. Nothing happens without an active section and an active
    ''' element. On success, focus returns to this control before the rebuild.
    ''' </summary>
    Private Sub OnEdit(ByVal sender As Object, ByVal e As EditEventArgs)
        'THIS IS FOR THE PROPERTY GRID ONLY
        Dim activeSection As DocData.Section = Me.AcquireActiveDataSection
        If activeSection Is Nothing Then Exit Sub
        Dim activeElement As Element = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Exit Sub
        Select Case e.PropertyId
            Case Enumerations.PropertyIdEnumeration.ButtonEditElement1
                If activeElement.EditElement1() Then
                    Me.Focus()
                    RefreshActiveElementAndBuild()
                End If
            Case Enumerations.PropertyIdEnumeration.ButtonEditElement2
                If activeElement.EditElement2() Then
                    Me.Focus()
                    RefreshActiveElementAndBuild()
                End If
            Case Enumerations.PropertyIdEnumeration.ButtonEditElement3
                If activeElement.EditElement3() Then
                    Me.Focus()
                    RefreshActiveElementAndBuild()
                End If
            Case Else
                If activeElement.EditItem(e.PropertyId) Then
                    Me.Focus()
                    RefreshActiveElementAndBuild()
                End If
        End Select

    End Sub


#End Region

#Region "Exercise Set Properties"

    ''' <summary>
    ''' Sets answer-line visibility on every exercise set and rebuilds without refreshing elements.
    ''' It then refreshes the property grid so the grid shows the new value.
    ''' </summary>
    Public Sub ApplySetAnswerLines(ByVal visible As Boolean)
        Dim element As Element
        Dim exerciseSet As ExerciseSet
        For Each section As DocData.Section In DocumentData.Sections
            For Each element In section.DataElements
                If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    exerciseSet = CType(element, ExerciseSet)
                    exerciseSet.ApplySetAnswerLines(visible)
                End If
            Next
        Next
        RefreshNoElementsAndBuild()
        Me.ElementPropertyGrid.Refresh()
    End Sub

#End Region

#Region "REFRESHING"

    ''' <summary>
    ''' The collapse, expand and save-options controls are enabled exactly when the document has at
    ''' least one section.
    ''' </summary>
    Private Sub EnableElementOptionsButtons(ByVal sectionsCount As Integer)
        'Sections
        If sectionsCount > 0 Then
            Me.ToolStripButtonCollapseAll.Enabled = True
            Me.ToolStripButtonExpandAll.Enabled = True
            Me.ToolStripButtonSaveOptions.Enabled = True
            Me.CheckBoxSaveOptions.Enabled = True
        Else
            Me.ToolStripButtonCollapseAll.Enabled = False
            Me.ToolStripButtonExpandAll.Enabled = False
            Me.ToolStripButtonSaveOptions.Enabled = False
            Me.CheckBoxSaveOptions.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' All three refresh routines keep the same order: buttons, numbering, build, then undo.
    ''' Numbering is recomputed before BuildDocument, and AddUndo runs only after the build. This
    ''' one first calls Refresh on every element of every section.
    ''' </summary>
    Public Sub RefreshAllElementsAndBuild()
        EnableElementOptionsButtons(DocumentData.Sections.Count)
        SetDocumentNumberingWidth()
        IncrementProgressBar(2)
        For Each section As DocData.Section In DocumentData.Sections
            For Each element As DocData.Element In section.DataElements
                element.Refresh()
            Next
        Next
        IncrementProgressBar(2)
        BuildDocument()
        IncrementProgressBar(2)
        AddUndo()
        HideProgressBar()
    End Sub

    ''' <summary>
    ''' Refreshes only the active element. With no active section or element, the refresh step is
    ''' skipped, but the document is still rebuilt and an undo entry is added.
    ''' </summary>
    Public Sub RefreshActiveElementAndBuild()
        EnableElementOptionsButtons(DocumentData.Sections.Count)
        SetDocumentNumberingWidth()
        Dim activeSection As DocData.Section = Me.AcquireActiveDataSection()
        IncrementProgressBar(2)
        Dim activeElement As Element
        If Not activeSection Is Nothing Then
            activeElement = activeSection.AcquireActiveDataElement()
            If Not activeElement Is Nothing Then
                activeElement.Refresh()
            End If
        End If
        IncrementProgressBar(2)
        BuildDocument()
        IncrementProgressBar(2)
        AddUndo()
        HideProgressBar()
    End Sub

    ''' <summary>
    ''' Rebuilds from the data as it stands, without calling Refresh on any element; the color and
    ''' answer-line changes above use this path.
    ''' </summary>
    Public Sub RefreshNoElementsAndBuild()
        EnableElementOptionsButtons(DocumentData.Sections.Count)
        IncrementProgressBar(2)
        SetDocumentNumberingWidth()
        IncrementProgressBar(2)
        BuildDocument()
        IncrementProgressBar(2)
        AddUndo()
        HideProgressBar()
    End Sub

    Public Shared Sub HideProgressBar()
    End Sub

    Public Shared Sub IncrementProgressBar(ByVal increment As Integer)
    End Sub

#Region "Document Numbering"

    ''' <summary>
    ''' Assigns each exercise set its numbering letter and width according to the document's
    ''' numbering system. It visits sections and their elements in stored order and touches only
    ''' exercise sets.
    ''' </summary>
    Private Sub SetDocumentNumberingWidth()
        Dim elementNumberString As String = String.Empty
        Dim elementCounter As Integer = 1
        Dim elementNumberingCharacter As String = String.Empty
        Dim element As Element
        Dim exerciseSet As ExerciseSet
        Dim letterCounter As Integer

        ' Circle style, and any style not listed, leave the suffix empty, so only Period and
        ' Parenthesis add a character.
        Select Case DocumentData.Properties.NumberingStyle
            Case Enumerations.NumberingStyle.Period
                elementNumberingCharacter = "."
            Case Enumerations.NumberingStyle.Parenthesis
                elementNumberingCharacter = ")"
            Case Enumerations.NumberingStyle.Circle
                elementNumberingCharacter = ""
        End Select

        Select Case DocumentData.Properties.Numbering
            Case Enumerations.NumberingSystemEnumeration.None
                For Each section As DocData.Section In DocumentData.Sections
                    For Each element In section.DataElements
                        If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(element, ExerciseSet)
                            exerciseSet.Instructions.NumberingLetter = String.Empty
                            exerciseSet.SetNumberingWidthNone(elementNumberingCharacter)
                        End If
                    Next
                Next
            ' The counter starts at 1, and each set returns the value to continue from. Numbers
            ' therefore run on across sets and sections instead of restarting.
            Case Enumerations.NumberingSystemEnumeration.Document
                For Each section As DocData.Section In DocumentData.Sections
                    For Each element In section.DataElements
                        If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(element, ExerciseSet)
                            exerciseSet.Instructions.NumberingLetter = String.Empty
                            elementCounter = exerciseSet.SetNumberingWidthDocument(elementNumberingCharacter, elementCounter)
                        End If
                    Next
                Next
            ' letterCounter starts at 0 and is raised before use, so the first set gets
            ' GetLetterForNumber(1) followed by the style character. Lettering continues across
            ' sections.
            Case Enumerations.NumberingSystemEnumeration.ExerciseSet
                For Each section As DocData.Section In DocumentData.Sections
                    For Each element In section.DataElements
                        If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(element, ExerciseSet)
                            letterCounter += 1
                            exerciseSet.Instructions.NumberingLetter = Utilities.GetLetterForNumber(letterCounter) & elementNumberingCharacter
                            exerciseSet.SetNumberingWidthExerciseSet(elementNumberingCharacter)
                        End If
                    Next
                Next
            ' Within each section, column 0 sets are lettered before column 1 sets. The letter
            ' always takes ". " rather than the style character, which still goes to the width
            ' calculation. With sets stored as column 1, column 0, column 1, the column 0 set gets
            ' number 1 and the others get 2 and 3. Sets in any other column are skipped.
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly
                For Each section As DocData.Section In DocumentData.Sections
                    For Each element In section.DataElements
                        If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet AndAlso element.AssignedColumnIndex = 0 Then
                            exerciseSet = CType(element, ExerciseSet)
                            letterCounter += 1
                            exerciseSet.Instructions.NumberingLetter = Utilities.GetLetterForNumber(letterCounter) & ". "
                            exerciseSet.SetNumberingWidthLetterOnly(elementNumberingCharacter)
                        End If
                    Next
                    For Each element In section.DataElements
                        If element.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet AndAlso element.AssignedColumnIndex = 1 Then
                            exerciseSet = CType(element, ExerciseSet)
                            letterCounter += 1
                            exerciseSet.Instructions.NumberingLetter = Utilities.GetLetterForNumber(letterCounter) & ". "
                            exerciseSet.SetNumberingWidthLetterOnly(elementNumberingCharacter)
                        End If
                    Next
                Next
        End Select
    End Sub

#End Region

#End Region

End Class
