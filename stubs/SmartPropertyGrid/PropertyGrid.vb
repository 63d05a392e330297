' A small stand-in for the VisualHint SmartPropertyGrid library, written from this program's
' callers. This file holds the grid control: a drawn two-column list of categorised rows, each
' bound by name to a public property of an object, with a comments area below.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' An editable property sheet built row by row with AppendRootCategory, AppendSubCategory and
    ''' AppendProperty. An edit is written into the bound property, then OnPropertyChanged runs.
    ''' </summary>
    Public Class PropertyGrid
        Inherits UserControl

        ''' <summary>What happens when a value is refused by its validator or converter.</summary>
        Public Enum ValueNotValidBehaviorModes
            ''' <summary>The editor stays on the row until a valid value is entered (Escape restores the value).</summary>
            StayOnProperty
        End Enum

        <Flags()>
        Public Enum ToolTipModes
            ''' <summary>With the comments area hidden, the comment of the row under the mouse is shown.</summary>
            Hint = 1
            ''' <summary>A label or value too wide for its column is shown in full.</summary>
            ValueIsTooBig = 2
        End Enum

        Friend Const TextFlags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis Or
            TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping
        Private Const Indent As Integer = 16

        Public Event PropertyExpanded As EventHandler(Of PropertyExpandedEventArgs)

        ''' <summary>A row on screen: its top and height in the scrolled area.</summary>
        Private Class RowBox
            Friend Row As [Property]
            Friend Top As Integer
            Friend Height As Integer
        End Class

        ''' <summary>The scrolled area in which the rows are drawn.</summary>
        Private Class RowsPanel
            Inherits Panel

            Friend Sub New()
                SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or
                         ControlStyles.UserPaint Or ControlStyles.Selectable, True)
                AutoScroll = True
            End Sub

            Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
                MyBase.OnScroll(se)
                Invalidate()
            End Sub

            Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
                MyBase.OnMouseWheel(e)
                Invalidate()
            End Sub
        End Class

        Private ReadOnly _roots As New List(Of [Property])
        Private ReadOnly _feels As New Dictionary(Of String, PropertyFeel)
        Private ReadOnly _rows As New RowsPanel
        Private ReadOnly _comments As New Panel
        Private ReadOnly _commentTitle As New Label
        Private ReadOnly _commentText As New Label
        Private ReadOnly _toolTip As New ToolTip
        Private ReadOnly _layout As New List(Of RowBox)
        Private _boldFont As Font
        Private _selected As [Property]
        Private _inPlace As Control
        Private _updateCount As Integer
        Private _verticalMargin As Integer = 4
        Private _gridBackColor As Color = SystemColors.Window
        Friend ReadOnly EditorService As EditorService

        Public Sub New()
            EditorService = New EditorService(Me)
            For Each name As String In New String() {"checkbox", "radiobutton", "list", "editupdown", "editbutton"}
                _feels.Add(name, New PropertyFeel(name))
            Next
            _commentTitle.Dock = DockStyle.Top
            _commentTitle.AutoSize = False
            _commentText.Dock = DockStyle.Fill
            _comments.Padding = New Padding(4)
            _comments.Dock = DockStyle.Bottom
            _comments.Height = 60
            _comments.Controls.Add(_commentText)
            _comments.Controls.Add(_commentTitle)
            _rows.Dock = DockStyle.Fill
            _rows.BackColor = _gridBackColor
            Controls.Add(_rows)
            Controls.Add(_comments)
            AddHandler _rows.Paint, AddressOf Rows_Paint
            AddHandler _rows.MouseDown, AddressOf Rows_MouseDown
            AddHandler _rows.MouseDoubleClick, AddressOf Rows_MouseDoubleClick
            AddHandler _rows.MouseMove, AddressOf Rows_MouseMove
            AddHandler _rows.Resize, Sub() Relayout()
            UpdateFonts()
        End Sub

