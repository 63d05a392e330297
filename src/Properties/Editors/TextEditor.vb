' Lets a property grid edit a string in a modal FormTextEditor shown through the grid's
' IWindowsFormsEditorService. GetEditStyle asks for a modal button only when the grid supplies a
' target instance. EditValue then converts the value to text, shows the dialog, and returns the
' edited text on OK or the original value otherwise.
Imports System
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports ZallaLor.MathResourceStudio5.Dialogs

Namespace Properties.Editors
Friend Class TextEditor
    Inherits UITypeEditor

    Private edSvc As IWindowsFormsEditorService
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' Without a context, an instance or a provider, the value is returned unchanged and no
        ' dialog appears.
        If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) AndAlso (provider IsNot Nothing) Then
            edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            Dim myEditor As New FormTextEditor
            ' Converting with the invariant culture keeps the user's locale out of the text, and
            ' Nothing becomes an empty string.
            myEditor.MyText = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
            ' The provider must supply the editor service, since edSvc is used here as returned.
            Select Case edSvc.ShowDialog(myEditor)
                Case DialogResult.OK
                    ' Only OK replaces the value; any other result keeps the original object,
                    ' which need not be a string.
                    value = myEditor.MyText
                Case Else
            End Select
            myEditor.Dispose()
            myEditor = Nothing
        End If

        Return value
    End Function
    
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) Then
            Return UITypeEditorEditStyle.Modal
        End If
        ' With no instance, the base class decides the edit style.
        Return MyBase.GetEditStyle(context)
    End Function
End Class
End Namespace
