' Shows a document object's properties in a property grid, keeps track of which rows the user has
' expanded, and reports edits to the host through events. LoadProperties first saves the expansion
' state of the object being left into its ElementPropertyExpansion. It then clears the grid, lets
' the new object fill it through GetProperties, and replays that object's stored expansion. A flag
' stops OnPropertyExpanded from saving while the replay runs. Property changes are routed by Id
' and Tag: a HasBorder change enables or disables the LineWidth and LinePadding rows, and tags
' decide which of the Do... methods raises an event.
Imports VisualHint.SmartPropertyGrid
''' <summary>
''' Property grid that shows the properties of the current document object
''' and remembers which of its properties are expanded.
''' </summary>
Public Class MyPropertyGridCollection
    Inherits VisualHint.SmartPropertyGrid.PropertyGrid

    ''' <summary>
    ''' Each Do... method raises its matching event with new arguments; inside this class,
    ''' OnPropertyChanged is the method that calls them.
    ''' </summary>
    Event OnDocumentRefresh As EventHandler(Of MyEventArgs)
    Sub DoDocumentRefresh()
        RaiseEvent OnDocumentRefresh(Me, New MyEventArgs())
    End Sub
    Event OnChangePage As EventHandler(Of ChangePageEventArgs)
    Sub DoChangePage(ByVal nextPage As Boolean)
        RaiseEvent OnChangePage(Me, New ChangePageEventArgs(nextPage))
    End Sub
    Event OnExerciseSetGenerate As EventHandler(Of MyEventArgs)
    Sub DoExerciseSetGenerate()
        RaiseEvent OnExerciseSetGenerate(Me, New MyEventArgs())
    End Sub
    Event OnExerciseSetUpdate As EventHandler(Of MyEventArgs)
    Sub DoExerciseSetUpdate()
        RaiseEvent OnExerciseSetUpdate(Me, New MyEventArgs())
    End Sub
    Event OnExerciseSetUpdateSecondary As EventHandler(Of MyEventArgs)
    Sub DoExerciseSetUpdateSecondary()
        RaiseEvent OnExerciseSetUpdateSecondary(Me, New MyEventArgs())
    End Sub
    Event OnEdit As EventHandler(Of EditEventArgs)

    Private _currentObject As DocData.DocObject
    Property CurrentObject() As DocData.DocObject
        Get
            Return _currentObject
        End Get
        Set(ByVal value As DocData.DocObject)
            _currentObject = value
        End Set
    End Property

#Region "Public Sub MyPropertyGridCollection.Setup()"
    ''' <summary>
    ''' Makes the grid fill its parent and sets its colours, margins, tooltip and comment-pane
    ''' settings; it changes none of the property rows shown in the grid.
    ''' </summary>
    Sub Setup()
        Me.Dock = DockStyle.Fill
        PropertyVerticalMargin = 6
        Font = FontUtilities.GetSafeFont("Segoe UI", 9, FontStyle.Regular)
        HighlightedTextColor = Color.White
        GridBackColor = Color.White
        BackColor = Color.White
        GridForeColor = Color.FromArgb(255, 60, 60, 60)
        GridColor = Color.FromArgb(255, 213, 220, 229)

        SelectedBackColor = Color.LightSteelBlue
        SelectedNotFocusedBackColor = Color.Gainsboro

        ValueNotValidBehaviorMode = VisualHint.SmartPropertyGrid.PropertyGrid.ValueNotValidBehaviorModes.StayOnProperty
        ' The two tooltip mode values are summed into one setting.
        ToolTipMode = VisualHint.SmartPropertyGrid.PropertyGrid.ToolTipModes.Hint + VisualHint.SmartPropertyGrid.PropertyGrid.ToolTipModes.ValueIsTooBig
        BorderStyle = BorderStyle.None
        ShowAdditionalIndentation = True

        CommentsVisibility = True
        CommentsHeight = 100
    End Sub