#Region "Appearance"
        Public Property ImageList As System.Windows.Forms.ImageList

        ''' <summary>Space added to the font height to make the height of one line.</summary>
        Public Property PropertyVerticalMargin As Integer
            Get
                Return _verticalMargin
            End Get
            Set(ByVal value As Integer)
                _verticalMargin = value
                Relayout()
            End Set
        End Property

        Public Property HighlightedTextColor As Color = SystemColors.HighlightText

        Public Property GridBackColor As Color
            Get
                Return _gridBackColor
            End Get
            Set(ByVal value As Color)
                _gridBackColor = value
                _rows.BackColor = value
            End Set
        End Property

        Public Property GridForeColor As Color = SystemColors.WindowText
        ''' <summary>Colour of the lines, the left margin and the category rows.</summary>
        Public Property GridColor As Color = SystemColors.Control
        Public Property SelectedBackColor As Color = SystemColors.Highlight
        Public Property SelectedNotFocusedBackColor As Color = SystemColors.Control
        Public Property ValueNotValidBehaviorMode As ValueNotValidBehaviorModes = ValueNotValidBehaviorModes.StayOnProperty
        Public Property ToolTipMode As ToolTipModes
        ''' <summary>Rows other than categories are indented by a few more pixels.</summary>
        Public Property ShowAdditionalIndentation As Boolean

        Public Property CommentsVisibility As Boolean
            Get
                Return _comments.Visible
            End Get
            Set(ByVal value As Boolean)
                _comments.Visible = value
            End Set
        End Property

        Public Property CommentsHeight As Integer
            Get
                Return _comments.Height
            End Get
            Set(ByVal value As Integer)
                _comments.Height = value
            End Set
        End Property

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            UpdateFonts()
            Relayout()
        End Sub

        Private Sub UpdateFonts()
            If _boldFont IsNot Nothing Then _boldFont.Dispose()
            _boldFont = New Font(Font, FontStyle.Bold)
            _commentTitle.Font = _boldFont
            _commentTitle.Height = _boldFont.Height + 4
        End Sub

        ''' <summary>Height of one line of a row.</summary>
        Friend ReadOnly Property RowHeight As Integer
            Get
                Return Font.Height + _verticalMargin
            End Get
        End Property

        Friend Function ValueColor(ByVal row As [Property]) As Color
            If Not row.EnabledInTree Then Return SystemColors.GrayText
            If row.Value.ForeColor <> Color.Empty Then Return row.Value.ForeColor
            Return GridForeColor
        End Function
#End Region

