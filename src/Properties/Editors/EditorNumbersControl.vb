' A drop-down property editor lets the user pick numbers with seven checkboxes and stores the
' choice as a pipe-separated string. The host sets Numbers, then calls Setup to check the matching
' boxes. Each later checkbox change rebuilds the string from the checked boxes. The OK button
' closes the drop-down through EditorService, which must be set beforehand.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorNumbersControl
    ''' <summary>
    ''' True while Setup checks boxes, so CheckedChanged does not rebuild _numbers from the partial
    ''' state.
    ''' </summary>
    Private m_blnBlockEvents As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Property EditorService() As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal value As IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    Private _editorService As IWindowsFormsEditorService
    Friend Property Numbers() As String
        Get
            Return _numbers
        End Get
        Set(ByVal value As String)
            _numbers = value
        End Set
    End Property

    Private _numbers As String = String.Empty
    Friend Sub Setup()
        Dim aryCheckboxes As CheckBox() = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7}
        Dim c As Char = "|"c
        Dim aryNumbers As String() = _numbers.Split(c)
        Dim intCount As Integer = 0
        Dim intIndex As Integer = 0

        'Block events
        m_blnBlockEvents = True

        For intCount = 0 To aryNumbers.Length - 1
            ' Subtracting 6 maps values 6 to 12 onto CheckBox1 to CheckBox7; for example, "6|9"
            ' checks CheckBox1 and CheckBox4. A non-numeric part or an out-of-range value throws.
            ' Boxes are only ever checked here, never cleared.
            intIndex = Integer.Parse(aryNumbers(intCount), System.Globalization.CultureInfo.InvariantCulture) - 6
            aryCheckboxes(intIndex).Checked = True
        Next

        'Re-set event blocking
        m_blnBlockEvents = False
    End Sub

    Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox1.CheckedChanged, CheckBox4.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox5.CheckedChanged
        If m_blnBlockEvents = False Then
            Dim aryCheckboxes As CheckBox() = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7}
            Dim intCount As Integer = 0

            'Generate the Value
            _numbers = String.Empty

            For intCount = 0 To aryCheckboxes.Length - 1
                If aryCheckboxes(intCount).Checked Then
                    ' The checkbox caption, not its index, becomes the stored number.
                    _numbers &= aryCheckboxes(intCount).Text & "|"
                End If
            Next

            ' Trims the trailing pipe; with nothing checked, the first checkbox's text is used
            ' instead.
            If _numbers <> String.Empty Then _numbers = _numbers.Substring(0, _numbers.Length - 1) Else _numbers = aryCheckboxes(0).Text
        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