#End Region

    ''' <summary>
    ''' True while a load rebuilds the grid, so that the expand and collapse calls made by
    ''' ApplyPropertyExpansion are not saved by OnPropertyExpanded. Saving at that point would clear
    ''' the very Children collection that ApplyPropertyExpansion is looping over.
    ''' </summary>
    Private m_blockOnExpandedEvent As Boolean

    Sub LoadProperties(ByVal docObject As DocData.DocObject)
        m_blockOnExpandedEvent = True
        If (docObject Is Nothing = True) Then
            If (CurrentObject Is Nothing = False) Then
                ' The old object's state must be saved before Clear, because SavePropertyExpansion
                ' reads the rows currently in the grid.
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
            End If
            Me.Clear()
            Me.Refresh()
            CurrentObject = Nothing
        Else
            If (CurrentObject Is Nothing = False) Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
                CurrentObject = docObject
            Else
                CurrentObject = docObject
            End If
            ' Clear, GetProperties and the expansion replay run between BeginUpdate and EndUpdate,
            ' so the grid is updated as one batch.
            Me.BeginUpdate()
            Try
                ' An ObjectDisposedException from Clear is swallowed so the load can continue.
                Me.Clear()
            Catch ex As System.ObjectDisposedException
                'don't worry about the objectdisposedexception 
            End Try
            Try
                ' The object adds its own rows to this grid; a BadImageFormatException here is
                ' swallowed, and the expansion is still applied to whatever rows exist.
                docObject.GetProperties(Me)
            Catch ex As System.BadImageFormatException
                'Note: This Try Catch is used to load the propertygrid
                'and BadImageFormatException sometimes occured when first
                'compile the project. I haven't any idea about the reason.
                'Now it happens seldom and the first user won't meet the exception.
            End Try
            ' Expansion can only be replayed after GetProperties, because it is matched against
            ' the rows that call created.
            ApplyPropertyExpansion(docObject.ElementPropertyExpansion)
            Me.EndUpdate()
            ' Turns saving back on so that later user clicks are recorded again.
            m_blockOnExpandedEvent = False
        End If
    End Sub
    ''' <summary>
    ''' Same flow as LoadProperties, except it does not call Refresh, and Clear and GetProperties
    ''' are not guarded against exceptions.
    ''' </summary>
    Sub LoadPropertiesPostUndoRedo(ByVal docObject As DocData.DocObject)
        ' Runs after undo or redo; the flag and the save-before-clear order follow the same
        ' reasoning as in LoadProperties.
        m_blockOnExpandedEvent = True
        If docObject Is Nothing = True Then
            If (CurrentObject Is Nothing = False) Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
            End If
            Me.Clear()
        Else
            If (CurrentObject Is Nothing = False) Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
                CurrentObject = docObject
            Else
                CurrentObject = docObject
            End If
            Me.BeginUpdate()
            Me.Clear()
            docObject.GetProperties(Me)
            ApplyPropertyExpansion(docObject.ElementPropertyExpansion)
            Me.EndUpdate()
            m_blockOnExpandedEvent = False
        End If
    End Sub

    ''' <summary>
    ''' Saved items and top-level rows are walked in step by position, and a row is expanded or
    ''' collapsed only when its display name equals the item's. For example, items A, B, C against
    ''' rows A, X, C set A and C and skip B. The enumerator stops moving once it reaches RightBound,
    ''' so any further saved items are matched against that end position.
    ''' </summary>
    Sub ApplyPropertyExpansion(ByVal propertyExpansion As PropertyExpansion)
        Dim myEnumerator As PropertyEnumerator = Me.FirstProperty.GetSiblingEnumerator
        ' An object that has never been saved has no children, so every row is collapsed and only
        ' the first row is expanded.
        If propertyExpansion.Children.Count = 0 Then
            'if no property expansion exists, collapse all properties and expand the first one
            ExpandAllProperties(False)
            ExpandProperty(myEnumerator, True)
        Else
            For Each propertyExpansionItem As PropertyExpansionItem In propertyExpansion.Children
                ApplyPropertyExpansionItem(propertyExpansionItem, myEnumerator)
                If (myEnumerator <> myEnumerator.RightBound) Then myEnumerator.MoveNext()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Applies one saved item to the row the enumerator points at, then recurses into that row's
    ''' children with the item's children, again in step by position and without moving past
    ''' RightBound.
    ''' </summary>
    Sub ApplyPropertyExpansionItem(ByVal item As PropertyExpansionItem, ByVal enumerator As PropertyEnumerator)
        Try
            ' A NullReferenceException, as when the enumerator points at no property, only skips
            ' this item; its children are still tried.
            If enumerator.Property.DisplayName = item.DisplayName Then
                ExpandProperty(enumerator, item.Expanded)
            End If
        Catch ex As NullReferenceException
            'do nothing (quite possibly, displayname/expanded is different from enumerator).
        End Try
        If item.Children.Count > 0 Then
            Try
                Dim childEnumerator As PropertyEnumerator = enumerator.Children
                For Each subItem As PropertyExpansionItem In item.Children
                    ApplyPropertyExpansionItem(subItem, childEnumerator)
                    If (childEnumerator <> childEnumerator.RightBound) Then childEnumerator.MoveNext()
                Next
            Catch ex As NullReferenceException
                'do nothing (quite possibly, displayname/expanded is different from enumerator).
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree in place. The object's old children are cleared, and each top-level row
    ''' becomes one item holding its expanded flag and display name, with all its descendants added
    ''' by AddPropertyExpansion. The same PropertyExpansion instance is returned, so the object
    ''' keeps its reference.
    ''' </summary>
    Function SavePropertyExpansion(ByVal propertyExpansion As PropertyExpansion) As PropertyExpansion
        Dim myEnumerator As PropertyEnumerator = Me.FirstProperty.GetSiblingEnumerator
        propertyExpansion.Children.Clear()
        Do While (myEnumerator <> myEnumerator.RightBound)
            Dim pei As PropertyExpansionItem = New PropertyExpansionItem
            pei.Expanded = myEnumerator.Property.Expanded
            pei.DisplayName = myEnumerator.Property.DisplayName
            Dim childEnumerator As PropertyEnumerator = myEnumerator.Children
            Do While (childEnumerator <> childEnumerator.RightBound)
                AddPropertyExpansion(childEnumerator, pei)
                childEnumerator.MoveNext()
            Loop
            propertyExpansion.Children.Add(pei)
            myEnumerator.MoveNext()
        Loop
        Return propertyExpansion
    End Function
    ''' <summary>
    ''' Builds one item for this row and, depth first, one for each descendant before adding it to
    ''' the parent, so the saved tree mirrors the grid's nesting.
    ''' </summary>
    Private Sub AddPropertyExpansion(ByVal enumerator As PropertyEnumerator, ByVal parent As PropertyExpansionItem)
        Dim pei As PropertyExpansionItem = New PropertyExpansionItem
        pei.Expanded = enumerator.Property.Expanded
        pei.DisplayName = enumerator.Property.DisplayName
        Dim childEnumerator As PropertyEnumerator = enumerator.Children

        Do While (childEnumerator <> childEnumerator.RightBound)
            AddPropertyExpansion(childEnumerator, pei)
            childEnumerator.MoveNext()
        Loop
        parent.Children.Add(pei)
    End Sub

