' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' Docking: a dock site is a control docked to one edge of its parent; it shows the bar it holds
' and a grip on its inner edge that the user drags to resize it.

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Records the dock sites of a form or user control; the sites do the docking themselves.
    ''' </summary>
    Public Class DotNetBarManager
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public ReadOnly Property AutoDispatchShortcuts As New ShortcutsCollection()
        Public Property TopDockSite As DockSite
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Public Property ToolbarTopDockSite As DockSite
        Public Property ToolbarBottomDockSite As DockSite
        Public Property ToolbarLeftDockSite As DockSite
        Public Property ToolbarRightDockSite As DockSite
        Public Property EnableFullSizeDock As Boolean
        Public Property LicenseKey As String = ""
        Public Property ParentForm As Form
        Public Property ParentUserControl As UserControl
        Public Property Style As eDotNetBarStyle

    End Class

    ''' <summary>
    ''' An edge of a form or user control where bars dock. A bar inside fills the site except for a
    ''' grip on the inner edge; dragging the grip resizes the site and so the bar.
    ''' </summary>
    Public Class DockSite
        Inherits Control

        Friend Const GripSize As Integer = 3

        Private m_dragging As Boolean
        Private m_dragStart As Point
        Private m_sizeAtStart As Integer

        Public Property DocumentDockContainer As DocumentDockContainer

        Private ReadOnly Property IsVertical As Boolean
            Get
                Return Dock = DockStyle.Left OrElse Dock = DockStyle.Right
            End Get
        End Property

        Private Function DockedBar() As Bar
            For Each child As Control In Controls
                Dim bar = TryCast(child, Bar)
                If bar IsNot Nothing AndAlso bar.Visible Then Return bar
            Next
            Return Nothing
        End Function

        Private Function GripBounds() As Rectangle
            Dim size = ClientSize
            Select Case Dock
                Case DockStyle.Right
                    Return New Rectangle(0, 0, GripSize, size.Height)
                Case DockStyle.Left
                    Return New Rectangle(size.Width - GripSize, 0, GripSize, size.Height)
                Case DockStyle.Bottom
                    Return New Rectangle(0, 0, size.Width, GripSize)
                Case DockStyle.Top
                    Return New Rectangle(0, size.Height - GripSize, size.Width, GripSize)
                Case Else
                    Return Rectangle.Empty
            End Select
        End Function

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim bar = DockedBar()
            If bar Is Nothing Then Return
            Dim size = ClientSize
            Select Case Dock
                Case DockStyle.Right
                    bar.Bounds = New Rectangle(GripSize, 0, Math.Max(0, size.Width - GripSize), size.Height)
                Case DockStyle.Left
                    bar.Bounds = New Rectangle(0, 0, Math.Max(0, size.Width - GripSize), size.Height)
                Case DockStyle.Bottom
                    bar.Bounds = New Rectangle(0, GripSize, size.Width, Math.Max(0, size.Height - GripSize))
                Case DockStyle.Top
                    bar.Bounds = New Rectangle(0, 0, size.Width, Math.Max(0, size.Height - GripSize))
                Case Else
                    bar.Bounds = New Rectangle(Point.Empty, size)
            End Select
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left AndAlso DockedBar() IsNot Nothing AndAlso GripBounds().Contains(e.Location) Then
                m_dragging = True
                m_dragStart = PointToScreen(e.Location)
                m_sizeAtStart = If(IsVertical, Width, Height)
                Capture = True
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If m_dragging Then
                DragTo(e.Location)
            ElseIf DockedBar() IsNot Nothing AndAlso GripBounds().Contains(e.Location) Then
                Cursor = If(IsVertical, Cursors.VSplit, Cursors.HSplit)
            Else
                Cursor = Cursors.Default
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If m_dragging Then
                m_dragging = False
                Capture = False
            End If
        End Sub

        ''' <summary>
        ''' Resizes the site so that its inner edge follows the mouse.
        ''' </summary>
        Private Sub DragTo(location As Point)
            Dim now = PointToScreen(location)
            Dim delta As Integer
            Select Case Dock
                Case DockStyle.Right : delta = m_dragStart.X - now.X
                Case DockStyle.Left : delta = now.X - m_dragStart.X
                Case DockStyle.Bottom : delta = m_dragStart.Y - now.Y
                Case Else : delta = now.Y - m_dragStart.Y
            End Select
            Dim limit As Integer = If(Parent Is Nothing, Integer.MaxValue, If(IsVertical, Parent.ClientSize.Width, Parent.ClientSize.Height) - 20)
            Dim newSize As Integer = Math.Max(GripSize + 20, Math.Min(limit, m_sizeAtStart + delta))
            If IsVertical Then Width = newSize Else Height = newSize
        End Sub

    End Class

    ''' <summary>
    ''' Describes how the bars of a dock site are arranged.
    ''' </summary>
    Public Class DocumentBaseContainer
    End Class

    ''' <summary>
    ''' The arrangement is given by the dock site and its Dock; the layout given here is not needed.
    ''' </summary>
    Public Class DocumentDockContainer
        Inherits DocumentBaseContainer

        Public Sub New()
        End Sub

        Public Sub New(documents As DocumentBaseContainer(), orientation As eOrientation)
        End Sub

    End Class

    Public Class DocumentBarContainer
        Inherits DocumentBaseContainer

        Public Sub New(bar As Bar, width As Integer, height As Integer)
        End Sub

    End Class

End Namespace
