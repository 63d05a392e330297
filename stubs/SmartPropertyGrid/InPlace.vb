' A small stand-in for the VisualHint SmartPropertyGrid library, written from this program's
' callers. This file holds the event arguments, the in-place controls shown over the value of
' the selected row and the editor service given to UITypeEditors.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace VisualHint.SmartPropertyGrid

#Region "Event arguments"
    Public Class PropertyChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _propEnum As PropertyEnumerator

        Friend Sub New(ByVal propEnum As PropertyEnumerator)
            _propEnum = propEnum
        End Sub

        ''' <summary>The row whose value was changed.</summary>
        Public ReadOnly Property PropertyEnum As PropertyEnumerator
            Get
                Return _propEnum
            End Get
        End Property
    End Class

    Public Class PropertyButtonClickedEventArgs
        Inherits EventArgs

        Private ReadOnly _propEnum As PropertyEnumerator

        Friend Sub New(ByVal propEnum As PropertyEnumerator)
            _propEnum = propEnum
        End Sub

        ''' <summary>The row whose button was clicked.</summary>
        Public ReadOnly Property PropertyEnum As PropertyEnumerator
            Get
                Return _propEnum
            End Get
        End Property
    End Class

    Public Class PropertySelectedEventArgs
        Inherits EventArgs
    End Class

    Public Class PropertyExpandedEventArgs
        Inherits EventArgs

        Private ReadOnly _expanded As Boolean

        Friend Sub New(ByVal expanded As Boolean)
            _expanded = expanded
        End Sub

        ''' <summary>True when the row was expanded, False when it was collapsed.</summary>
        Public ReadOnly Property Expanded As Boolean
            Get
                Return _expanded
            End Get
        End Property
    End Class

    Public Class PropertyUpDownEventArgs
        Inherits EventArgs

        Public Enum UpDownButtons
            Up
            Down
        End Enum

        Private ReadOnly _propEnum As PropertyEnumerator
        Private ReadOnly _button As UpDownButtons

        Friend Sub New(ByVal propEnum As PropertyEnumerator, ByVal button As UpDownButtons, ByVal value As String)
            _propEnum = propEnum
            _button = button
            Me.Value = value
        End Sub

        Public ReadOnly Property PropertyEnum As PropertyEnumerator
            Get
                Return _propEnum
            End Get
        End Property

        Public ReadOnly Property ButtonPressed As UpDownButtons
            Get
                Return _button
            End Get
        End Property

        ''' <summary>
        ''' Arrives holding the current value as text. A handler may replace it with the new
        ''' value; left unchanged, the grid steps a number by one.
        ''' </summary>
        Public Property Value As String
    End Class

    Public Class InPlaceCtrlVisibleEventArgs
        Inherits EventArgs

        Private ReadOnly _propEnum As PropertyEnumerator
        Private ReadOnly _ctrl As Control

        Friend Sub New(ByVal propEnum As PropertyEnumerator, ByVal ctrl As Control)
            _propEnum = propEnum
            _ctrl = ctrl
        End Sub

        Public ReadOnly Property PropertyEnum As PropertyEnumerator
            Get
                Return _propEnum
            End Get
        End Property

        ''' <summary>The control now shown over the value of the row.</summary>
        Public ReadOnly Property InPlaceCtrl As Control
            Get
                Return _ctrl
            End Get
        End Property
    End Class
#End Region