#Region "Protected Methods"
    'OVERRIDE
    Protected Overrides Sub OnPropertyChanged(ByVal e As VisualHint.SmartPropertyGrid.PropertyChangedEventArgs)
        ' Turning HasBorder on disables the LineWidth and LinePadding rows, and turning it off
        ' enables them; a row that FindProperty can't find is left alone.
        If e.PropertyEnum.Property.Id = Enumerations.PropertyIdEnumeration.HasBorder Then
            Dim hasBorder As Boolean = e.PropertyEnum.Property.Value.GetValue
            Dim myProp As PropertyEnumerator = Nothing
            myProp = FindProperty(Enumerations.PropertyIdEnumeration.LineWidth)
            If (myProp Is Nothing = False) Then
                If hasBorder = True Then
                    EnableProperty(myProp, False)
                Else
                    EnableProperty(myProp, True)
                End If
            End If
            myProp = FindProperty(Enumerations.PropertyIdEnumeration.LinePadding)
            If (myProp Is Nothing = False) Then
                If hasBorder = True Then
                    EnableProperty(myProp, False)
                Else
                    EnableProperty(myProp, True)
                End If
            End If
        End If

        ' The tag's text is compared with each tag name. A tag that matches none raises nothing,
        ' while a property with no tag always raises OnDocumentRefresh.
        If (e.PropertyEnum.Property.Tag Is Nothing = False) Then
            If e.PropertyEnum.Property.Tag.ToString = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate.ToString Then
                DoExerciseSetGenerate()
            End If
            If e.PropertyEnum.Property.Tag.ToString = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate.ToString Then
                DoExerciseSetUpdate()
            End If
            If e.PropertyEnum.Property.Tag.ToString = Enumerations.PropertyTagEnumeration.ExerciseSetUpdateSecondary.ToString Then
                DoExerciseSetUpdateSecondary()
            End If
            If e.PropertyEnum.Property.Tag.ToString = Enumerations.PropertyTagEnumeration.DocumentRefresh.ToString Then
                DoDocumentRefresh()
            End If
            If e.PropertyEnum.Property.Tag.ToString = Enumerations.PropertyTagEnumeration.ChangePage.ToString Then
                ' The Boolean value of a ChangePage property decides the direction passed on, with
                ' True meaning the next page.
                If CBool(e.PropertyEnum.Property.Value.GetValue) Then
                    DoChangePage(True)
                Else
                    DoChangePage(False)
                End If
            End If
        Else
            DoDocumentRefresh()
        End If

        MyBase.OnPropertyChanged(e)
    End Sub
    Protected Overrides Sub OnPropertyButtonClicked(ByVal e As PropertyButtonClickedEventArgs)
        ' The row's Id is cast to PropertyIdEnumeration so that handlers learn which property's
        ' button was pressed.
        RaiseEvent OnEdit(Me, New EditEventArgs(CType(e.PropertyEnum.Property.Id, Enumerations.PropertyIdEnumeration)))
        MyBase.OnPropertyButtonClicked(e)
    End Sub
    Protected Overrides Sub OnPropertySelected(ByVal e As PropertySelectedEventArgs)
        MyBase.OnPropertySelected(e)
    End Sub
    Protected Overrides Sub OnInPlaceCtrlVisible(ByVal e As InPlaceCtrlVisibleEventArgs)
        ' Only the DisplayWorkArea and HasBorder check boxes and the HeaderFooter radio button get
        ' RealtimeChange; every other in-place control keeps the grid's default.
        If e.PropertyEnum.Property.Id = Enumerations.PropertyIdEnumeration.DisplayWorkArea Or _
            e.PropertyEnum.Property.Id = Enumerations.PropertyIdEnumeration.HasBorder Then
            If TypeOf e.InPlaceCtrl Is PropInPlaceCheckbox Then
                Dim chk As PropInPlaceCheckbox = e.InPlaceCtrl
                chk.RealtimeChange = True
            End If
        ElseIf e.PropertyEnum.Property.Id = Enumerations.PropertyIdEnumeration.HeaderFooter Then
            If TypeOf e.InPlaceCtrl Is PropInPlaceRadioButton Then
                Dim rad As PropInPlaceRadioButton = e.InPlaceCtrl
                rad.RealtimeChange = True
            End If
        End If
        MyBase.OnInPlaceCtrlVisible(e)
    End Sub
    Protected Overrides Sub OnPropertyExpanded(ByVal e As VisualHint.SmartPropertyGrid.PropertyExpandedEventArgs)
        ' Outside a load, every expand or collapse saves the whole tree again to the current
        ' object, so the stored state follows the user's clicks.
        If m_blockOnExpandedEvent = False Then
            If CurrentObject Is Nothing = False Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
            End If
        End If
        MyBase.OnPropertyExpanded(e)
    End Sub
    ''' <summary>
    ''' MarginVertical steps by 1 and MarginHorizontal by 5. Any other Id leaves increment at 0, so
    ''' its value is written back unchanged. For example, MarginHorizontal at "20" becomes "25" with
    ''' Up and "15" with Down. A value that isn't an integer is passed through untouched.
    ''' </summary>
    Protected Overrides Sub OnPropertyUpDown(ByVal e As PropertyUpDownEventArgs)
        Dim increment As Integer
        Dim currentIncrement As Integer
        Select Case e.PropertyEnum.Property.Id
            Case Enumerations.PropertyIdEnumeration.MarginVertical
                If e.ButtonPressed = PropertyUpDownEventArgs.UpDownButtons.Up Then
                    increment = 1
                Else
                    increment = -1
                End If
            Case Enumerations.PropertyIdEnumeration.MarginHorizontal
                If e.ButtonPressed = PropertyUpDownEventArgs.UpDownButtons.Up Then
                    increment = 5
                Else
                    increment = -5
                End If
        End Select
        If Integer.TryParse(e.Value, currentIncrement) Then
            e.Value = CStr(currentIncrement + increment)
        End If
        MyBase.OnPropertyUpDown(e)
    End Sub
#End Region
    Private Sub MyPropertyGridCollection_PropertyExpanded(ByVal sender As Object, ByVal e As VisualHint.SmartPropertyGrid.PropertyExpandedEventArgs) Handles Me.PropertyExpanded
        Dim bExpanded As Boolean = e.Expanded
    End Sub
End Class
