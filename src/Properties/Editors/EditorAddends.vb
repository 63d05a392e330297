' Each class here is a property-grid drop-down editor. GetEditStyle asks for a drop-down, and
' EditValue gets the IWindowsFormsEditorService from the provider, loads the current property
' value into a matching custom control, calls its Setup, sizes it and shows it with
' DropDownControl, which returns once the drop-down closes. The control's edited value is then
' read back, the control is disposed and the field cleared, and that value becomes the property's
' new value. The string-returning editors substitute a fixed default when that read throws a
' NullReferenceException, while EditorPatterns returns a typed collection. Dispose only releases a
' control still held in the field.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Namespace Properties.Editors
    ''' <summary>
    ''' Edits a value through EditorAddendsControl. Friend means only code in this assembly can use
    ''' it.
    ''' </summary>
    Friend Class EditorAddends
        Inherits UITypeEditor
        Implements IDisposable
        ''' <summary>
        ''' Returning DropDown makes the property grid show a drop-down arrow and send clicks to
        ''' EditValue. The context argument is ignored, so every property using this editor gets the
        ''' same style.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        ''' <summary>
        ''' Holds the control only during one EditValue call, and for Dispose to find. EditValue
        ''' sets it back to Nothing at the end of each successful edit.
        ''' </summary>
        Private editor As EditorAddendsControl
        ''' <summary>
        ''' Returns the addends read back from the control after the drop-down closes, or the string
        ''' "3" if that read throws a NullReferenceException. The context argument is not used.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            ' The service lookup below dereferences provider, so a missing provider is reported
            ' here as an ArgumentNullException that names the parameter.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' The editor service hosts the drop-down. It is also handed to the control below, so
            ' the control can reach the same service that displays it.
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            ' Each completed edit ends by disposing and clearing the field, so this normally
            ' builds a fresh control for every edit. A control is reused only if an earlier call
            ' stopped before reaching its cleanup.
            If editor Is Nothing Then
                editor = New EditorAddendsControl()
            End If
            ' EditorService and the incoming value are both assigned before Setup, so Setup runs
            ' with both already in place.
            editor.EditorService = iwfes
            ' value is the property's current value, typed as Object, and is passed to the control
            ' without any conversion here.
            editor.Addends = value
            ' Setup runs before Width and BackColor are assigned, so any width or colour it sets
            ' is overridden by the two lines below.
            editor.Setup()
            ' A fixed 146-pixel width for the drop-down. BackColor is set to the system control
            ' colour so the drop-down matches standard dialog surfaces.
            editor.Width = 146
            editor.BackColor = SystemColors.Control
            ' Shows the control in the grid's drop-down and returns only when it closes, so the
            ' lines below run after the user has finished editing.
            iwfes.DropDownControl(editor)
            ' The empty starting value is replaced on both the success path and the
            ' NullReferenceException path before it is returned.
            Dim strAddends As String = String.Empty
            ' The result must be read here, before editor.Dispose below, because the control is
            ' disposed and released right after.
            Try
                strAddends = editor.Addends
            Catch ex As NullReferenceException
                ' A NullReferenceException during the read is swallowed and the fixed string "3"
                ' is returned. Any other exception propagates out of EditValue and skips the
                ' disposal below.
                strAddends = "3"
            End Try
            ' Disposing and clearing the field here means the instance keeps no control between
            ' edits, which is why Dispose(disposing) usually finds nothing to release.
            editor.Dispose()
            editor = Nothing
            ' The property grid assigns the returned string to the property being edited.
            Return strAddends
        End Function
#Region "IDisposable Support"
        ''' <summary>
        ''' Set by Dispose(disposing) so that repeated calls do no further work.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Cleanup runs at most once. Later calls skip the block and only set the flag again.
            If Not Me.disposedValue Then
                ' The held control is released only on an explicit Dispose call, where disposing
                ' is True. When disposing is False, no other managed object is touched, as the
                ' standard dispose pattern requires.
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            ' The flag is set outside both checks. Even a call with disposing False marks the
            ' instance as disposed and prevents any later release of the control.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' Tells the runtime not to finalize this instance, because Dispose has already run the
            ' cleanup.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class


    'this used for Numbers and NumbersToBeFactored
    Friend Class EditorNumbers
        Inherits UITypeEditor
        Implements IDisposable
        ''' <summary>
        ''' Same drop-down style as the other editors in this namespace, independent of context.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        ''' <summary>
        ''' Non-null only while an edit is in progress, or after an edit that stopped before the
        ''' clearing step in EditValue.
        ''' </summary>
        Private editor As EditorNumbersControl
        ''' <summary>
        ''' Shows EditorNumbersControl and returns its Numbers value as a string. If reading Numbers
        ''' throws a NullReferenceException, it returns "6" instead.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            ' Guards the GetService call below, as in EditorAddends.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' The service is needed both to show the drop-down and to be passed to the control.
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            ' Usually true on entry, because the previous edit cleared the field.
            If editor Is Nothing Then
                editor = New EditorNumbersControl()
            End If
            editor.EditorService = iwfes
            ' The current property value goes into Numbers before Setup is called.
            editor.Numbers = value
            editor.Setup()
            ' A 200-pixel width, set after Setup so it takes effect regardless of what Setup does.
            editor.Width = 200
            editor.BackColor = SystemColors.Control
            ' Blocks until the user closes the drop-down.
            iwfes.DropDownControl(editor)
            Dim strNumbers As String = String.Empty
            Try
                ' Read while the control is still alive, since it is disposed two statements
                ' later.
                strNumbers = editor.Numbers
            Catch ex As NullReferenceException
                ' Replaces a failed read with the fixed string "6", so the grid receives a value
                ' instead of an exception.
                strNumbers = "6"
            End Try
            ' Releasing the control and clearing the field leaves this editor ready to build a new
            ' control on the next edit.
            editor.Dispose()
            editor = Nothing
            ' Becomes the new value of whichever property this editor is attached to.
            Return strNumbers
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Guards against running the cleanup twice.
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            ' Marks the instance disposed, whatever disposing was.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' Skips finalization, because Dispose(True) has already run.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Drop-down editor backed by EditorExponentsControl, using the same show, read, dispose
    ''' sequence as EditorAddends.
    ''' </summary>
    Friend Class EditorExponents
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        ''' <summary>
        ''' Cleared after each edit, so a single editor instance never keeps a stale control across
        ''' edits that complete normally.
        ''' </summary>
        Private editor As EditorExponentsControl
        ''' <summary>
        ''' Returns the Exponents string from the control, or "2" when reading it throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Looked up on every call, so each edit uses the service of the grid that started it.
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorExponentsControl()
            End If
            editor.EditorService = iwfes
            ' The incoming Object is stored on the control before Setup runs.
            editor.Exponents = value
            editor.Setup()
            ' A 118-pixel width, the same as the decimal-places editor.
            editor.Width = 118
            editor.BackColor = SystemColors.Control
            ' Execution waits here until the drop-down closes.
            iwfes.DropDownControl(editor)
            Dim strExponents As String = String.Empty
            Try
                strExponents = editor.Exponents
            Catch ex As NullReferenceException
                ' Fixed fallback string "2", also used by EditorExponents2.
                strExponents = "2"
            End Try
            ' Disposed only after the result has been copied into strExponents.
            editor.Dispose()
            editor = Nothing
            Return strExponents
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        ' Reached only when a control is still held, for example after an edit
                        ' that threw before its cleanup.
                        editor.Dispose()
                    End If
                End If
            End If
            ' Set unconditionally, so a second Dispose call finds the flag already set and does
            ' nothing.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Same flow as EditorExponents, but it uses EditorExponentsControl2 and a wider drop-down.
    ''' </summary>
    Friend Class EditorExponents2
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        ''' <summary>
        ''' A different control type from EditorExponents, although both expose a property named
        ''' Exponents.
        ''' </summary>
        Private editor As EditorExponentsControl2
        ''' <summary>
        ''' Returns the control's Exponents as a string, falling back to "2" only when the read
        ''' throws a NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorExponentsControl2()
            End If
            editor.EditorService = iwfes
            ' Passed through as Object, without conversion, before Setup.
            editor.Exponents = value
            editor.Setup()
            ' 280 pixels, the widest drop-down set in this namespace.
            editor.Width = 280
            editor.BackColor = SystemColors.Control
            ' Returns once the user has closed the drop-down.
            iwfes.DropDownControl(editor)
            Dim strExponents As String = String.Empty
            Try
                strExponents = editor.Exponents
            Catch ex As NullReferenceException
                ' The same fixed default as EditorExponents.
                strExponents = "2"
            End Try
            ' Disposal follows the read so the returned string no longer depends on the control.
            editor.Dispose()
            editor = Nothing
            Return strExponents
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        ' Releases a control left in the field by an incomplete edit.
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Edits a TCollection(Of PatternItem) through EditorPatternsControl rather than a string.
    ''' </summary>
    Friend Class EditorPatterns
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        ''' <summary>
        ''' Holds the control between its creation and disposal within EditValue.
        ''' </summary>
        Private editor As EditorPatternsControl
        ''' <summary>
        ''' Returns the collection held by the control's Items after the drop-down closes.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorPatternsControl()
            End If
            editor.EditorService = iwfes
            ' The current value is assigned to Items before Setup runs.
            editor.Items = value
            editor.Setup()
            ' Width 146 and the system control colour, matching EditorAddends.
            editor.Width = 146
            editor.BackColor = SystemColors.Control
            ' Blocks until the drop-down closes.
            iwfes.DropDownControl(editor)
            ' Copied into a typed local before disposal. No NullReferenceException handling wraps
            ' this read, so there is no default to fall back to.
            Dim items As MyCollections.TCollection(Of PatternItem) = editor.Items
            editor.Dispose()
            editor = Nothing
            ' The collection read from the control is returned as is and becomes the property's
            ' new value.
            Return items
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            ' Marks the editor disposed after any Dispose call.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Drop-down editor backed by EditorDecimalPlacesControl, exchanging its value through a
    ''' property named Decimals.
    ''' </summary>
    Friend Class EditorDecimalPlaces
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        ''' <summary>
        ''' Non-null only during an edit, or after one that did not reach its cleanup.
        ''' </summary>
        Private editor As EditorDecimalPlacesControl
        ''' <summary>
        ''' Returns the Decimals string read from the control, or "0" when that read throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorDecimalPlacesControl()
            End If
            editor.EditorService = iwfes
            ' The current value is given to the control before Setup.
            editor.Decimals = value
            editor.Setup()
            ' A 118-pixel width, set after Setup.
            editor.Width = 118
            editor.BackColor = SystemColors.Control
            ' Waits for the user to close the drop-down.
            iwfes.DropDownControl(editor)
            Dim strDecimals As String = String.Empty
            Try
                strDecimals = editor.Decimals
            Catch ex As NullReferenceException
                ' Falls back to the fixed string "0", the same default as EditorDecimals and
                ' EditorPercent.
                strDecimals = "0"
            End Try
            ' The result was already captured, so disposing the control here does not affect it.
            editor.Dispose()
            editor = Nothing
            Return strDecimals
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        ' Only reached when EditValue left a control behind.
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Shares the Decimals property name and the "0" fallback with EditorDecimalPlaces, but uses
    ''' EditorDecimalsControl at a different width.
    ''' </summary>
    Friend Class EditorDecimals
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorDecimalsControl
        ''' <summary>
        ''' Returns the control's Decimals string after the drop-down closes, with "0" as the
        ''' substitute on a NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorDecimalsControl()
            End If
            editor.EditorService = iwfes
            ' Assigned before Setup, as in every editor here.
            editor.Decimals = value
            editor.Setup()
            ' 175 pixels, wider than the 118 used by EditorDecimalPlaces.
            editor.Width = 175
            editor.BackColor = SystemColors.Control
            ' Returns when the drop-down closes.
            iwfes.DropDownControl(editor)
            Dim strDecimals As String = String.Empty
            Try
                strDecimals = editor.Decimals
            Catch ex As NullReferenceException
                ' Fixed default used only when reading Decimals throws a NullReferenceException.
                strDecimals = "0"
            End Try
            ' The control is disposed and the field cleared, so the next edit builds a new
            ' control.
            editor.Dispose()
            editor = Nothing
            Return strDecimals
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class


    'this used for Denominators1, 2, 3, 4, 5, and 6
    Friend Class EditorDenominators
        Inherits UITypeEditor
        Implements IDisposable
        ''' <summary>
        ''' Returns the denominators as a pipe-separated string, for example "3|4|5|6|8" when the
        ''' read fails.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        ''' <summary>
        ''' Cleared at the end of each completed edit.
        ''' </summary>
        Private editor As EditorDenominatorsControl
        ''' <summary>
        ''' Reads Denominators back after the drop-down closes, or substitutes a fixed
        ''' pipe-separated default on a NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorDenominatorsControl()
            End If
            editor.EditorService = iwfes
            ' The current value is handed to the control before Setup.
            editor.Denominators = value
            editor.Setup()
            ' No BackColor is assigned here, unlike the editors above, so the control keeps
            ' whatever colour it already has.
            editor.Width = 176
            ' Blocks until the drop-down closes.
            iwfes.DropDownControl(editor)
            Dim strDenominators As String = String.Empty
            Try
                strDenominators = editor.Denominators
            Catch ex As NullReferenceException
                ' Pipe-delimited default with five entries, identical to the default in
                ' EditorOperationsDenominators.
                strDenominators = "3|4|5|6|8"
            End Try
            ' Disposal comes after the read, so the returned string is already captured.
            editor.Dispose()
            editor = Nothing
            Return strDenominators
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    'this used for Denominators1withZero, 2, and 3
    Friend Class EditorDenominatorsWith0
        Inherits UITypeEditor
        Implements IDisposable
        ''' <summary>
        ''' Same flow as EditorDenominators, using EditorDenominatorsWith0Control and its own
        ''' fallback list.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorDenominatorsWith0Control
        ''' <summary>
        ''' Returns the control's Denominators string, or "0|2|4|5|10" when the read throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorDenominatorsWith0Control()
            End If
            editor.EditorService = iwfes
            editor.Denominators = value
            editor.Setup()
            ' 176 pixels, the width shared by all the denominator editors.
            editor.Width = 176
            iwfes.DropDownControl(editor)
            Dim strDenominators As String = String.Empty
            Try
                strDenominators = editor.Denominators
            Catch ex As NullReferenceException
                ' Unlike the other denominator defaults, this list starts with 0.
                strDenominators = "0|2|4|5|10"
            End Try
            ' Releases the control once its value has been read.
            editor.Dispose()
            editor = Nothing
            Return strDenominators
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Denominator editor backed by EditorDenominatorsHundredthsControl, whose default holds a
    ''' single entry instead of a pipe-separated list.
    ''' </summary>
    Friend Class EditorDenominatorsHundredths
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorDenominatorsHundredthsControl
        ''' <summary>
        ''' Returns Denominators from the control after the drop-down closes, or "100" on a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorDenominatorsHundredthsControl()
            End If
            editor.EditorService = iwfes
            ' Assigned before Setup, like the other denominator editors.
            editor.Denominators = value
            editor.Setup()
            editor.Width = 176
            ' Waits for the drop-down to close.
            iwfes.DropDownControl(editor)
            Dim strDenominators As String = String.Empty
            Try
                strDenominators = editor.Denominators
            Catch ex As NullReferenceException
                ' A single-value default, "100", with no pipe separators.
                strDenominators = "100"
            End Try
            ' Disposal and clearing run only after the value is captured.
            editor.Dispose()
            editor = Nothing
            Return strDenominators
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    'this used for Denominators1Reduced and 2Reduced
    Friend Class EditorDenominatorsReduced
        Inherits UITypeEditor
        Implements IDisposable
        ''' <summary>
        ''' Denominator editor backed by EditorDenominatorsReducedControl, with its own
        ''' pipe-separated fallback.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorDenominatorsReducedControl
        ''' <summary>
        ''' Returns the control's Denominators string after editing, or "2|3|4|5|6|8" on a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorDenominatorsReducedControl()
            End If
            editor.EditorService = iwfes
            ' The incoming value is passed to the control before Setup.
            editor.Denominators = value
            editor.Setup()
            editor.Width = 176
            ' Blocks until the drop-down closes.
            iwfes.DropDownControl(editor)
            Dim strDenominators As String = String.Empty
            Try
                strDenominators = editor.Denominators
            Catch ex As NullReferenceException
                ' Six entries: the EditorDenominators default with 2 added at the front.
                strDenominators = "2|3|4|5|6|8"
            End Try
            ' Frees the control now that its value is captured.
            editor.Dispose()
            editor = Nothing
            Return strDenominators
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Denominator editor backed by EditorOperationsDenominatorsControl, with the same fallback
    ''' list as EditorDenominators.
    ''' </summary>
    Friend Class EditorOperationsDenominators
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorOperationsDenominatorsControl
        ''' <summary>
        ''' Returns Denominators from the control, or "3|4|5|6|8" when reading it throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorOperationsDenominatorsControl()
            End If
            editor.EditorService = iwfes
            ' Assigned before Setup.
            editor.Denominators = value
            editor.Setup()
            editor.Width = 176
            ' Execution resumes only after the drop-down closes.
            iwfes.DropDownControl(editor)
            Dim strDenominators As String = String.Empty
            Try
                strDenominators = editor.Denominators
            Catch ex As NullReferenceException
                ' Same five-entry default as EditorDenominators.
                strDenominators = "3|4|5|6|8"
            End Try
            ' Disposed after the read, as in every other editor here.
            editor.Dispose()
            editor = Nothing
            Return strDenominators
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Drop-down editor backed by EditorQuickFactsControl, exchanging a pipe-separated string
    ''' through its Values property.
    ''' </summary>
    Friend Class EditorQuickFacts
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorQuickFactsControl
        ''' <summary>
        ''' Returns Values read from the control, or "1|2|3|4|5|6|7|8|9" when the read throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorQuickFactsControl()
            End If
            editor.EditorService = iwfes
            ' The current property value is given to Values before Setup runs.
            editor.Values = value
            editor.Setup()
            ' 150 pixels, and no BackColor is assigned.
            editor.Width = 150
            ' Waits for the user to close the drop-down.
            iwfes.DropDownControl(editor)
            Dim strValues As String = String.Empty
            Try
                strValues = editor.Values
            Catch ex As NullReferenceException
                ' Nine pipe-separated entries, the digits 1 through 9.
                strValues = "1|2|3|4|5|6|7|8|9"
            End Try
            ' Released once the result string is held locally.
            editor.Dispose()
            editor = Nothing
            Return strValues
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Drop-down editor backed by EditorMeasurementUnitsControl, exchanging its value through a
    ''' Units property.
    ''' </summary>
    Friend Class EditorMeasurementUnits
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorMeasurementUnitsControl
        ''' <summary>
        ''' Returns Units from the control, or the string "cm" on a NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorMeasurementUnitsControl()
            End If
            editor.EditorService = iwfes
            ' Assigned before Setup, like every other editor here.
            editor.Units = value
            editor.Setup()
            ' 144 pixels, the same as EditorMoneyUnits and EditorVariableLetters.
            editor.Width = 144
            ' Blocks until the drop-down closes.
            iwfes.DropDownControl(editor)
            Dim strUnits As String = String.Empty
            Try
                strUnits = editor.Units
            Catch ex As NullReferenceException
                ' A single-entry default, with no pipe separators.
                strUnits = "cm"
            End Try
            ' Dispose after the read, then clear the field.
            editor.Dispose()
            editor = Nothing
            Return strUnits
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Shares the Units property name and the 144-pixel width with EditorMeasurementUnits, but uses
    ''' EditorMoneyUnitsControl and a numeric pipe-separated default.
    ''' </summary>
    Friend Class EditorMoneyUnits
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorMoneyUnitsControl
        ''' <summary>
        ''' Returns Units read from the control, or "3|4|5" when the read throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorMoneyUnitsControl()
            End If
            editor.EditorService = iwfes
            ' The incoming value is handed to the control before Setup.
            editor.Units = value
            editor.Setup()
            editor.Width = 144
            ' Waits for the drop-down to close.
            iwfes.DropDownControl(editor)
            Dim strUnits As String = String.Empty
            Try
                strUnits = editor.Units
            Catch ex As NullReferenceException
                ' A three-entry pipe-separated default.
                strUnits = "3|4|5"
            End Try
            ' Releases the control after its value is captured.
            editor.Dispose()
            editor = Nothing
            Return strUnits
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Drop-down editor backed by EditorVariableLettersControl, exchanging its value through a
    ''' Letters property.
    ''' </summary>
    Friend Class EditorVariableLetters
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorVariableLettersControl
        ''' <summary>
        ''' Returns Letters from the control, or the string "y" on a NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorVariableLettersControl()
            End If
            editor.EditorService = iwfes
            ' Assigned before Setup is called.
            editor.Letters = value
            editor.Setup()
            editor.Width = 144
            ' Blocks until the user closes the drop-down.
            iwfes.DropDownControl(editor)
            Dim strLetters As String = String.Empty
            Try
                strLetters = editor.Letters
            Catch ex As NullReferenceException
                ' A single-letter default used only when the read fails.
                strLetters = "y"
            End Try
            ' Disposal follows the read, so the string is already captured.
            editor.Dispose()
            editor = Nothing
            Return strLetters
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Drop-down editor backed by EditorPercentControl, exchanging its value through a Percents
    ''' property.
    ''' </summary>
    Friend Class EditorPercent
        Inherits UITypeEditor
        Implements IDisposable
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Private editor As EditorPercentControl
        ''' <summary>
        ''' Returns Percents read from the control after the drop-down closes, or "0" when that read
        ''' throws a NullReferenceException.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim iwfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If editor Is Nothing Then
                editor = New EditorPercentControl()
            End If
            editor.EditorService = iwfes
            ' The current value goes to Percents before Setup runs.
            editor.Percents = value
            editor.Setup()
            ' 176 pixels, the same as the denominator editors, with no BackColor assigned.
            editor.Width = 176
            ' Execution waits here until the drop-down closes.
            iwfes.DropDownControl(editor)
            Dim strPercents As String = String.Empty
            Try
                strPercents = editor.Percents
            Catch ex As NullReferenceException
                ' Shares the "0" default with the two decimal editors.
                strPercents = "0"
            End Try
            ' Disposes the control and clears the field only after the value has been read.
            editor.Dispose()
            editor = Nothing
            Return strPercents
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If editor IsNot Nothing Then
                        editor.Dispose()
                    End If
                End If
            End If
            ' Marks the instance disposed after any call, including one with disposing False.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' No finalizer needs to run once Dispose(True) has completed.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