#Region "Building rows"
        Public Function AppendRootCategory(ByVal id As Integer, ByVal label As String) As PropertyEnumerator
            Return AddRow(Nothing, New [Property](id, label, Nothing, Nothing) With {.IsCategory = True})
        End Function

        Public Function AppendSubCategory(ByVal underCategory As PropertyEnumerator, ByVal id As Integer, ByVal label As String) As PropertyEnumerator
            Return AddRow(underCategory, New [Property](id, label, Nothing, Nothing) With {.IsCategory = True})
        End Function

        ''' <summary>
        ''' Adds a row bound to the public property memberName of container, showing label and
        ''' the current value.
        ''' </summary>
        Public Function AppendProperty(ByVal underCategory As PropertyEnumerator, ByVal id As Integer, ByVal label As String, ByVal container As Object, ByVal memberName As String, Optional ByVal comment As String = "") As PropertyEnumerator
            Return AddRow(underCategory, New [Property](id, label, container, memberName) With {.Comment = comment})
        End Function

        ''' <summary>The same, for callers passing the value's type in place of an id (the row's Id is 0).</summary>
        Public Function AppendProperty(ByVal underCategory As PropertyEnumerator, ByVal valueType As Type, ByVal label As String, ByVal container As Object, ByVal memberName As String, Optional ByVal comment As String = "") As PropertyEnumerator
            Return AppendProperty(underCategory, 0, label, container, memberName, comment)
        End Function

        Private Function AddRow(ByVal under As PropertyEnumerator, ByVal row As [Property]) As PropertyEnumerator
            row.Grid = Me
            Dim parent As [Property] = If(under Is Nothing, Nothing, under.Property)
            row.Parent = parent
            If parent Is Nothing Then _roots.Add(row) Else parent.Children.Add(row)
            Relayout()
            Return EnumeratorOf(row)
        End Function

        ''' <summary>Returns the feel of that name, or Nothing for a name not registered.</summary>
        Public Function GetRegisteredFeel(ByVal feelName As String) As PropertyFeel
            Dim feel As PropertyFeel = Nothing
            _feels.TryGetValue(feelName, feel)
            Return feel
        End Function

        Public Sub Clear()
            HideInPlace(False)
            _roots.Clear()
            _selected = Nothing
            _commentTitle.Text = ""
            _commentText.Text = ""
            Relayout()
        End Sub

        ''' <summary>Rows are laid out and drawn again only when the last EndUpdate is called.</summary>
        Public Sub BeginUpdate()
            _updateCount += 1
        End Sub

        Public Sub EndUpdate()
            If _updateCount > 0 Then _updateCount -= 1
            Relayout()
        End Sub

        ''' <summary>The first top-level row (the RightBound when the grid is empty).</summary>
        Public ReadOnly Property FirstProperty As PropertyEnumerator
            Get
                Return New PropertyEnumerator(_roots, 0)
            End Get
        End Property

        ''' <summary>The first row, in display order, with this id; Nothing when there is none.</summary>
        Public Function FindProperty(ByVal id As Integer) As PropertyEnumerator
            Dim found As [Property] = Find(_roots, id)
            If found Is Nothing Then Return Nothing
            Return EnumeratorOf(found)
        End Function

        Private Shared Function Find(ByVal rows As List(Of [Property]), ByVal id As Integer) As [Property]
            For Each row As [Property] In rows
                If row.Id = id Then Return row
                Dim found As [Property] = Find(row.Children, id)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>A disabled row (and the rows under it) is greyed and cannot be edited.</summary>
        Public Sub EnableProperty(ByVal propEnum As PropertyEnumerator, ByVal enable As Boolean)
            If propEnum Is Nothing OrElse propEnum.Property Is Nothing Then Return
            propEnum.Property.Enabled = enable
            If _selected IsNot Nothing Then
                If Not _selected.EnabledInTree Then
                    HideInPlace(False)
                ElseIf _inPlace Is Nothing Then
                    ShowInPlace()
                End If
            End If
            _rows.Invalidate(True)
        End Sub

        Public Sub ExpandProperty(ByVal propEnum As PropertyEnumerator, ByVal expand As Boolean)
            If propEnum Is Nothing OrElse propEnum.Property Is Nothing Then Return
            SetExpanded(propEnum.Property, expand)
        End Sub

        Public Sub ExpandAllProperties(ByVal expand As Boolean)
            BeginUpdate()
            ExpandAll(_roots, expand)
            EndUpdate()
        End Sub

        Private Sub ExpandAll(ByVal rows As List(Of [Property]), ByVal expand As Boolean)
            For Each row As [Property] In rows
                SetExpanded(row, expand)
                ExpandAll(row.Children, expand)
            Next
        End Sub

        Private Sub SetExpanded(ByVal row As [Property], ByVal expand As Boolean)
            If row.IsExpanded = expand Then Return
            row.IsExpanded = expand
            Relayout()
            If row.Children.Count > 0 Then OnPropertyExpanded(New PropertyExpandedEventArgs(expand))
        End Sub

        Friend Function EnumeratorOf(ByVal row As [Property]) As PropertyEnumerator
            Dim siblings As List(Of [Property]) = If(row.Parent Is Nothing, _roots, row.Parent.Children)
            Return New PropertyEnumerator(siblings, siblings.IndexOf(row))
        End Function

        ''' <summary>False once the row has been removed by Clear.</summary>
        Private Function IsInGrid(ByVal row As [Property]) As Boolean
            While row.Parent IsNot Nothing
                row = row.Parent
            End While
            Return _roots.Contains(row)
        End Function
#End Region