#Region "Check boxes and radio buttons"
    ''' <summary>
    ''' Draws and hit-tests the check boxes and radio buttons of a row, one value per line.
    ''' </summary>
    Friend Module OptionPainter
        Private Const GlyphSize As Integer = 13

        Friend Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal pv As PropertyValue, ByVal current As Object, ByVal lineHeight As Integer, ByVal font As Font, ByVal color As Color, ByVal enabled As Boolean)
            Dim radio As Boolean = pv.IsRadio
            Dim lines As New List(Of KeyValuePair(Of String, Boolean))
            If Not radio AndAlso pv.ValueType Is GetType(Boolean) Then
                lines.Add(New KeyValuePair(Of String, Boolean)(pv.ToDisplayString(current), Object.Equals(current, True)))
            Else
                For Each o As KeyValuePair(Of String, Object) In pv.GetOptions()
                    Dim isOn As Boolean
                    If Not radio AndAlso pv.IsFlags Then
                        Dim bit As Long = Convert.ToInt64(o.Value)
                        isOn = bit <> 0 AndAlso (Convert.ToInt64(current) And bit) = bit
                    Else
                        isOn = Object.Equals(o.Value, current)
                    End If
                    lines.Add(New KeyValuePair(Of String, Boolean)(o.Key, isOn))
                Next
            End If
            Dim state As ButtonState = If(enabled, ButtonState.Normal, ButtonState.Inactive)
            For i As Integer = 0 To lines.Count - 1
                Dim top As Integer = bounds.Top + i * lineHeight
                If top >= bounds.Bottom Then Exit For
                Dim glyph As New Rectangle(bounds.Left + 2, top + (lineHeight - GlyphSize) \ 2, GlyphSize, GlyphSize)
                Dim s As ButtonState = state Or If(lines(i).Value, ButtonState.Checked, ButtonState.Normal)
                If radio Then
                    ControlPaint.DrawRadioButton(g, glyph, s)
                Else
                    ControlPaint.DrawCheckBox(g, glyph, s)
                End If
                Dim textRect As New Rectangle(glyph.Right + 4, top, Math.Max(0, bounds.Right - glyph.Right - 4), lineHeight)
                TextRenderer.DrawText(g, lines(i).Key, font, textRect, color, PropertyGrid.TextFlags)
            Next
        End Sub

        ''' <summary>
        ''' The value after a click on the given line, or Nothing when the click changes nothing.
        ''' </summary>
        Friend Function Click(ByVal pv As PropertyValue, ByVal current As Object, ByVal line As Integer) As Object
            If pv.IsRadio Then
                Dim options As List(Of KeyValuePair(Of String, Object)) = pv.GetOptions()
                If line < 0 OrElse line >= options.Count Then Return Nothing
                If Object.Equals(options(line).Value, current) Then Return Nothing
                Return options(line).Value
            End If
            If pv.ValueType Is GetType(Boolean) Then
                If line <> 0 Then Return Nothing
                Return Not Object.Equals(current, True)
            End If
            If pv.IsFlags Then
                Dim options As List(Of KeyValuePair(Of String, Object)) = pv.GetOptions()
                If line < 0 OrElse line >= options.Count Then Return Nothing
                Dim bits As Long = Convert.ToInt64(current) Xor Convert.ToInt64(options(line).Value)
                Return [Enum].ToObject(pv.ValueType, bits)
            End If
            Return Nothing
        End Function
    End Module

    ''' <summary>
    ''' The check boxes of the selected row. With RealtimeChange (the default) each click is
    ''' written at once; with it turned off the value is written when the control is left or hidden.
    ''' </summary>
    Public Class PropInPlaceCheckbox
        Inherits Control

        Friend Row As [Property]
        Friend Grid As PropertyGrid
        Friend Pending As Object
        Friend HasPending As Boolean

        Public Property RealtimeChange As Boolean = True

        Friend Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            OptionPainter.Paint(e.Graphics, ClientRectangle, Row.Value, If(HasPending, Pending, Row.Value.GetValue()), Grid.RowHeight, Font, Grid.ValueColor(Row), True)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            ClickAt(e.Location)
        End Sub

        Friend Sub ClickAt(ByVal p As Point)
            Focus()
            Dim newValue As Object = OptionPainter.Click(Row.Value, If(HasPending, Pending, Row.Value.GetValue()), p.Y \ Grid.RowHeight)
            If newValue Is Nothing Then Return
            Pending = newValue
            HasPending = True
            Invalidate()
            If RealtimeChange Then CommitPending()
        End Sub

        Friend Sub CommitPending()
            If Not HasPending Then Return
            HasPending = False
            Grid.CommitValue(Row, Pending)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            MyBase.OnLeave(e)
            CommitPending()
        End Sub
    End Class

    ''' <summary>
    ''' The radio buttons of the selected row. With RealtimeChange (the default) each click is
    ''' written at once; with it turned off the value is written when the control is left or hidden.
    ''' </summary>
    Public Class PropInPlaceRadioButton
        Inherits Control

        Friend Row As [Property]
        Friend Grid As PropertyGrid
        Friend Pending As Object
        Friend HasPending As Boolean

        Public Property RealtimeChange As Boolean = True

        Friend Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            OptionPainter.Paint(e.Graphics, ClientRectangle, Row.Value, If(HasPending, Pending, Row.Value.GetValue()), Grid.RowHeight, Font, Grid.ValueColor(Row), True)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            ClickAt(e.Location)
        End Sub

        Friend Sub ClickAt(ByVal p As Point)
            Focus()
            Dim newValue As Object = OptionPainter.Click(Row.Value, If(HasPending, Pending, Row.Value.GetValue()), p.Y \ Grid.RowHeight)
            If newValue Is Nothing Then Return
            Pending = newValue
            HasPending = True
            Invalidate()
            If RealtimeChange Then CommitPending()
        End Sub

        Friend Sub CommitPending()
            If Not HasPending Then Return
            HasPending = False
            Grid.CommitValue(Row, Pending)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            MyBase.OnLeave(e)
            CommitPending()
        End Sub
    End Class
