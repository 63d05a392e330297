' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' The global renderer and the one colour of its colour table that the program reads.

Imports System.Drawing

Namespace DevComponents.DotNetBar.Rendering

    Public NotInheritable Class GlobalManager

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Renderer As New Office2007Renderer()

    End Class

    Public Class Office2007Renderer
        Public ReadOnly Property ColorTable As New Office2007ColorTable()
    End Class

    Public Class Office2007ColorTable
        Public ReadOnly Property CheckBoxItem As New Office2007CheckBoxColorTable()
    End Class

    Public Class Office2007CheckBoxColorTable
        Public ReadOnly Property [Default] As New Office2007CheckBoxStateColorTable()
    End Class

    ''' <summary>
    ''' Text is the system colour for control text.
    ''' </summary>
    Public Class Office2007CheckBoxStateColorTable
        Public ReadOnly Property Text As Color = SystemColors.ControlText
    End Class

End Namespace