#Region "Notifications"
        ''' <summary>Runs after an edit has been written into the bound property.</summary>
        Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        End Sub

        ''' <summary>Runs when the button of an "editbutton" row is clicked.</summary>
        Protected Overridable Sub OnPropertyButtonClicked(ByVal e As PropertyButtonClickedEventArgs)
        End Sub

        Protected Overridable Sub OnPropertySelected(ByVal e As PropertySelectedEventArgs)
        End Sub

        ''' <summary>Runs when the editing control of the selected row has been shown.</summary>
        Protected Overridable Sub OnInPlaceCtrlVisible(ByVal e As InPlaceCtrlVisibleEventArgs)
        End Sub

        ''' <summary>Runs when a row with children is expanded or collapsed; raises PropertyExpanded.</summary>
        Protected Overridable Sub OnPropertyExpanded(ByVal e As PropertyExpandedEventArgs)
            RaiseEvent PropertyExpanded(Me, e)
        End Sub

        ''' <summary>Runs when an up/down button of an "editupdown" row is pressed, before the value is written.</summary>
        Protected Overridable Sub OnPropertyUpDown(ByVal e As PropertyUpDownEventArgs)
        End Sub

        Friend Sub RaiseUpDown(ByVal e As PropertyUpDownEventArgs)
            OnPropertyUpDown(e)
        End Sub

        Friend Sub ButtonClicked(ByVal row As [Property])
            OnPropertyButtonClicked(New PropertyButtonClickedEventArgs(EnumeratorOf(row)))
            Refresh()
        End Sub
#End Region

#Region "Writing values"
        ''' <summary>
        ''' Checks the value with the row's validator, writes it into the bound property and runs
        ''' OnPropertyChanged. Returns False when the value is refused. Writing the value the
        ''' property already holds does nothing.
        ''' </summary>
        Friend Function CommitValue(ByVal row As [Property], ByVal value As Object) As Boolean
            Dim pv As PropertyValue = row.Value
            If pv.Descriptor Is Nothing OrElse pv.Descriptor.IsReadOnly OrElse Not row.EnabledInTree Then Return False
            Dim t As Type = pv.ValueType
            Try
                If value IsNot Nothing AndAlso Not t.IsInstanceOfType(value) AndAlso TypeOf value Is IConvertible AndAlso Not t.IsEnum Then
                    value = Convert.ChangeType(value, t, Globalization.CultureInfo.CurrentCulture)
                End If
                Dim validator As PropertyValidatorBase = pv.Validator
                If validator IsNot Nothing AndAlso Not validator.Check(value) Then Return False
                If Object.Equals(pv.GetValue(), value) Then Return True
                pv.Descriptor.SetValue(pv.Container, value)
            Catch ex As Exception When IsRefusal(ex)
                Return False
            End Try
            _rows.Invalidate(True)
            OnPropertyChanged(New PropertyChangedEventArgs(EnumeratorOf(row)))
            Return True
        End Function

        ''' <summary>A conversion failure, or an argument error thrown by the property's setter.</summary>
        Private Shared Function IsRefusal(ByVal ex As Exception) As Boolean
            If TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then ex = ex.InnerException
            Return TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse
                   TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
        End Function

        ''' <summary>Converts typed text with the property's converter and writes it.</summary>
        Friend Function CommitText(ByVal row As [Property], ByVal text As String) As Boolean
            Dim value As Object
            Try
                value = row.Value.ConvertFromString(text)
            Catch ex As Exception
                Return False
            End Try
            Return CommitValue(row, value)
        End Function

        ''' <summary>Shows values changed from outside, also in the editing control.</summary>
        Public Overrides Sub Refresh()
            Dim edit As InPlaceEdit = TryCast(_inPlace, InPlaceEdit)
            If edit IsNot Nothing AndAlso Not edit.Dirty Then edit.LoadText()
            Dim list As InPlaceList = TryCast(_inPlace, InPlaceList)
            If list IsNot Nothing AndAlso Not list.Dirty Then list.LoadText()
            MyBase.Refresh()
        End Sub
#End Region

#Region "Selection and editing controls"
        ''' <summary>
        ''' Selects a row, after writing what was being edited. False when that value is refused
        ''' or when writing it rebuilt the grid.
        ''' </summary>
        Private Function SelectRow(ByVal row As [Property]) As Boolean
            If row Is _selected Then Return True
            If Not HideInPlace(True) Then Return False
            If Not IsInGrid(row) Then Return False
            _selected = row
            _commentTitle.Text = row.DisplayName
            _commentText.Text = row.Comment
            OnPropertySelected(New PropertySelectedEventArgs())
            ShowInPlace()
            _rows.Invalidate()
            Return True
        End Function

        ''' <summary>Shows the editing control that fits the selected row over its value.</summary>
        Private Sub ShowInPlace()
            Dim row As [Property] = _selected
            If row Is Nothing OrElse row.IsCategory OrElse row.Value.Descriptor Is Nothing OrElse Not row.EnabledInTree Then Return
            If BoxOf(row) Is Nothing Then Return
            Dim pv As PropertyValue = row.Value
            Dim c As Control
            If pv.IsCheckbox Then
                c = New PropInPlaceCheckbox With {.Row = row, .Grid = Me}
            ElseIf pv.IsRadio Then
                c = New PropInPlaceRadioButton With {.Row = row, .Grid = Me}
            ElseIf pv.Descriptor.IsReadOnly AndAlso Not row.FeelIs("editbutton") Then
                Return
            ElseIf row.FeelIs("list") OrElse (row.Feel Is Nothing AndAlso pv.GetEditor() Is Nothing AndAlso pv.GetOptions().Count > 0) Then
                c = New InPlaceList(Me, row)
            Else
                c = New InPlaceEdit(Me, row)
            End If
            c.BackColor = GridBackColor
            _inPlace = c
            PositionInPlace()
            _rows.Controls.Add(c)
            OnInPlaceCtrlVisible(New InPlaceCtrlVisibleEventArgs(EnumeratorOf(row), c))
        End Sub

        Private Sub PositionInPlace()
            If _inPlace Is Nothing Then Return
            Dim box As RowBox = BoxOf(_selected)
            If box Is Nothing Then
                HideInPlace(True)
                Return
            End If
            Dim r As Rectangle = ValueRect(box)
            r.Offset(_rows.AutoScrollPosition)
            If TypeOf _inPlace Is InPlaceEdit Then r.Height = RowHeight - 1
            _inPlace.Bounds = r
        End Sub

        ''' <summary>
        ''' Removes the editing control, first writing its value when commit is True. False when
        ''' that value is refused (the control then stays).
        ''' </summary>
        Private Function HideInPlace(ByVal commit As Boolean) As Boolean
            Dim c As Control = _inPlace
            If c Is Nothing Then Return True
            If commit Then
                If TypeOf c Is InPlaceEdit AndAlso Not DirectCast(c, InPlaceEdit).CommitText() Then Return False
                If TypeOf c Is InPlaceList AndAlso Not DirectCast(c, InPlaceList).CommitText() Then Return False
                If TypeOf c Is PropInPlaceCheckbox Then DirectCast(c, PropInPlaceCheckbox).CommitPending()
                If TypeOf c Is PropInPlaceRadioButton Then DirectCast(c, PropInPlaceRadioButton).CommitPending()
                ' Writing may have rebuilt the grid, which already removed the control.
                If _inPlace IsNot c Then Return True
            End If
            _inPlace = Nothing
            If TypeOf c Is PropInPlaceCheckbox Then DirectCast(c, PropInPlaceCheckbox).HasPending = False
            If TypeOf c Is PropInPlaceRadioButton Then DirectCast(c, PropInPlaceRadioButton).HasPending = False
            If TypeOf c Is InPlaceEdit Then DirectCast(c, InPlaceEdit).Dirty = False
            If TypeOf c Is InPlaceList Then DirectCast(c, InPlaceList).Dirty = False
            _rows.Controls.Remove(c)
            ' The control may be running one of its own event handlers, so it is disposed later.
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf c.Dispose)) Else c.Dispose()
            _rows.Invalidate()
            Return True
        End Function
