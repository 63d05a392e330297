' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' Items are components; each shows itself through a standard ToolStripItem (its view), which the
' container that holds the item puts on its ToolStrip.

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Common base of all items: name, text, enabled and visible state, tooltip, sub-items and Click.
    ''' </summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class BaseItem
        Inherits Component

        ''' <summary>
        ''' Shows tooltips on views that host a control (the strip's own tooltips do not reach them).
        ''' </summary>
        Private Shared ReadOnly s_hostedTooltip As New ToolTip()

        Private m_view As ToolStripItem
        Private m_name As String = ""
        Private m_text As String = ""
        Private m_enabled As Boolean = True
        Private m_visible As Boolean = True
        Private m_tooltip As String = ""
        Private m_superTooltip As String = ""
        Private m_subItems As SubItemsCollection

        Public Event Click As EventHandler

        ''' <summary>
        ''' The control or item whose collection holds this item.
        ''' </summary>
        Friend Property ContainerOwner As Object

        ''' <summary>
        ''' The ToolStripItem that shows this item, or Nothing for items that are not shown on a strip.
        ''' </summary>
        Friend ReadOnly Property View As ToolStripItem
            Get
                Return m_view
            End Get
        End Property

        Protected Sub SetView(view As ToolStripItem)
            m_view = view
            m_view.Name = m_name
            m_view.Text = m_text
            AddHandler m_view.Click, Sub(sender, e)
                                         ' Clicked in its strip's overflow drop-down: the drop-down
                                         ' closes before the command runs (it may open a dialog).
                                         If m_view.IsOnOverflow AndAlso m_view.Owner IsNot Nothing Then m_view.Owner.OverflowButton.HideDropDown()
                                         OnClick(e)
                                     End Sub
        End Sub

        Public Property Name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = If(value, "")
                If m_view IsNot Nothing Then m_view.Name = m_name
            End Set
        End Property

        Public Overridable Property Text As String
            Get
                If m_view IsNot Nothing Then Return m_view.Text
                Return m_text
            End Get
            Set(value As String)
                m_text = If(value, "")
                If m_view IsNot Nothing Then m_view.Text = m_text
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
            Set(value As Boolean)
                m_enabled = value
                If m_view IsNot Nothing Then m_view.Enabled = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_visible
            End Get
            Set(value As Boolean)
                m_visible = value
                If m_view IsNot Nothing Then m_view.Available = value
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return m_tooltip
            End Get
            Set(value As String)
                m_tooltip = If(value, "")
                ShowTooltip()
            End Set
        End Property

        ''' <summary>
        ''' Text given by SuperTooltip.SetSuperTooltip; shown instead of Tooltip while not empty.
        ''' </summary>
        Friend Property SuperTooltipText As String
            Get
                Return m_superTooltip
            End Get
            Set(value As String)
                m_superTooltip = If(value, "")
                ShowTooltip()
            End Set
        End Property

        Private Sub ShowTooltip()
            If m_view Is Nothing Then Return
            Dim text As String = If(m_superTooltip <> "", m_superTooltip, m_tooltip)
            m_view.ToolTipText = text
            Dim host = TryCast(m_view, ToolStripControlHost)
            If host IsNot Nothing Then s_hostedTooltip.SetToolTip(host.Control, text)
        End Sub

        ''' <summary>
        ''' The items shown inside this one (by item containers and drop-down buttons).
        ''' </summary>
        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                If m_subItems Is Nothing Then m_subItems = New SubItemsCollection(Me, AddressOf OnSubItemsChanged)
                Return m_subItems
            End Get
        End Property

        ''' <summary>
        ''' Called when the sub-items change: by default the container holding this item shows its
        ''' items again.
        ''' </summary>
        Friend Overridable Sub OnSubItemsChanged()
            Dim parentItem = TryCast(ContainerOwner, BaseItem)
            If parentItem IsNot Nothing Then
                parentItem.OnSubItemsChanged()
                Return
            End If
            Dim host = TryCast(ContainerOwner, IItemsHost)
            If host IsNot Nothing Then host.ShowItems()
        End Sub

        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso m_view IsNot Nothing Then m_view.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    ''' A button on a bar. With sub-items it opens them in a drop-down (see Expanded).
    ''' </summary>
    Public Class ButtonItem
        Inherits BaseItem

        Private ReadOnly m_button As ToolStripButton
        Private m_dropDown As ToolStripDropDownMenu
        Private m_buttonStyle As eButtonStyle
        Private m_imagePosition As eImagePosition

        Public Sub New()
            m_button = New ToolStripButton() With {
                .AutoToolTip = False,
                .ImageScaling = ToolStripItemImageScaling.None}
            SetView(m_button)
            UpdateDisplay()
        End Sub

        Public ReadOnly Property Shortcuts As New ShortcutsCollection()
        Public Property BeginGroup As Boolean
        Public Property SubItemsExpandWidth As Integer
        Public Property RibbonWordWrap As Boolean
        Public Property KeyTips As String = ""

        Public Property Image As Image
            Get
                Return m_button.Image
            End Get
            Set(value As Image)
                m_button.Image = value
                UpdateDisplay()
            End Set
        End Property

        Public Property ButtonStyle As eButtonStyle
            Get
                Return m_buttonStyle
            End Get
            Set(value As eButtonStyle)
                m_buttonStyle = value
                UpdateDisplay()
            End Set
        End Property

        Public Property ImagePosition As eImagePosition
            Get
                Return m_imagePosition
            End Get
            Set(value As eImagePosition)
                m_imagePosition = value
                UpdateDisplay()
            End Set
        End Property

        ''' <summary>
        ''' Whether the drop-down with the sub-items is open.
        ''' </summary>
        Public Property Expanded As Boolean
            Get
                Return m_dropDown IsNot Nothing AndAlso m_dropDown.Visible
            End Get
            Set(value As Boolean)
                If value Then
                    Dim owner = m_button.Owner
                    If owner Is Nothing OrElse m_dropDown Is Nothing OrElse SubItems.Count = 0 Then Return
                    m_dropDown.Show(owner, New Point(m_button.Bounds.Left, m_button.Bounds.Bottom))
                ElseIf m_dropDown IsNot Nothing Then
                    m_dropDown.Close()
                End If
            End Set
        End Property

        Friend Overrides Sub OnSubItemsChanged()
            If m_dropDown Is Nothing Then m_dropDown = New ToolStripDropDownMenu()
            ItemLayout.Show(m_dropDown, SubItems)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If m_dropDown IsNot Nothing AndAlso SubItems.Count > 0 Then Expanded = Not Expanded
        End Sub

        Private Sub UpdateDisplay()
            If m_button.Image Is Nothing OrElse m_buttonStyle = eButtonStyle.ImageAndText Then
                m_button.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Else
                m_button.DisplayStyle = ToolStripItemDisplayStyle.Image
            End If
            Select Case m_imagePosition
                Case eImagePosition.Top
                    m_button.TextImageRelation = TextImageRelation.ImageAboveText
                Case eImagePosition.Right
                    m_button.TextImageRelation = TextImageRelation.TextBeforeImage
                Case Else
                    m_button.TextImageRelation = TextImageRelation.ImageBeforeText
            End Select
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso m_dropDown IsNot Nothing Then m_dropDown.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    ''' A text label on a bar; it raises Click when clicked.
    ''' </summary>
    Public Class LabelItem
        Inherits BaseItem

        Private ReadOnly m_label As ToolStripLabel
        Private m_cursor As Cursor

        Public Sub New()
            m_label = New ToolStripLabel()
            SetView(m_label)
            AddHandler m_label.MouseEnter, Sub(sender, e) If m_cursor IsNot Nothing AndAlso m_label.Owner IsNot Nothing Then m_label.Owner.Cursor = m_cursor
            AddHandler m_label.MouseLeave, Sub(sender, e) If m_cursor IsNot Nothing AndAlso m_label.Owner IsNot Nothing Then m_label.Owner.Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Mouse cursor shown while the pointer is over the label.
        ''' </summary>
        Public Property Cursor As Cursor
            Get
                Return m_cursor
            End Get
            Set(value As Cursor)
                m_cursor = value
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return m_label.ForeColor
            End Get
            Set(value As Color)
                m_label.ForeColor = value
            End Set
        End Property

        Public Property PaddingLeft As Integer
            Get
                Return m_label.Padding.Left
            End Get
            Set(value As Integer)
                Dim p = m_label.Padding
                m_label.Padding = New Padding(value, p.Top, p.Right, p.Bottom)
            End Set
        End Property

        Public Property PaddingTop As Integer
            Get
                Return m_label.Padding.Top
            End Get
            Set(value As Integer)
                Dim p = m_label.Padding
                m_label.Padding = New Padding(p.Left, value, p.Right, p.Bottom)
            End Set
        End Property

        Public Property PaddingRight As Integer
            Get
                Return m_label.Padding.Right
            End Get
            Set(value As Integer)
                Dim p = m_label.Padding
                m_label.Padding = New Padding(p.Left, p.Top, value, p.Bottom)
            End Set
        End Property

        Public Property PaddingBottom As Integer
            Get
                Return m_label.Padding.Bottom
            End Get
            Set(value As Integer)
                Dim p = m_label.Padding
                m_label.Padding = New Padding(p.Left, p.Top, p.Right, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A check box on a bar; clicking it toggles Checked.
    ''' </summary>
    Public Class CheckBoxItem
        Inherits BaseItem

        Private ReadOnly m_checkBox As ItemCheckBox

        Public Sub New()
            m_checkBox = New ItemCheckBox()
            SetView(New ToolStripControlHost(m_checkBox))
        End Sub

        Public Property Checked As Boolean
            Get
                Return m_checkBox.Checked
            End Get
            Set(value As Boolean)
                m_checkBox.Checked = value
            End Set
        End Property

        ''' <summary>
        ''' A check box that asks the strip for room for its whole text in its current font and takes
        ''' that size itself (the strip's host sizes only itself, not the box it holds).
        ''' </summary>
        Private Class ItemCheckBox
            Inherits CheckBox

            Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
                Dim textSize = TextRenderer.MeasureText(Text, Font)
                Return New Size(textSize.Width + 24, Math.Max(textSize.Height, 16) + 4)
            End Function

            Protected Overrides Sub OnTextChanged(e As EventArgs)
                MyBase.OnTextChanged(e)
                Size = GetPreferredSize(Size.Empty)
            End Sub

            Protected Overrides Sub OnFontChanged(e As EventArgs)
                MyBase.OnFontChanged(e)
                Size = GetPreferredSize(Size.Empty)
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' A text box on a bar; Text is what the user typed.
    ''' </summary>
    Public Class TextBoxItem
        Inherits BaseItem

        Private ReadOnly m_textBox As ItemTextBox

        Public Sub New()
            m_textBox = New ItemTextBox() With {.Width = 64}
            SetView(New ToolStripControlHost(m_textBox))
        End Sub

        Public Property WatermarkColor As Color

        Public Property MaxLength As Integer
            Get
                Return m_textBox.MaxLength
            End Get
            Set(value As Integer)
                m_textBox.MaxLength = value
            End Set
        End Property

        Public Property TextAlign As HorizontalAlignment
            Get
                Return m_textBox.TextAlign
            End Get
            Set(value As HorizontalAlignment)
                m_textBox.TextAlign = value
            End Set
        End Property

        ''' <summary>
        ''' A text box that keeps its width on a strip (the strip asks for the preferred size).
        ''' </summary>
        Private Class ItemTextBox
            Inherits TextBox

            Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
                Return New Size(Width, MyBase.GetPreferredSize(proposedSize).Height)
            End Function

        End Class

    End Class

    ''' <summary>
    ''' A drop-down list on a bar holding ComboItem entries. Click is raised when the list is clicked
    ''' and when the selected entry changes.
    ''' </summary>
    Public Class ComboBoxItem
        Inherits BaseItem

        Private ReadOnly m_combo As ToolStripComboBox

        Public Sub New()
            m_combo = New ToolStripComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
            SetView(m_combo)
            AddHandler m_combo.SelectedIndexChanged, Sub(sender, e) OnClick(e)
        End Sub

        Public Property ItemAlignment As eItemAlignment
        Public Property Stretch As Boolean

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return m_combo.Items
            End Get
        End Property

        Public Property SelectedItem As DevComponents.Editors.ComboItem
            Get
                Return TryCast(m_combo.SelectedItem, DevComponents.Editors.ComboItem)
            End Get
            Set(value As DevComponents.Editors.ComboItem)
                m_combo.SelectedItem = value
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return m_combo.SelectedIndex
            End Get
            Set(value As Integer)
                m_combo.SelectedIndex = value
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return m_combo.DropDownHeight
            End Get
            Set(value As Integer)
                m_combo.DropDownHeight = value
            End Set
        End Property

        Public Property ItemHeight As Integer
            Get
                Return m_combo.ComboBox.ItemHeight
            End Get
            Set(value As Integer)
                m_combo.ComboBox.ItemHeight = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A progress bar on a bar.
    ''' </summary>
    Public Class ProgressBarItem
        Inherits BaseItem

        Private ReadOnly m_progress As ToolStripProgressBar

        Public Sub New()
            m_progress = New ToolStripProgressBar()
            SetView(m_progress)
        End Sub

        Public ReadOnly Property BackStyle As New ElementStyle()
        Public Property ChunkGradientAngle As Single
        Public Property MenuVisibility As eMenuVisibility
        Public Property RecentlyUsed As Boolean

        Public Property Width As Integer
            Get
                Return m_progress.Width
            End Get
            Set(value As Integer)
                m_progress.AutoSize = False
                m_progress.Width = value
            End Set
        End Property

        Public Property Minimum As Integer
            Get
                Return m_progress.Minimum
            End Get
            Set(value As Integer)
                m_progress.Minimum = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return m_progress.Maximum
            End Get
            Set(value As Integer)
                m_progress.Maximum = value
            End Set
        End Property

        Public Property [Step] As Integer
            Get
                Return m_progress.Step
            End Get
            Set(value As Integer)
                m_progress.Step = value
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return m_progress.Value
            End Get
            Set(value As Integer)
                m_progress.Value = Math.Max(m_progress.Minimum, Math.Min(m_progress.Maximum, value))
            End Set
        End Property

        Public Sub PerformStep()
            m_progress.PerformStep()
        End Sub

    End Class

    ''' <summary>
    ''' Groups items inside a container; the container shows them in the container's own row or flow
    ''' or, with LayoutOrientation Vertical, in a column of their own.
    ''' </summary>
    Public Class ItemContainer
        Inherits BaseItem

        Private m_column As ItemStrip
        Private m_columnView As ColumnHost

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public ReadOnly Property TitleStyle As New ElementStyle()
        Public Property LayoutOrientation As eOrientation
        Public Property MultiLine As Boolean
        Public Property FixedSize As Size
        Public Property MinimumSize As Size
        Public Property HorizontalItemAlignment As eHorizontalItemsAlignment
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
        Public Property ResizeItemsToFit As Boolean
        Public Property ItemSpacing As Integer

        ''' <summary>
        ''' The strip item showing the sub-items stacked in a column (for LayoutOrientation Vertical).
        ''' </summary>
        Friend Function ShowColumn() As ToolStripItem
            If m_column Is Nothing Then
                ' Dock first: setting it afterwards would turn the strip back to horizontal.
                m_column = New ItemStrip() With {
                    .Dock = DockStyle.None,
                    .AutoSize = False,
                    .LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow,
                    .BackgroundStyle = BackgroundStyle}
                m_columnView = New ColumnHost(m_column)
            End If
            ItemLayout.Show(m_column, SubItems)
            Return m_columnView
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso m_columnView IsNot Nothing Then m_columnView.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    ''' Holds the column strip of a vertical ItemContainer on its container's strip: it asks for the
    ''' column's full size and gives the column all of its own bounds.
    ''' </summary>
    Friend Class ColumnHost
        Inherits ToolStripControlHost

        Public Sub New(column As ItemStrip)
            MyBase.New(column)
        End Sub

        Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size
            Return Control.GetPreferredSize(Size.Empty)
        End Function

        Protected Overrides Sub OnBoundsChanged()
            MyBase.OnBoundsChanged()
            Control.Bounds = Bounds
        End Sub

        ''' <summary>
        ''' Only an explicit Dispose disposes the column: run by the finalizer at exit, Mono's
        ''' disposing of the strip's items would call into a display connection already closed.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    ''' The page of a bar in dock-container layout: it shows Control under the bar's caption.
    ''' Width is the width of the docked bar.
    ''' </summary>
    Public Class DockContainerItem
        Inherits BaseItem

        Private m_control As Control
        Private m_width As Integer

        Public Property Control As Control
            Get
                Return m_control
            End Get
            Set(value As Control)
                m_control = value
                Dim bar = TryCast(ContainerOwner, Bar)
                If bar IsNot Nothing Then bar.PerformLayout()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Dim bar = TryCast(ContainerOwner, Bar)
                If bar IsNot Nothing Then Return bar.Width
                Return m_width
            End Get
            Set(value As Integer)
                ' A width of zero or less (nothing saved yet) keeps the current width.
                If value <= 0 Then Return
                m_width = value
                Dim bar = TryCast(ContainerOwner, Bar)
                If bar IsNot Nothing Then bar.SetDockedWidth(value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A control that shows items; ShowItems puts their views on it again.
    ''' </summary>
    Friend Interface IItemsHost
        Sub ShowItems()
    End Interface

    Friend Module ItemLayout

        ''' <summary>
        ''' Puts the views of the items on the strip in order, the items of an ItemContainer in its
        ''' place (those of a vertical one in a column).
        ''' </summary>
        Friend Sub Show(strip As ToolStrip, items As IEnumerable(Of BaseItem))
            strip.SuspendLayout()
            strip.Items.Clear()
            Dim views As New List(Of ToolStripItem)
            For Each item As BaseItem In items
                AddViews(item, views)
            Next
            strip.Items.AddRange(views.ToArray())
            strip.ResumeLayout(True)
        End Sub

        Private Sub AddViews(item As BaseItem, views As List(Of ToolStripItem))
            Dim container = TryCast(item, ItemContainer)
            If container IsNot Nothing AndAlso container.LayoutOrientation = eOrientation.Vertical Then
                views.Add(container.ShowColumn())
            ElseIf container IsNot Nothing Then
                For Each subItem As BaseItem In item.SubItems
                    AddViews(subItem, views)
                Next
            ElseIf item.View IsNot Nothing Then
                views.Add(item.View)
            End If
        End Sub

    End Module

    ''' <summary>
    ''' The ToolStrip that containers use to show their items: no grip, no overflow button unless the
    ''' container turns it on (RibbonBar.AutoOverflowEnabled), a flat background.
    ''' </summary>
    Friend Class ItemStrip
        Inherits ToolStrip

        Public Sub New()
            MyBase.New()
            GripStyle = ToolStripGripStyle.Hidden
            CanOverflow = False
            ShowItemToolTips = True
            TabStop = False
            Renderer = New ItemStripRenderer()
        End Sub

        ''' <summary>
        ''' Style whose BackColor, when set, paints the background.
        ''' </summary>
        Public Property BackgroundStyle As ElementStyle

    End Class

    Friend Class ItemStripRenderer
        Inherits ToolStripProfessionalRenderer

        Protected Overrides Sub OnRenderToolStripBackground(e As ToolStripRenderEventArgs)
            Dim strip = TryCast(e.ToolStrip, ItemStrip)
            Dim color As Color = e.ToolStrip.BackColor
            If strip IsNot Nothing AndAlso strip.BackgroundStyle IsNot Nothing AndAlso Not strip.BackgroundStyle.BackColor.IsEmpty Then
                color = strip.BackgroundStyle.BackColor
            End If
            Using brush As New SolidBrush(color)
                e.Graphics.FillRectangle(brush, e.AffectedBounds)
            End Using
        End Sub

        Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
        End Sub

    End Class

End Namespace
