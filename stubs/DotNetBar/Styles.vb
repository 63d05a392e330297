' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' Style objects and the item collections. The style settings are only kept; apart from the
' background colour of a ribbon bar, item panel or item container and the colours and padding of a
' tile they change nothing on screen.

Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Appearance settings of a control or item.
    ''' </summary>
    Public Class ElementStyle
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderBottomColor As Color
        Public Property BorderBottomWidth As Integer
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property BorderColor2 As Color
        Public Property Font As Font
        Public Property TextColor As Color
        Public Property TextAlignment As eStyleTextAlignment
    End Class

    ''' <summary>
    ''' Appearance settings of a PanelEx.
    ''' </summary>
    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public ReadOnly Property BackColor1 As New ColorEx()
        Public ReadOnly Property BackColor2 As New ColorEx()
        Public ReadOnly Property BorderColor As New ColorEx()
        Public ReadOnly Property ForeColor As New ColorEx()
        Public Property Border As eBorderType
        Public Property BorderSide As eBorderSide
        Public Property GradientAngle As Integer
    End Class

    ''' <summary>
    ''' A colour given either directly or as a part of the colour scheme.
    ''' </summary>
    Public Class ColorEx
        Public Property Color As Color
        Public Property ColorSchemePart As eColorSchemePart
        Public Property Alpha As Byte = 255
    End Class

    ''' <summary>
    ''' The keyboard shortcuts recorded for a button or a manager.
    ''' </summary>
    Public Class ShortcutsCollection
        Inherits Collection(Of eShortcut)
    End Class

    ''' <summary>
    ''' The items of a container or item. Every change is reported to the owner, which then shows
    ''' the items again.
    ''' </summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Private ReadOnly m_owner As Object
        Private ReadOnly m_changed As Action

        Friend Sub New(owner As Object, changed As Action)
            m_owner = owner
            m_changed = changed
        End Sub

        Public Sub AddRange(items As BaseItem())
            For Each entry As BaseItem In items
                Add(entry)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
            MyBase.InsertItem(index, item)
            item.ContainerOwner = m_owner
            m_changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
            m_changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each entry As BaseItem In Me
                Detach(entry)
            Next
            MyBase.ClearItems()
            m_changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BaseItem)
            Detach(Me(index))
            MyBase.SetItem(index, item)
            item.ContainerOwner = m_owner
            m_changed()
        End Sub

        Private Sub Detach(item As BaseItem)
            If item.ContainerOwner Is m_owner Then item.ContainerOwner = Nothing
        End Sub

    End Class

End Namespace