#End Region

#Region "Layout and drawing"
        Private Sub Relayout()
            If _updateCount > 0 Then Return
            _layout.Clear()
            Dim y As Integer = 0
            AddBoxes(_roots, y)
            _rows.AutoScrollMinSize = New Size(0, y)
            PositionInPlace()
            _rows.Invalidate()
        End Sub

        Private Sub AddBoxes(ByVal rows As List(Of [Property]), ByRef y As Integer)
            For Each row As [Property] In rows
                Dim lines As Integer = If(row.IsCategory, 1, Math.Max(1, row.HeightMultiplier))
                _layout.Add(New RowBox With {.Row = row, .Top = y, .Height = lines * RowHeight})
                y += lines * RowHeight
                If row.IsExpanded Then AddBoxes(row.Children, y)
            Next
        End Sub

        Private Function BoxOf(ByVal row As [Property]) As RowBox
            Return _layout.Find(Function(b) b.Row Is row)
        End Function

        Private Function BoxAt(ByVal y As Integer) As RowBox
            Return _layout.Find(Function(b) y >= b.Top AndAlso y < b.Top + b.Height)
        End Function

        Private ReadOnly Property SplitX As Integer
            Get
                Return Math.Max(60, _rows.ClientSize.Width * 9 \ 20)
            End Get
        End Property

        Private Function LabelLeft(ByVal row As [Property]) As Integer
            Return Indent * (row.Level + 1) + If(ShowAdditionalIndentation AndAlso Not row.IsCategory, 4, 0)
        End Function

        Private Function ValueRect(ByVal box As RowBox) As Rectangle
            Return New Rectangle(SplitX + 1, box.Top, Math.Max(0, _rows.ClientSize.Width - SplitX - 1), box.Height - 1)
        End Function

        Private Sub Rows_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.TranslateTransform(_rows.AutoScrollPosition.X, _rows.AutoScrollPosition.Y)
            Dim width As Integer = _rows.ClientSize.Width
            Dim selectedColor As Color = If(ContainsFocus, SelectedBackColor, SelectedNotFocusedBackColor)
            Using gridPen As New Pen(GridColor), band As New SolidBrush(GridColor), back As New SolidBrush(GridBackColor), selBrush As New SolidBrush(selectedColor)
                For Each box As RowBox In _layout
                    Dim row As [Property] = box.Row
                    Dim top As Integer = box.Top + _rows.AutoScrollPosition.Y
                    If top > _rows.ClientSize.Height OrElse top + box.Height < 0 Then Continue For
                    Dim textColor As Color = If(row.EnabledInTree, GridForeColor, SystemColors.GrayText)
                    Dim left As Integer = LabelLeft(row)
                    If row.IsCategory Then
                        g.FillRectangle(band, 0, box.Top, width, box.Height)
                    Else
                        g.FillRectangle(back, 0, box.Top, width, box.Height)
                        g.FillRectangle(band, 0, box.Top, Indent, box.Height)
                    End If
                    Dim labelRect As New Rectangle(left, box.Top, If(row.IsCategory, width, SplitX) - left, RowHeight)
                    If row Is _selected Then
                        g.FillRectangle(selBrush, labelRect)
                        textColor = HighlightedTextColor
                    End If
                    If ImageList IsNot Nothing AndAlso row.ImageIndex >= 0 AndAlso row.ImageIndex < ImageList.Images.Count Then
                        Dim size As Size = ImageList.ImageSize
                        g.DrawImage(ImageList.Images(row.ImageIndex), labelRect.X + 2, labelRect.Y + (RowHeight - size.Height) \ 2, size.Width, size.Height)
                        labelRect.X += size.Width + 2
                        labelRect.Width -= size.Width + 2
                    End If
                    labelRect.X += 2
                    labelRect.Width -= 2
                    TextRenderer.DrawText(g, row.DisplayName, If(row.IsCategory, _boldFont, Font), labelRect, textColor, TextFlags)
                    If Not row.IsCategory Then
                        If row IsNot _selected OrElse _inPlace Is Nothing Then PaintValue(g, row, ValueRect(box))
                        g.DrawLine(gridPen, SplitX, box.Top, SplitX, box.Top + box.Height)
                    End If
                    If row.Children.Count > 0 Then
                        Dim glyph As New Rectangle(Indent * row.Level + 3, box.Top + (RowHeight - 9) \ 2, 8, 8)
                        g.FillRectangle(Brushes.White, glyph)
                        g.DrawRectangle(Pens.Gray, glyph)
                        g.DrawLine(Pens.Black, glyph.Left + 2, glyph.Top + 4, glyph.Right - 2, glyph.Top + 4)
                        If Not row.IsExpanded Then g.DrawLine(Pens.Black, glyph.Left + 4, glyph.Top + 2, glyph.Left + 4, glyph.Bottom - 2)
                    End If
                    g.DrawLine(gridPen, Indent, box.Top + box.Height - 1, width, box.Top + box.Height - 1)
                Next
            End Using
        End Sub

        Private Sub PaintValue(ByVal g As Graphics, ByVal row As [Property], ByVal rect As Rectangle)
            Dim pv As PropertyValue = row.Value
            If pv.Descriptor Is Nothing Then Return
            Dim value As Object = pv.GetValue()
            Dim color As Color = ValueColor(row)
            If pv.IsCheckbox OrElse pv.IsRadio Then
                OptionPainter.Paint(g, rect, pv, value, RowHeight, Font, color, row.EnabledInTree)
                Return
            End If
            Dim textRect As New Rectangle(rect.X + 2, rect.Y, rect.Width - 2, RowHeight)
            Dim editor As System.Drawing.Design.UITypeEditor = pv.GetEditor()
            If editor IsNot Nothing AndAlso editor.GetPaintValueSupported(pv.Context) Then
                Dim swatch As New Rectangle(textRect.X, rect.Y + 3, 20, RowHeight - 7)
                editor.PaintValue(New System.Drawing.Design.PaintValueEventArgs(pv.Context, value, g, swatch))
                g.DrawRectangle(SystemPens.WindowText, swatch)
                textRect.X += 24
                textRect.Width -= 24
            End If
            TextRenderer.DrawText(g, pv.ToDisplayString(value), Font, textRect, color, TextFlags)
        End Sub
