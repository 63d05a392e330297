' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' Styled controls: subclasses of the standard Windows Forms controls. Their style members are kept
' and change nothing on screen.

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Class ButtonX
        Inherits Button

        Private m_imagePosition As eImagePosition

        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
        Public Property FocusCuesEnabled As Boolean = True

        Public Property ImagePosition As eImagePosition
            Get
                Return m_imagePosition
            End Get
            Set(value As eImagePosition)
                m_imagePosition = value
                Select Case value
                    Case eImagePosition.Top
                        TextImageRelation = TextImageRelation.ImageAboveText
                    Case eImagePosition.Right
                        TextImageRelation = TextImageRelation.TextBeforeImage
                    Case Else
                        TextImageRelation = TextImageRelation.ImageBeforeText
                End Select
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A button that lets the user pick a colour (through the colour dialog) and shows it as a swatch
    ''' at SelectedColorImageRectangle within the button's image.
    ''' </summary>
    Public Class ColorPickerButton
        Inherits ButtonX

        Private m_selectedColor As Color = Color.Empty

        Public Event SelectedColorChanged As EventHandler

        Public Property AutoExpandOnClick As Boolean
        Public Property CallBasePaintBackground As Boolean
        Public Property SelectedColorImageRectangle As Rectangle

        Public Property SelectedColor As Color
            Get
                Return m_selectedColor
            End Get
            Set(value As Color)
                If value = m_selectedColor Then Return
                m_selectedColor = value
                Invalidate()
                OnSelectedColorChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overridable Sub OnSelectedColorChanged(e As EventArgs)
            RaiseEvent SelectedColorChanged(Me, e)
        End Sub

        ''' <summary>
        ''' Each click opens the standard ColorDialog, and AutoExpandOnClick is ignored, unlike
        ''' DotNetBar, whose button drops down its own colour popup.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Using dialog As New ColorDialog()
                If Not m_selectedColor.IsEmpty Then dialog.Color = m_selectedColor
                If dialog.ShowDialog(FindForm()) = DialogResult.OK Then SelectedColor = dialog.Color
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_selectedColor.IsEmpty Then Return
            Dim imageSize As Size = If(Image Is Nothing, New Size(16, 16), Image.Size)
            Dim swatch As Rectangle = SelectedColorImageRectangle
            If swatch.IsEmpty Then swatch = New Rectangle(0, imageSize.Height - 4, imageSize.Width, 4)
            swatch.Offset((ClientSize.Width - imageSize.Width) \ 2, (ClientSize.Height - imageSize.Height) \ 2)
            Using brush As New SolidBrush(m_selectedColor)
                e.Graphics.FillRectangle(brush, swatch)
            End Using
            e.Graphics.DrawRectangle(SystemPens.ControlDark, swatch)
        End Sub

    End Class

    ''' <summary>
    ''' A label whose text alignment is given as two StringAlignment values.
    ''' </summary>
    Public Class LabelX
        Inherits Label

        Private m_textAlignment As StringAlignment = StringAlignment.Near
        Private m_textLineAlignment As StringAlignment = StringAlignment.Center

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property Style As eDotNetBarStyle
        Public Property WordWrap As Boolean

        Public Property TextAlignment As StringAlignment
            Get
                Return m_textAlignment
            End Get
            Set(value As StringAlignment)
                m_textAlignment = value
                UpdateTextAlign()
            End Set
        End Property

        Public Property TextLineAlignment As StringAlignment
            Get
                Return m_textLineAlignment
            End Get
            Set(value As StringAlignment)
                m_textLineAlignment = value
                UpdateTextAlign()
            End Set
        End Property

        Private Sub UpdateTextAlign()
            Dim alignments As ContentAlignment(,) = {
                {ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight},
                {ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight},
                {ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight}}
            TextAlign = alignments(AlignmentIndex(m_textLineAlignment), AlignmentIndex(m_textAlignment))
        End Sub

        Private Shared Function AlignmentIndex(alignment As StringAlignment) As Integer
            Select Case alignment
                Case StringAlignment.Near : Return 0
                Case StringAlignment.Center : Return 1
                Case Else : Return 2
            End Select
        End Function

    End Class

    Public Class PanelEx
        Inherits Panel

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ItemStyle()
        Public Property DisabledBackColor As Color

    End Class

    ''' <summary>
    ''' The panel a DockContainerItem shows.
    ''' </summary>
    Public Class PanelDockContainer
        Inherits PanelEx
    End Class

    Public Class ExpandableSplitter
        Inherits Splitter

        Public Property Style As eSplitterStyle
        Public Property BackColor2 As Color
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property ExpandFillColor As Color
        Public Property ExpandFillColorSchemePart As eColorSchemePart
        Public Property ExpandLineColor As Color
        Public Property ExpandLineColorSchemePart As eColorSchemePart
        Public Property GripDarkColor As Color
        Public Property GripDarkColorSchemePart As eColorSchemePart
        Public Property GripLightColor As Color
        Public Property GripLightColorSchemePart As eColorSchemePart
        Public Property HotBackColor As Color
        Public Property HotBackColor2 As Color
        Public Property HotBackColor2SchemePart As eColorSchemePart
        Public Property HotBackColorSchemePart As eColorSchemePart
        Public Property HotExpandFillColor As Color
        Public Property HotExpandFillColorSchemePart As eColorSchemePart
        Public Property HotExpandLineColor As Color
        Public Property HotExpandLineColorSchemePart As eColorSchemePart
        Public Property HotGripDarkColor As Color
        Public Property HotGripDarkColorSchemePart As eColorSchemePart
        Public Property HotGripLightColor As Color
        Public Property HotGripLightColorSchemePart As eColorSchemePart

    End Class

    ''' <summary>
    ''' Shows a header and body text as a tooltip on controls and on items.
    ''' </summary>
    Public Class SuperTooltip
        Inherits Component

        Private ReadOnly m_toolTip As New ToolTip()
        Private m_tooltipDuration As Integer

        Public ReadOnly Property DefaultTooltipSettings As New SuperTooltipInfo()
        Public Property CheckTooltipPosition As Boolean
        Public Property DelayTooltipHideDuration As Integer
        Public Property LicenseKey As String = ""
        Public Property MinimumTooltipSize As Size
        Public Property PositionBelowControl As Boolean
        Public Property DefaultFont As Font

        Public Property ShowTooltipImmediately As Boolean
            Get
                Return m_toolTip.InitialDelay <= 50
            End Get
            Set(value As Boolean)
                m_toolTip.InitialDelay = If(value, 50, 500)
            End Set
        End Property

        ''' <summary>
        ''' Seconds the tooltip stays up.
        ''' </summary>
        Public Property TooltipDuration As Integer
            Get
                Return m_tooltipDuration
            End Get
            Set(value As Integer)
                m_tooltipDuration = value
                If value > 0 Then m_toolTip.AutoPopDelay = Math.Min(value * 1000, Short.MaxValue)
            End Set
        End Property

        ''' <summary>
        ''' Only the header and the body reach the tooltip, joined as plain text in a standard
        ''' ToolTip; the footer, the images and the colour are left out, unlike DotNetBar, which
        ''' draws them.
        ''' </summary>
        Public Sub SetSuperTooltip(component As Component, info As SuperTooltipInfo)
            Dim text As String = ""
            If info IsNot Nothing Then
                text = If(info.HeaderVisible, info.HeaderText, "")
                If info.BodyText <> "" Then text = If(text = "", info.BodyText, text & Environment.NewLine & info.BodyText)
            End If
            Dim control = TryCast(component, Control)
            If control IsNot Nothing Then
                m_toolTip.SetToolTip(control, text)
                Return
            End If
            Dim item = TryCast(component, BaseItem)
            If item IsNot Nothing Then item.SuperTooltipText = text
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then m_toolTip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    ''' The texts and images of a super tooltip.
    ''' </summary>
    Public Class SuperTooltipInfo

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The bodyImage, footerVisible and customSize arguments are accepted and dropped here,
        ''' whereas DotNetBar's SuperTooltipInfo keeps them as properties.
        ''' </summary>
        Public Sub New(headerText As String, footerText As String, bodyText As String, bodyImage As Image, footerImage As Image,
                       color As eTooltipColor, headerVisible As Boolean, footerVisible As Boolean, customSize As Size)
            Me.HeaderText = If(headerText, "")
            Me.FooterText = If(footerText, "")
            Me.BodyText = If(bodyText, "")
            Me.FooterImage = footerImage
            Me.Color = color
            Me.HeaderVisible = headerVisible
        End Sub

        Friend Property HeaderText As String = ""
        Friend Property BodyText As String = ""
        Friend Property HeaderVisible As Boolean = True
        Public Property FooterText As String = ""
        Public Property FooterImage As Image
        Public Property Color As eTooltipColor

    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class ComboBoxEx
        Inherits ComboBox

        Public Property Style As eDotNetBarStyle

        ''' <summary>
        ''' Fills the list with the names of the installed font families.
        ''' </summary>
        Public Sub LoadFonts()
            BeginUpdate()
            Items.Clear()
            For Each family In FontFamily.Families
                Items.Add(family.Name)
            Next
            EndUpdate()
        End Sub

        ''' <summary>
        ''' Owner-drawn as the forms set it, the box draws each item's text itself, as the real control
        ''' does, and then raises DrawItem for a form that draws over it.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

    End Class

    Public Class TextBoxX
        Inherits TextBox

        Public ReadOnly Property Border As New ElementStyle()

    End Class

    Public Class DataGridViewX
        Inherits DataGridView

        Public Property HighlightSelectedColumnHeaders As Boolean
        Public Property SelectAllSignVisible As Boolean

    End Class

    ''' <summary>
    ''' A combo-box column whose cells are DataGridViewComboBoxExCell.
    ''' </summary>
    Public Class DataGridViewComboBoxExColumn
        Inherits DataGridViewComboBoxColumn

        Public Sub New()
            CellTemplate = New DataGridViewComboBoxExCell()
        End Sub

        Public Property DropDownHeight As Integer
        Public Property ImeMode As ImeMode
        Public Property IntegralHeight As Boolean
        Public Property ItemHeight As Integer
        Public Property RightToLeft As RightToLeft

    End Class

    Public Class DataGridViewComboBoxExCell
        Inherits DataGridViewComboBoxCell
    End Class

    Public Class ListViewEx
        Inherits ListView

        Public ReadOnly Property Border As New ElementStyle()

    End Class

End Namespace
