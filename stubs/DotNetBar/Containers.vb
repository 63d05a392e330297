' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' Containers: controls that show their items on a ToolStrip.

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' A toolbar showing its items in a row or, with LayoutType DockContainer, a pane showing its
    ''' caption (Text) above the control of its DockContainerItem.
    ''' </summary>
    Public Class Bar
        Inherits Control
        Implements ISupportInitialize, IItemsHost

        Private ReadOnly m_strip As ItemStrip
        Private ReadOnly m_items As SubItemsCollection
        Private m_layoutType As eLayoutType

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            m_strip = New ItemStrip() With {.Dock = DockStyle.Fill}
            Controls.Add(m_strip)
            m_items = New SubItemsCollection(Me, AddressOf ShowItems)
        End Sub

        Private Sub ShowItems() Implements IItemsHost.ShowItems
            ItemLayout.Show(m_strip, m_items)
            PerformLayout()
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return m_items
            End Get
        End Property

        Public Property LayoutType As eLayoutType
            Get
                Return m_layoutType
            End Get
            Set(value As eLayoutType)
                m_layoutType = value
                m_strip.Visible = (value <> eLayoutType.DockContainer)
                PerformLayout()
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' In this stub AntiAlias through GrabHandleStyle only keep the value they are given and
        ''' nothing reads them, while in DotNetBar they change how the bar is drawn and whether it
        ''' can be moved, docked to each side, undocked, customized or auto-hidden.
        ''' </summary>
        Public Property AntiAlias As Boolean
        Public Property ItemSpacing As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingTop As Integer
        Public Property RoundCorners As Boolean
        Public Property SingleLineColor As Color
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle
        Public Property TabNavigation As Boolean
        Public Property CanAutoHide As Boolean
        Public Property CanCustomize As Boolean
        Public Property CanDockBottom As Boolean
        Public Property CanDockLeft As Boolean
        Public Property CanDockRight As Boolean
        Public Property CanDockTab As Boolean
        Public Property CanDockTop As Boolean
        Public Property CanMove As Boolean
        Public Property CanReorderTabs As Boolean
        Public Property CanUndock As Boolean
        Public Property DockSide As eDockSide
        Public Property FadeEffect As Boolean
        Public Property AutoCreateCaptionMenu As Boolean
        Public Property AutoSyncBarCaption As Boolean
        Public Property GrabHandleStyle As eGrabHandleStyle

        Private ReadOnly Property CaptionHeight As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        ''' <summary>
        ''' Makes the docked bar the given width: through its dock site when it sits in one.
        ''' </summary>
        Friend Sub SetDockedWidth(width As Integer)
            Dim site = TryCast(Parent, DockSite)
            If site IsNot Nothing AndAlso (site.Dock = DockStyle.Left OrElse site.Dock = DockStyle.Right) Then
                site.Width = width + DockSite.GripSize
            Else
                Me.Width = width
            End If
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If m_layoutType <> eLayoutType.DockContainer Then Return
            Dim shown As Boolean = False
            For Each item As BaseItem In m_items
                Dim page = TryCast(item, DockContainerItem)
                If page Is Nothing OrElse page.Control Is Nothing Then Continue For
                If page.Control.Parent IsNot Me Then Controls.Add(page.Control)
                If Not shown AndAlso page.Visible Then
                    page.Control.Dock = DockStyle.None
                    page.Control.Bounds = New Rectangle(0, CaptionHeight, ClientSize.Width, Math.Max(0, ClientSize.Height - CaptionHeight))
                    page.Control.Visible = True
                    shown = True
                Else
                    page.Control.Visible = False
                End If
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_layoutType <> eLayoutType.DockContainer Then Return
            Dim caption As New Rectangle(0, 0, ClientSize.Width, CaptionHeight)
            e.Graphics.FillRectangle(SystemBrushes.ControlLight, caption)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, caption.Bottom - 1, caption.Right, caption.Bottom - 1)
            TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(4, 0, caption.Width - 8, caption.Height), SystemColors.ControlText,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout(True)
        End Sub

    End Class

    ''' <summary>
    ''' A ribbon group: its items in a row with the title (Text) underneath. Docked left or right,
    ''' it widens to show all its items while its parent has room (see FitBars).
    ''' </summary>
    Public Class RibbonBar
        Inherits Control
        Implements IItemsHost

        Private ReadOnly m_strip As ItemStrip
        Private ReadOnly m_title As Label
        Private ReadOnly m_items As SubItemsCollection
        Private m_baseWidth As Integer
        Private m_fitting As Boolean
        Private m_sizingParent As Control

        Public Sub New()
            m_strip = New ItemStrip() With {.Dock = DockStyle.Fill}
            m_strip.BackgroundStyle = BackgroundStyle
            m_title = New Label() With {.Dock = DockStyle.Bottom, .TextAlign = ContentAlignment.MiddleCenter, .AutoSize = False}
            m_title.Height = m_title.PreferredHeight + 2
            Controls.Add(m_strip)
            Controls.Add(m_title)
            m_items = New SubItemsCollection(Me, AddressOf ShowItems)
        End Sub

        Private Sub ShowItems() Implements IItemsHost.ShowItems
            ItemLayout.Show(m_strip, m_items)
            If Parent IsNot Nothing Then FitBars(Parent)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return m_items
            End Get
        End Property

        ''' <summary>
        ''' The width given to the bar (by its designer) is the least it keeps.
        ''' </summary>
        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            If Not m_fitting AndAlso width <> Me.Width Then m_baseWidth = width
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        ''' <summary>
        ''' Auto-scaling scales the width given, not the width fitted to the items.
        ''' </summary>
        Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
            Dim baseWidth As Integer = m_baseWidth
            m_fitting = True
            Try
                MyBase.ScaleControl(factor, specified)
            Finally
                m_fitting = False
            End Try
            If (specified And BoundsSpecified.Width) <> 0 Then m_baseWidth = CInt(Math.Round(baseWidth * factor.Width))
            If Parent IsNot Nothing Then FitBars(Parent)
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If m_sizingParent IsNot Nothing Then RemoveHandler m_sizingParent.Resize, AddressOf ParentResize
            m_sizingParent = Parent
            If m_sizingParent IsNot Nothing Then
                AddHandler m_sizingParent.Resize, AddressOf ParentResize
                FitBars(m_sizingParent)
            End If
        End Sub

        Private Sub ParentResize(sender As Object, e As EventArgs)
            FitBars(DirectCast(sender, Control))
        End Sub

        Protected Overrides Sub OnDockChanged(e As EventArgs)
            MyBase.OnDockChanged(e)
            If Parent IsNot Nothing Then FitBars(Parent)
        End Sub

        ''' <summary>
        ''' Least width of a bar made narrower than it was given: room for its overflow button.
        ''' </summary>
        Private Const MinimumFittedWidth As Integer = 32

        ''' <summary>
        ''' Gives the ribbon bars docked left or right in the parent the width their items need, in
        ''' docking order, as far as the room left beside their own widths and those of the other
        ''' docked controls allows; where even their own widths do not fit, the bars docked last
        ''' give way. Items that do not fit go to the bar's overflow drop-down.
        ''' </summary>
        Private Shared Sub FitBars(parent As Control)
            Dim bars As New List(Of RibbonBar)
            Dim room As Integer = parent.DisplayRectangle.Width
            For Each c As Control In parent.Controls
                If c.Dock <> DockStyle.Left AndAlso c.Dock <> DockStyle.Right Then Continue For
                Dim bar = TryCast(c, RibbonBar)
                If bar Is Nothing Then
                    room -= c.Width
                Else
                    room -= bar.m_baseWidth
                    bars.Add(bar)
                End If
            Next
            ' The last control added is docked first.
            Dim widths(bars.Count - 1) As Integer
            For i As Integer = bars.Count - 1 To 0 Step -1
                Dim extra As Integer = Math.Max(0, Math.Min(bars(i).m_strip.GetPreferredSize(Size.Empty).Width - bars(i).m_baseWidth, room))
                room -= extra
                widths(i) = bars(i).m_baseWidth + extra
            Next
            For i As Integer = 0 To bars.Count - 1
                If room >= 0 Then Exit For
                Dim cut As Integer = Math.Min(-room, Math.Max(0, widths(i) - MinimumFittedWidth))
                widths(i) -= cut
                room += cut
            Next
            For i As Integer = 0 To bars.Count - 1
                bars(i).m_fitting = True
                Try
                    bars(i).Width = widths(i)
                Finally
                    bars(i).m_fitting = False
                End Try
            Next
        End Sub

        Public Property TitleVisible As Boolean
            Get
                Return m_title.Visible
            End Get
            Set(value As Boolean)
                m_title.Visible = value
            End Set
        End Property

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        ''' <summary>
        ''' BackgroundMouseOverStyle through AlwaysDisplayKeyAccelerators only hold their values in
        ''' this stub and are not used when drawing the bar or its title, as DotNetBar does.
        ''' </summary>
        Public ReadOnly Property BackgroundMouseOverStyle As New ElementStyle()
        Public ReadOnly Property TitleStyle As New ElementStyle()
        Public ReadOnly Property TitleStyleMouseOver As New ElementStyle()
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property HorizontalItemAlignment As eHorizontalItemsAlignment
        Public Property LicenseKey As String = ""
        Public Property Style As eDotNetBarStyle
        Public Property ItemSpacing As Integer
        Public Property AlwaysDisplayKeyAccelerators As Boolean

        ''' <summary>
        ''' Whether the items that do not fit go to a drop-down opened from the end of the bar.
        ''' </summary>
        Public Property AutoOverflowEnabled As Boolean
            Get
                Return m_strip.CanOverflow
            End Get
            Set(value As Boolean)
                m_strip.CanOverflow = value
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            m_title.Text = Text
        End Sub

    End Class

    ''' <summary>
    ''' A panel showing its items in wrapping rows or, with LayoutOrientation Vertical, one item (or
    ''' item container) per row.
    ''' </summary>
    Public Class ItemPanel
        Inherits Control
        Implements IItemsHost

        Private ReadOnly m_strip As ItemStrip
        Private ReadOnly m_rows As New List(Of ItemStrip)
        Private ReadOnly m_items As SubItemsCollection
        Private m_orientation As eOrientation

        Public Sub New()
            ' The print dialog's designer gives its item panels a transparent background.
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            m_strip = New ItemStrip() With {.Dock = DockStyle.Fill, .LayoutStyle = ToolStripLayoutStyle.Flow}
            m_strip.BackgroundStyle = BackgroundStyle
            Controls.Add(m_strip)
            m_items = New SubItemsCollection(Me, AddressOf ShowItems)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return m_items
            End Get
        End Property

        Public Property LayoutOrientation As eOrientation
            Get
                Return m_orientation
            End Get
            Set(value As eOrientation)
                m_orientation = value
                ShowItems()
            End Set
        End Property

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        ''' <summary>
        ''' AutoScroll only holds its value here, so the panel never scrolls items that do not fit,
        ''' unlike DotNetBar's item panel; FitButtonsToContainerWidth and the rest below are
        ''' likewise only stored.
        ''' </summary>
        Public Property AutoScroll As Boolean
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property FitButtonsToContainerWidth As Boolean
        Public Property ItemSpacing As Integer
        Public Property LicenseKey As String = ""
        Public Property Style As eDotNetBarStyle

        ''' <summary>
        ''' Horizontal: all items flow on one strip. Vertical: each item (or item container) gets a
        ''' strip of its own, stacked from the top, below which the main strip fills the rest.
        ''' </summary>
        Private Sub ShowItems() Implements IItemsHost.ShowItems
            SuspendLayout()
            For Each row In m_rows
                row.Items.Clear()
                Controls.Remove(row)
                row.Dispose()
            Next
            m_rows.Clear()
            If m_orientation = eOrientation.Vertical Then
                m_strip.Items.Clear()
                For i As Integer = m_items.Count - 1 To 0 Step -1
                    Dim row As New ItemStrip() With {.Dock = DockStyle.Top, .BackgroundStyle = BackgroundStyle}
                    ItemLayout.Show(row, {m_items(i)})
                    m_rows.Add(row)
                    Controls.Add(row)
                Next
            Else
                ItemLayout.Show(m_strip, m_items)
            End If
            ResumeLayout(True)
        End Sub

    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro

    ''' <summary>
    ''' An item panel showing tiles.
    ''' </summary>
    Public Class MetroTilePanel
        Inherits ItemPanel

        ''' <summary>
        ''' Neither setting does anything in this stub, whereas DotNetBar uses DragDropSupport to
        ''' let the user drag tiles to new places.
        ''' </summary>
        Public Property DragDropSupport As Boolean
        Public Property TouchEnabled As Boolean

    End Class

    ''' <summary>
    ''' A tile: a coloured square showing its image, Text, and TitleText at the bottom.
    ''' </summary>
    Public Class MetroTileItem
        Inherits BaseItem

        Private ReadOnly m_tile As TileButton

        Public Sub New()
            m_tile = New TileButton(Me)
            SetView(m_tile)
            TileSize = New Size(120, 120)
        End Sub

        ''' <summary>
        ''' Of these only TileStyle and ImageIndent are read when the tile is painted; TileColor,
        ''' SymbolColor, ImageTextAlignment, TitleTextAlignment and the animation and collapse
        ''' switches are only stored here, while DotNetBar applies them.
        ''' </summary>
        Public ReadOnly Property TileStyle As New ElementStyle()
        Public Property ImageIndent As Point
        Public Property ImageTextAlignment As ContentAlignment
        Public Property SymbolColor As Color
        Public Property TileColor As eMetroTileColor
        Public Property AnimationEnabled As Boolean
        Public Property AutoCollapseOnClick As Boolean
        Public Property TitleTextAlignment As ContentAlignment

        Public Property Image As Image
            Get
                Return m_tile.Image
            End Get
            Set(value As Image)
                m_tile.Image = value
            End Set
        End Property

        Private m_titleText As String = ""
        Public Property TitleText As String
            Get
                Return m_titleText
            End Get
            Set(value As String)
                m_titleText = If(value, "")
                m_tile.Invalidate()
            End Set
        End Property

        Public Property TileSize As Size
            Get
                Return m_tile.Size
            End Get
            Set(value As Size)
                m_tile.Size = value
            End Set
        End Property

        ''' <summary>
        ''' Paints the tile of a MetroTileItem.
        ''' </summary>
        Private Class TileButton
            Inherits ToolStripButton

            Private ReadOnly m_item As MetroTileItem

            Public Sub New(item As MetroTileItem)
                m_item = item
                AutoSize = False
                AutoToolTip = False
                ImageScaling = ToolStripItemImageScaling.None
                Margin = New Padding(3)
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Dim style = m_item.TileStyle
                Dim bounds As New Rectangle(Point.Empty, Size)
                Dim back As Color = If(style.BackColor.IsEmpty, Color.SteelBlue, style.BackColor)
                If Pressed Then
                    back = ControlPaint.Dark(back, 0.1F)
                ElseIf Selected Then
                    back = ControlPaint.Light(back, 0.3F)
                End If
                Dim fore As Color = If(style.TextColor.IsEmpty, Color.White, style.TextColor)
                If Not Enabled Then fore = ControlPaint.LightLight(back)
                Using brush As New SolidBrush(back)
                    e.Graphics.FillRectangle(brush, bounds)
                End Using
                Dim inner As New Rectangle(style.PaddingLeft, style.PaddingTop,
                                           Math.Max(0, bounds.Width - style.PaddingLeft - style.PaddingRight),
                                           Math.Max(0, bounds.Height - style.PaddingTop - style.PaddingBottom))
                Dim textTop As Integer = inner.Top
                If Image IsNot Nothing Then
                    Dim x As Integer = inner.Left + (inner.Width - Image.Width) \ 2 + m_item.ImageIndent.X
                    Dim y As Integer = inner.Top + m_item.ImageIndent.Y
                    e.Graphics.DrawImage(Image, x, y, Image.Width, Image.Height)
                    textTop = y + Image.Height
                End If
                Dim titleHeight As Integer = Font.Height + 2
                If Text <> "" Then
                    TextRenderer.DrawText(e.Graphics, Text, Font,
                                          New Rectangle(inner.Left, textTop, inner.Width, Math.Max(0, inner.Bottom - titleHeight - textTop)), fore,
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
                End If
                If m_item.TitleText <> "" Then
                    TextRenderer.DrawText(e.Graphics, m_item.TitleText, Font,
                                          New Rectangle(inner.Left, inner.Bottom - titleHeight, inner.Width, titleHeight), fore,
                                          TextFormatFlags.Left Or TextFormatFlags.Bottom Or TextFormatFlags.EndEllipsis)
                End If
            End Sub

        End Class

    End Class

End Namespace