#End Region

#Region "Text, list and button editing"
    ''' <summary>A button that does not take the focus from the text box beside it.</summary>
    Friend Class InPlaceButton
        Inherits Button

        Friend Sub New(ByVal text As String)
            Me.Text = text
            SetStyle(ControlStyles.Selectable, False)
            TabStop = False
            FlatStyle = FlatStyle.System
            Dock = DockStyle.Right
            Width = 18
            Font = New Font(FontFamily.GenericSansSerif, 6.5F)
        End Sub
    End Class

    ''' <summary>
    ''' A text box for the value, with up/down buttons ("editupdown"), a button ("editbutton") or
    ''' the button of the member's UITypeEditor. Enter or leaving writes the text; a refused
    ''' value keeps the focus on the row.
    ''' </summary>
    Friend Class InPlaceEdit
        Inherits UserControl

        Friend ReadOnly Row As [Property]
        Friend ReadOnly Grid As PropertyGrid
        Friend ReadOnly TextBox As New TextBox
        Private _loading As Boolean
        Friend Dirty As Boolean

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            Me.Grid = grid
            Me.Row = row
            TextBox.BorderStyle = BorderStyle.None
            TextBox.ReadOnly = row.Value.Descriptor.IsReadOnly OrElse row.Value.Descriptor.Attributes(GetType(ForceEditorAttribute)) IsNot Nothing
            Dim editor As System.Drawing.Design.UITypeEditor = row.Value.GetEditor()
            If row.FeelIs("editupdown") Then
                Dim panel As New Panel With {.Dock = DockStyle.Right, .Width = 16}
                Dim up As New InPlaceButton(ChrW(&H25B2)) With {.Dock = DockStyle.Top}
                Dim down As New InPlaceButton(ChrW(&H25BC)) With {.Dock = DockStyle.Fill}
                AddHandler up.Click, Sub() UpDown(PropertyUpDownEventArgs.UpDownButtons.Up)
                AddHandler down.Click, Sub() UpDown(PropertyUpDownEventArgs.UpDownButtons.Down)
                AddHandler panel.Resize, Sub() up.Height = panel.Height \ 2
                panel.Controls.Add(down)
                panel.Controls.Add(up)
                Controls.Add(panel)
            ElseIf row.FeelIs("editbutton") Then
                Dim b As New InPlaceButton("...")
                AddHandler b.Click, Sub() If CommitText() Then Grid.ButtonClicked(Row)
                Controls.Add(b)
            ElseIf editor IsNot Nothing AndAlso editor.GetEditStyle(row.Value.Context) <> Drawing.Design.UITypeEditorEditStyle.None Then
                Dim dropDown As Boolean = editor.GetEditStyle(row.Value.Context) = Drawing.Design.UITypeEditorEditStyle.DropDown
                Dim b As New InPlaceButton(If(dropDown, ChrW(&H25BC).ToString(), "..."))
                AddHandler b.Click, Sub() OpenEditor(editor)
                Controls.Add(b)
            End If
            Controls.Add(TextBox)
            LoadText()
            AddHandler TextBox.TextChanged, Sub() If Not _loading Then Dirty = True
            AddHandler TextBox.KeyDown, AddressOf TextBox_KeyDown
            AddHandler TextBox.Validating, AddressOf TextBox_Validating
        End Sub

        ''' <summary>The text box fills the space left of the buttons, centred in height.</summary>
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim right As Integer = ClientSize.Width
            For Each c As Control In Controls
                If c IsNot TextBox Then right = Math.Min(right, c.Left)
            Next
            TextBox.SetBounds(2, Math.Max(0, (ClientSize.Height - TextBox.Height) \ 2), Math.Max(0, right - 2), TextBox.Height)
        End Sub

        ''' <summary>Shows the member's current value.</summary>
        Friend Sub LoadText()
            _loading = True
            TextBox.Text = Row.Value.ToDisplayString(Row.Value.GetValue())
            TextBox.BackColor = Grid.GridBackColor
            TextBox.ForeColor = Grid.ValueColor(Row)
            _loading = False
            Dirty = False
        End Sub

        ''' <summary>Writes typed text; False when it is refused (the text box then stays).</summary>
        Friend Function CommitText() As Boolean
            If Not Dirty Then Return True
            If Grid.CommitText(Row, TextBox.Text) Then
                If Not IsDisposed Then LoadText()
                Return True
            End If
            If Not IsDisposed Then
                TextBox.BackColor = Color.MistyRose
                TextBox.SelectAll()
            End If
            Return False
        End Function

        Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Enter
                    e.SuppressKeyPress = True
                    CommitText()
                Case Keys.Escape
                    e.SuppressKeyPress = True
                    LoadText()
                Case Keys.Up, Keys.Down
                    If Row.FeelIs("editupdown") Then
                        e.Handled = True
                        UpDown(If(e.KeyCode = Keys.Up, PropertyUpDownEventArgs.UpDownButtons.Up, PropertyUpDownEventArgs.UpDownButtons.Down))
                    End If
            End Select
        End Sub

        Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            If Not CommitText() Then e.Cancel = True
        End Sub

        ''' <summary>
        ''' Raises OnPropertyUpDown with the shown value; when the handler leaves it unchanged a
        ''' number is stepped by one. A refused result leaves the value as it was.
        ''' </summary>
        Private Sub UpDown(ByVal button As PropertyUpDownEventArgs.UpDownButtons)
            Dim text As String = TextBox.Text
            Dim e As New PropertyUpDownEventArgs(Grid.EnumeratorOf(Row), button, text)
            Grid.RaiseUpDown(e)
            Dim result As String = e.Value
            If result = text Then
                Dim number As Decimal
                If Not Decimal.TryParse(text, Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture, number) Then Return
                number += If(button = PropertyUpDownEventArgs.UpDownButtons.Up, 1D, -1D)
                result = number.ToString(Globalization.CultureInfo.CurrentCulture)
            End If
            Grid.CommitText(Row, result)
            If Not IsDisposed Then LoadText()
        End Sub

        Private Sub OpenEditor(ByVal editor As System.Drawing.Design.UITypeEditor)
            If Not CommitText() Then Return
            Dim oldValue As Object = Row.Value.GetValue()
            Grid.EditorService.Anchor = Me
            Dim newValue As Object = editor.EditValue(Row.Value.Context, Row.Value.Context, oldValue)
            If Not Object.Equals(oldValue, newValue) Then Grid.CommitValue(Row, newValue)
            If Not IsDisposed Then LoadText()
        End Sub
    End Class

    ''' <summary>
    ''' A drop-down list of the possible values ("list" feel, or values that can only be chosen).
    ''' A choice is written at once; typed text, where allowed, on Enter or leaving.
    ''' </summary>
    Friend Class InPlaceList
        Inherits ComboBox

        Friend ReadOnly Row As [Property]
        Friend ReadOnly Grid As PropertyGrid
        Private ReadOnly _options As List(Of KeyValuePair(Of String, Object))
        Private _loading As Boolean
        Friend Dirty As Boolean

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            Me.Grid = grid
            Me.Row = row
            _options = row.Value.GetOptions()
            DropDownStyle = If(row.Value.OptionsExclusive(), ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            FlatStyle = FlatStyle.Flat
            For Each o As KeyValuePair(Of String, Object) In _options
                Items.Add(o.Key)
            Next
            LoadText()
        End Sub

        Friend Sub LoadText()
            _loading = True
            Dim current As Object = Row.Value.GetValue()
            SelectedIndex = _options.FindIndex(Function(o) Object.Equals(o.Value, current))
            If SelectedIndex < 0 AndAlso DropDownStyle = ComboBoxStyle.DropDown Then Text = Row.Value.ToDisplayString(current)
            _loading = False
            Dirty = False
        End Sub

        Protected Overrides Sub OnSelectionChangeCommitted(ByVal e As EventArgs)
            MyBase.OnSelectionChangeCommitted(e)
            If SelectedIndex < 0 Then Return
            Dirty = False
            Grid.CommitValue(Row, _options(SelectedIndex).Value)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not _loading AndAlso DropDownStyle = ComboBoxStyle.DropDown Then Dirty = True
        End Sub

        Friend Function CommitText() As Boolean
            If Not Dirty Then Return True
            Dim index As Integer = _options.FindIndex(Function(o) o.Key = Text)
            Dim ok As Boolean = If(index >= 0, Grid.CommitValue(Row, _options(index).Value), Grid.CommitText(Row, Text))
            If ok AndAlso Not IsDisposed Then LoadText()
            Return ok
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                CommitText()
            End If
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnValidating(e)
            If Not CommitText() Then e.Cancel = True
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' The service through which UITypeEditors open their drop-down control under the row, or
    ''' their dialog.
    ''' </summary>
    Friend Class EditorService
        Implements IWindowsFormsEditorService

        Private ReadOnly _grid As PropertyGrid
        Private _dropDown As DropDown
        ''' <summary>The control under which the drop-down opens.</summary>
        Friend Anchor As Control

        Friend Sub New(ByVal grid As PropertyGrid)
            _grid = grid
        End Sub

        ''' <summary>Shows the control under the row and returns when the drop-down closes.</summary>
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
            Dim anchor As Control = If(Me.Anchor, _grid)
            Dim host As New ToolStripControlHost(control) With {.Margin = Padding.Empty, .Padding = Padding.Empty, .AutoSize = False, .Size = control.Size}
            ' The editor keeps its own font; the drop-down's larger menu font would scale it past its size.
            _dropDown = New DropDown With {.Padding = Padding.Empty, .AutoClose = True, .Font = control.Font}
            _dropDown.Items.Add(host)
            _dropDown.Show(anchor, New Point(0, anchor.Height))
            control.Focus()
            Application.AddMessageFilter(_dropDown)
            While _dropDown.Visible
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            Application.RemoveMessageFilter(_dropDown)
            _dropDown.Items.Remove(host)
            host.Control.Parent = Nothing
            _dropDown.Dispose()
            _dropDown = Nothing
        End Sub

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            If _dropDown IsNot Nothing Then _dropDown.Dismiss()
        End Sub

        ''' <summary>
        ''' Closes as Escape closes it, which under Mono also ends its hold on the keyboard; a plain
        ''' Close leaves Mono routing the next click to the disposed drop-down.
        ''' </summary>
        Private Class DropDown
            Inherits ToolStripDropDown
            Implements IMessageFilter
            Private Const WM_KEYDOWN As Integer = &H100
            Private Const WM_LBUTTONDOWN As Integer = &H201
            Private Const WM_RBUTTONDOWN As Integer = &H204
            Private Const WM_MBUTTONDOWN As Integer = &H207

            Friend Sub Dismiss()
                ProcessDialogKey(Keys.Escape)
            End Sub

            ''' <summary>
            ''' Application.DoEvents, which the wait runs, leaves out what Mono's message loop does
            ''' for an open drop-down: dialog keys never reach it from the focused picker and a press
            ''' elsewhere does not close it. So Escape, or a press outside it, dismisses it here; the
            ''' press goes no further, as it would otherwise reach the sheet while its editor still waits.
            ''' </summary>
            Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                Dim escape As Boolean = m.Msg = WM_KEYDOWN AndAlso CType(m.WParam.ToInt32(), Keys) = Keys.Escape
                Dim pressOutside As Boolean = (m.Msg = WM_LBUTTONDOWN OrElse m.Msg = WM_RBUTTONDOWN OrElse m.Msg = WM_MBUTTONDOWN) AndAlso Not Bounds.Contains(MousePosition)
                If escape OrElse pressOutside Then Dismiss()
                Return escape OrElse pressOutside
            End Function
        End Class

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog(_grid.FindForm())
        End Function
    End Class

End Namespace
