' Holds the state shared by every section kind: the ordered DataElements list, which element is
' active, layout values, flags, padding, border and background color. The insert and move methods
' all work from ActiveDataElementIndex, and each one stamps the element with this section's Index
' and the active column index. The Clone overload finishes a memberwise copy made by a subclass,
' and Dispose releases the element collection before the base class. Subclasses set SectionType
' and ColumnType and supply the grid and XML members.
Imports System.Drawing
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties
Imports ZallaLor.MathResourceStudio5.Properties.Common
Imports ZallaLor.MathResourceStudio5.Properties.Editors

Namespace DocData
    ''' <summary>
    ''' A collection of elements.
    ''' </summary>
    Public MustInherit Class Section : Inherits DocObject
        Public Property SectionType As SectionTypeEnumeration
        Public Property ColumnType As String = String.Empty
        Public Property PageStart As Integer
        Public Property ActiveSegmentIndex As Integer
        ''' <summary>
        ''' Copied onto each inserted or moved element as its AssignedColumnIndex.
        ''' </summary>
        Public Property ActiveSegmentColumnIndex As Integer

        <System.ComponentModel.Browsable(True), _
           VisualHint.SmartPropertyGrid.ForceEditor(), _
           System.ComponentModel.Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property BackgroundColor As Color = Color.White

        <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
        Public Property RestartNumbering As Boolean

        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", ""), _
        System.ComponentModel.Browsable(True)> _
        Public Property StartOnNewPage As Boolean

        ''' <summary>
        ''' Padding and Border start as new objects for each section and are replaced by copies in
        ''' the Clone overload, so a cloned section does not share them.
        ''' </summary>
        Public Property Padding As New PaddingProperties

        Public Property Border As New BorderProperties
        ''' <summary>
        ''' Read-only to callers, but the Clone overload writes the backing field _dataElements
        ''' directly to give a copy its own collection.
        ''' </summary>
        Public ReadOnly Property DataElements As ElementCollection = New ElementCollection
        Public Property ActiveDataElementIndex As Integer

        ''' <summary>
        ''' The grid's min/max validator keeps this between 0 and 100; the property itself does no
        ''' checking, so code can still assign other values.
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
        Public Property ColumnSpacing As Integer = 16

        ''' <summary>
        ''' As with ColumnSpacing, the 20 to 80 bound is applied only through the grid; the default
        ''' 50 splits the width evenly.
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 20, 80)> _
        Public Property ColumnWidth As Integer = 50

        Protected Sub New()
            Me.ObjectType = ObjectTypeEnumeration.Section
        End Sub

        ''' <summary>
        ''' returns the active data element or nothing
        ''' </summary>
        Public Function AcquireActiveDataElement() As Element
            ' Returns Nothing only for an empty list; otherwise ActiveDataElementIndex must lie
            ' between 0 and Count - 1, because it is used without a further check.
            If Me.DataElements.Count < 1 Then Return Nothing
            Return Me.DataElements(Me.ActiveDataElementIndex)
        End Function

        ''' <summary>
        ''' Sub-origin process to insert data element into collection
        ''' and other housekeeping
        ''' </summary>
        Public Sub ProcessNewElement(ByVal newElement As Element)
            If newElement Is Nothing Then Throw New ArgumentNullException("newElement")
            Dim activeElement As Element = Me.AcquireActiveDataElement()
            If (activeElement IsNot Nothing) Then
                ' Positions the new element from the active element's own Index rather than from
                ' ActiveDataElementIndex; an empty list simply appends.
                Me.DataElements.InsertAfter(activeElement.Index, newElement)
            Else
                Me.DataElements.Add(newElement)
            End If
            newElement.SectionIndex = Me.Index
            newElement.AssignedColumnIndex = Me.ActiveSegmentColumnIndex
            ' The Index set by the collection on insert becomes the active index, so the next
            ' insertion is placed relative to this element.
            Me.ActiveDataElementIndex = newElement.Index
        End Sub

        ''' <summary>
        ''' Sub-origin process to insert data element into collection
        ''' and other housekeeping
        ''' </summary>
        Public Sub PasteNewElement(ByVal newElement As Element, _
                  ByVal position As PastePositionEnumeration)
            If newElement Is Nothing Then Throw New ArgumentNullException("newElement")
            If Me.DataElements.Count > 0 Then
                ' Any position other than PasteAfter inserts before the active element; with an
                ' empty list the position is ignored and the element is appended.
                If position = PastePositionEnumeration.PasteAfter Then
                    Me.DataElements.InsertAfter(Me.ActiveDataElementIndex, newElement)
                Else
                    Me.DataElements.InsertBefore(Me.ActiveDataElementIndex, newElement)
                End If
            Else
                Me.DataElements.Add(newElement)
            End If
            newElement.SectionIndex = Me.Index
            newElement.AssignedColumnIndex = Me.ActiveSegmentColumnIndex
            Me.ActiveDataElementIndex = newElement.Index
        End Sub

        ''' <summary>
        ''' elevates data element in collection if not already at top
        ''' </summary>
        Public Function MoveElementUp() As Boolean
            ' With an active index of 3, the element at 3 is removed, the index drops to 2, and a
            ' clone goes in through InsertBefore at 2; the collection then holds the clone, not
            ' the original object.
            If Me.ActiveDataElementIndex = 0 Then Return False
            Dim activeElement As Element = DirectCast(Me.DataElements.Item(Me.ActiveDataElementIndex).Clone, Element)
            Me.DataElements.RemoveAt(Me.ActiveDataElementIndex)
            Me.ActiveDataElementIndex -= 1
            Me.DataElements.InsertBefore(Me.ActiveDataElementIndex, activeElement)
            activeElement.SectionIndex = Me.Index
            activeElement.AssignedColumnIndex = Me.ActiveSegmentColumnIndex
            Return True
        End Function

        ''' <summary>
        ''' lowers data element in collection if not already at bottom
        ''' </summary>
        Public Function MoveElementDown() As Boolean
            ' With an active index of 1 out of 4, the element at 1 is removed, its clone is passed
            ' to InsertAfter at 1, where the former element 2 now sits, and the active index
            ' becomes 2.
            If Me.ActiveDataElementIndex = Me.DataElements.Count - 1 Then Return False
            Dim activeElement As Element = DirectCast(Me.DataElements.Item(Me.ActiveDataElementIndex).Clone, Element)
            Me.DataElements.RemoveAt(Me.ActiveDataElementIndex)
            Me.DataElements.InsertAfter(Me.ActiveDataElementIndex, activeElement)
            Me.ActiveDataElementIndex += 1
            activeElement.SectionIndex = Me.Index
            activeElement.AssignedColumnIndex = Me.ActiveSegmentColumnIndex
            Return True
        End Function

        ''' <summary>
        ''' clones a section for next method assumes shallow clone already performed
        ''' </summary>
        Public Overloads Function Clone(ByVal clonedSection As Section) As Section
            If clonedSection Is Nothing Then Throw New ArgumentNullException("clonedSection")
            ' Each element is cloned into a new collection, and the original collection is left
            ' untouched.
            Dim elementsCopy As New ElementCollection
            For Each element As Element In Me.DataElements
                elementsCopy.Add(DirectCast(element.Clone, Element))
            Next
            clonedSection._dataElements = elementsCopy
            clonedSection.Border = DirectCast(Me.Border.Clone, BorderProperties)
            clonedSection.Padding = DirectCast(Me.Padding.Clone, PaddingProperties)
            Return clonedSection
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' The Finally block runs MyBase.Dispose on every call, even a repeated one or one
            ' where the collection's Dispose throws; the collection is disposed only on the first
            ' call with disposing True.
            Try
                If Not disposedValue Then
                    If disposing AndAlso Me._dataElements IsNot Nothing Then
                        Me._dataElements.Dispose()
                    End If
                End If
                Me.disposedValue = True
            Finally
                MyBase.Dispose(disposing)
            End Try

        End Sub

#End Region

    End Class
End Namespace