#End Region

#Region "Mouse"
        Private Sub Rows_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim p As New Point(e.X - _rows.AutoScrollPosition.X, e.Y - _rows.AutoScrollPosition.Y)
            Dim box As RowBox = BoxAt(p.Y)
            If box Is Nothing Then Return
            Dim row As [Property] = box.Row
            If row.Children.Count > 0 AndAlso p.X >= Indent * row.Level AndAlso p.X < Indent * (row.Level + 1) Then
                SetExpanded(row, Not row.IsExpanded)
                Return
            End If
            If Not SelectRow(row) Then Return
            Dim local As New Point(p.X - SplitX - 1, p.Y - box.Top)
            If row.IsCategory OrElse local.X < 0 OrElse _inPlace Is Nothing Then
                _rows.Focus()
            ElseIf TypeOf _inPlace Is PropInPlaceCheckbox Then
                DirectCast(_inPlace, PropInPlaceCheckbox).ClickAt(local)
            ElseIf TypeOf _inPlace Is PropInPlaceRadioButton Then
                DirectCast(_inPlace, PropInPlaceRadioButton).ClickAt(local)
            ElseIf TypeOf _inPlace Is InPlaceEdit Then
                DirectCast(_inPlace, InPlaceEdit).TextBox.Focus()
            Else
                _inPlace.Focus()
            End If
        End Sub

        Private Sub Rows_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim box As RowBox = BoxAt(e.Y - _rows.AutoScrollPosition.Y)
            If box IsNot Nothing AndAlso box.Row.Children.Count > 0 AndAlso (box.Row.IsCategory OrElse e.X - _rows.AutoScrollPosition.X < SplitX) Then
                SetExpanded(box.Row, Not box.Row.IsExpanded)
            End If
        End Sub

        Private Sub Rows_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim tip As String = ""
            Dim box As RowBox = BoxAt(e.Y - _rows.AutoScrollPosition.Y)
            If box IsNot Nothing Then
                Dim row As [Property] = box.Row
                Dim x As Integer = e.X - _rows.AutoScrollPosition.X
                If (ToolTipMode And ToolTipModes.ValueIsTooBig) <> 0 Then
                    Dim text As String = row.DisplayName
                    Dim room As Integer = If(row.IsCategory, _rows.ClientSize.Width, SplitX) - LabelLeft(row)
                    If x > SplitX AndAlso Not row.IsCategory AndAlso Not row.Value.IsCheckbox AndAlso Not row.Value.IsRadio Then
                        text = row.Value.ToDisplayString(row.Value.GetValue())
                        room = _rows.ClientSize.Width - SplitX
                    End If
                    If Not String.IsNullOrEmpty(text) AndAlso TextRenderer.MeasureText(text, Font).Width > room - 4 Then tip = text
                End If
                If tip = "" AndAlso (ToolTipMode And ToolTipModes.Hint) <> 0 AndAlso Not CommentsVisibility Then tip = row.Comment
            End If
            If _toolTip.GetToolTip(_rows) <> tip Then _toolTip.SetToolTip(_rows, tip)
        End Sub
#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                _toolTip.Dispose()
                If _boldFont IsNot Nothing Then _boldFont.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
