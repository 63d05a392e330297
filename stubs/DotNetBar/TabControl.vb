' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' A tab control: a strip of tabs above the selected tab's panel.

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Shows a strip of tabs; clicking a tab selects it and shows its AttachedControl.
    ''' </summary>
    Public Class TabControl
        Inherits Control

        Private ReadOnly m_strip As ItemStrip
        Private ReadOnly m_tabs As TabsCollection
        Private m_selectedTab As TabItem

        Public Event SelectedTabChanged As EventHandler

        Public Sub New()
            m_strip = New ItemStrip() With {.Dock = DockStyle.Top}
            Controls.Add(m_strip)
            m_tabs = New TabsCollection(Me)
        End Sub

        Public ReadOnly Property Tabs As TabsCollection
            Get
                Return m_tabs
            End Get
        End Property

        ''' <summary>
        ''' Adds a tab whose AttachedControl is a new panel filling the body, and returns it.
        ''' </summary>
        Public Function CreateTab(text As String) As TabItem
            Dim tab As New TabItem() With {.Text = text, .AttachedControl = New TabControlPanel()}
            m_tabs.Add(tab)
            Return tab
        End Function

        Public Property SelectedTab As TabItem
            Get
                Return m_selectedTab
            End Get
            Set(value As TabItem)
                If value IsNot Nothing AndAlso Not m_tabs.Contains(value) Then Return
                If value Is m_selectedTab Then Return
                m_selectedTab = value
                For Each tab As TabItem In m_tabs
                    ShowTab(tab)
                Next
                OnSelectedTabChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overridable Sub OnSelectedTabChanged(e As EventArgs)
            RaiseEvent SelectedTabChanged(Me, e)
        End Sub

        Friend Sub OnTabAdded(index As Integer, tab As TabItem)
            m_strip.Items.Insert(index, tab.View)
            AddHandler tab.Click, AddressOf Tab_Click
            AttachControl(tab)
            If m_selectedTab Is Nothing Then SelectedTab = tab
        End Sub

        Friend Sub OnTabRemoved(index As Integer, tab As TabItem)
            m_strip.Items.Remove(tab.View)
            RemoveHandler tab.Click, AddressOf Tab_Click
            If tab.AttachedControl IsNot Nothing AndAlso tab.AttachedControl.Parent Is Me Then Controls.Remove(tab.AttachedControl)
            If tab Is m_selectedTab Then
                m_selectedTab = Nothing
                If m_tabs.Count > 0 Then
                    SelectedTab = m_tabs(Math.Min(index, m_tabs.Count - 1))
                Else
                    OnSelectedTabChanged(EventArgs.Empty)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Puts the tab's attached control in the body, shown only while the tab is selected.
        ''' </summary>
        Friend Sub AttachControl(tab As TabItem)
            Dim body = tab.AttachedControl
            If body Is Nothing Then Return
            If body.Parent IsNot Me Then Controls.Add(body)
            body.Dock = DockStyle.Fill
            body.BringToFront()
            ShowTab(tab)
        End Sub

        Private Sub ShowTab(tab As TabItem)
            Dim selected As Boolean = (tab Is m_selectedTab)
            CType(tab.View, ToolStripButton).Checked = selected
            If tab.AttachedControl IsNot Nothing Then tab.AttachedControl.Visible = selected
        End Sub

        Private Sub Tab_Click(sender As Object, e As EventArgs)
            SelectedTab = CType(sender, TabItem)
        End Sub

    End Class

    ''' <summary>
    ''' The tabs of a TabControl, in strip order.
    ''' </summary>
    Public Class TabsCollection
        Inherits Collection(Of TabItem)

        Private ReadOnly m_owner As TabControl

        Friend Sub New(owner As TabControl)
            m_owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As TabItem)
            MyBase.InsertItem(index, item)
            item.Owner = m_owner
            m_owner.OnTabAdded(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item = Me(index)
            MyBase.RemoveItem(index)
            item.Owner = Nothing
            m_owner.OnTabRemoved(index, item)
        End Sub

        Protected Overrides Sub ClearItems()
            While Count > 0
                RemoveItem(Count - 1)
            End While
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As TabItem)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

    End Class

    ''' <summary>
    ''' A tab of a TabControl; Tooltip shows on its tab.
    ''' </summary>
    Public Class TabItem
        Inherits BaseItem

        Private m_attachedControl As Control

        Public Sub New()
            SetView(New ToolStripButton() With {.AutoToolTip = False})
        End Sub

        Public Property Tag As Object

        Friend Property Owner As TabControl

        Public Property AttachedControl As Control
            Get
                Return m_attachedControl
            End Get
            Set(value As Control)
                m_attachedControl = value
                If Owner IsNot Nothing Then Owner.AttachControl(Me)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The body panel of a tab.
    ''' </summary>
    Public Class TabControlPanel
        Inherits Panel
    End Class

End Namespace
