' Lets a property grid edit a Color through a modal FormColorDialog and paints a swatch of the
' current color beside the value. EditValue creates the dialog when needed, seeds it with the
' incoming color, reads the chosen color back and then disposes it, so each edit gets a fresh
' dialog. Dispose releases a dialog only if one is still held.
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports System.Drawing
Imports System.ComponentModel

Namespace Properties.Editors
Friend Class EditorColor
    Inherits UITypeEditor
    Implements IDisposable

    Private editor As FormColorDialog

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If editor Is Nothing Then
            editor = New FormColorDialog()
        End If

        ' The value is unboxed straight to Color, so a value of any other type throws an invalid
        ' cast here.
        Dim result As Color = CType(value, Color)

        editor.MyColor = result

        ' The dialog result is not checked; whatever MyColor holds after the dialog closes is
        ' returned, whichever button closed it.
        editor.ShowDialog()

        result = editor.MyColor

        ' Disposing the dialog and clearing the field makes the next EditValue call build a new
        ' dialog.
        editor.Dispose()

        editor = Nothing

        Return result
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If

        Dim color As Color = CType(e.Value, Color)

        ' Using disposes the brush once the swatch rectangle is filled.
        Using b As New SolidBrush(color)
            e.Graphics.FillRectangle(b, e.Bounds)
        End Using
    End Sub


#Region "IDisposable Members - Add by FxCop"
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Setting disposedValue makes any later Dispose call do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If editor IsNot Nothing Then editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean)
        ' above.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
