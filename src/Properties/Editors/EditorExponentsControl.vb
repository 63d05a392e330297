' Drop-down editor panel that lets a property grid user pick exponents from four check boxes, kept
' as a pipe-separated string. The host sets Exponents and then calls setup, which ticks the
' matching boxes while change handling is switched off. After that, each tick rebuilds Exponents
' from the checked boxes, and the OK button closes the drop-down through EditorService.
Imports System.Windows.Forms.Design
Imports System.Globalization

Namespace Properties.Editors

    Public Class EditorExponentsControl

        ''' <summary>
        ''' True only while setup is changing boxes, so CheckedChanged does not overwrite _exponents
        ''' halfway through loading it.
        ''' </summary>
        Private m_blnBlockEvents As Boolean

        Public Sub New()
            InitializeComponent()
        End Sub

        Private _editorService As IWindowsFormsEditorService
        Friend Property EditorService() As IWindowsFormsEditorService
            Get
                Return _editorService
            End Get
            Set(ByVal value As IWindowsFormsEditorService)
                _editorService = value
            End Set
        End Property

        Dim _exponents As String
        Public Property Exponents() As String
            Get
                Return _exponents
            End Get
            Set(ByVal value As String)
                _exponents = value
            End Set
        End Property

        Friend Sub setup()
            Dim aryCheckBoxes() As CheckBox = {chk1, chk2, chk3, chk4}
            Dim aryTemp() As String = _exponents.Split("|"c)
            Dim intTemp As Integer = 0
            Dim intExponent As Integer = 0
            m_blnBlockEvents = True
            ' All four boxes are cleared first, so any box not listed in the string ends up
            ' unchecked.
            For intTemp = 0 To 3
                aryCheckBoxes(intTemp).Checked = False
            Next
            For intTemp = 0 To aryTemp.Length - 1
                ' Each entry must parse as an integer from 1 to 4, because the value n ticks the
                ' box at index n - 1; for example "1|3" ticks chk1 and chk3.
                intExponent = Integer.Parse(aryTemp(intTemp), CultureInfo.InvariantCulture)
                aryCheckBoxes(intExponent - 1).Checked = True
            Next
            m_blnBlockEvents = False
        End Sub

        Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
            ' EditorService must already be assigned by the host when the button is clicked.
            EditorService.CloseDropDown()
        End Sub

        Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged
            If Not m_blnBlockEvents Then
                Dim aryCheckBoxes() As CheckBox = {chk1, chk2, chk3, chk4}
                Dim intTemp As Integer = 0
                ' The string is rebuilt from scratch on every change, in box order, from each
                ' checked box's Text.
                _exponents = String.Empty
                For intTemp = 0 To aryCheckBoxes.Length - 1
                    If aryCheckBoxes(intTemp).Checked Then
                        _exponents &= aryCheckBoxes(intTemp).Text & "|"
                    End If
                Next
                If _exponents <> String.Empty Then
                    ' This drops the trailing pipe, so two ticked boxes give their two captions
                    ' joined by a single pipe.
                    _exponents = _exponents.Substring(0, _exponents.Length - 1)
                Else
                    ' With nothing ticked, the value falls back to "2", which is the Integer 2
                    ' converted to text.
                    _exponents = 2
                End If
            End If
        End Sub
    End Class

End Namespace
