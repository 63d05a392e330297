' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' Editors: the entries of a ComboBoxItem and an integer spin box.

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace DevComponents.Editors

    ''' <summary>
    ''' An entry of a ComboBoxItem; the list shows its Text.
    ''' </summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class ComboItem
        Inherits Component

        Public Property Text As String = ""
        Public Property Image As Image
        Public Property TextLineAlignment As StringAlignment

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

    ''' <summary>
    ''' An integer spin box between MinValue and MaxValue.
    ''' </summary>
    Public Class IntegerInput
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_spin As NumericUpDown

        Public Event ValueChanged As EventHandler

        Public Sub New()
            m_spin = New NumericUpDown() With {
                .Dock = DockStyle.Fill,
                .Minimum = Integer.MinValue,
                .Maximum = Integer.MaxValue}
            AddHandler m_spin.ValueChanged, Sub(sender, e) OnValueChanged(e)
            Controls.Add(m_spin)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public ReadOnly Property ButtonFreeText As New InputButtonSettings()
        ''' <summary>
        ''' ShowUpDown is only stored in this stub, and the NumericUpDown always shows its up and
        ''' down arrows, unlike DotNetBar, where this property decides whether the spin buttons
        ''' appear.
        ''' </summary>
        Public Property ShowUpDown As Boolean

        Public Property Value As Integer
            Get
                Return CInt(m_spin.Value)
            End Get
            Set(value As Integer)
                m_spin.Value = Math.Max(m_spin.Minimum, Math.Min(m_spin.Maximum, value))
            End Set
        End Property

        Public Property MinValue As Integer
            Get
                Return CInt(m_spin.Minimum)
            End Get
            Set(value As Integer)
                m_spin.Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return CInt(m_spin.Maximum)
            End Get
            Set(value As Integer)
                m_spin.Maximum = value
            End Set
        End Property

        Protected Overridable Sub OnValueChanged(e As EventArgs)
            RaiseEvent ValueChanged(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_spin.BeginInit()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_spin.EndInit()
        End Sub

    End Class

    ''' <summary>
    ''' Settings of an editor button.
    ''' </summary>
    Public Class InputButtonSettings
        Public Property Shortcut As eShortcut
    End Class

End Namespace
