' Drop-down editor that shows a set of addends as five check boxes and stores them as a
' pipe-separated string. Setup reads Addends and ticks the matching boxes while events are
' suppressed. Each later tick or untick rebuilds Addends from the texts of the checked boxes, and
' the OK button closes the drop-down.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorAddendsControl

    Private m_blnBlockEvents As Boolean
    Private _editorService As IWindowsFormsEditorService

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Friend Property EditorService() As IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal value As IWindowsFormsEditorService)
            _editorService = value
        End Set
    End Property

    Private _addends As String = String.Empty

    Friend Property Addends() As String
        Get
            Return _addends
        End Get
        Set(ByVal value As String)
            _addends = value
        End Set
    End Property

    Friend Sub Setup()

        Dim Chk() As CheckBox = {chk1, chk2, chk3, chk4, chk5}
        Dim chari As Char = "|"c
        ' Each part must parse as an integer from 2 to 6, and an empty string or any other text
        ' makes Integer.Parse or the array index throw.
        Dim strOn() As String = _addends.Split(chari)
        Dim intOn As Integer = 0
        Dim i As Integer = 0

        m_blnBlockEvents = True

        For intOn = 0 To strOn.Length - 1
            ' The offset of 2 maps the value 2 to chk1, so "3|5" gives indexes 1 and 3 and ticks
            ' chk2 and chk4.
            i = Integer.Parse(strOn(intOn), Globalization.CultureInfo.InvariantCulture) - 2
            Chk(i).Checked = True
        Next

        m_blnBlockEvents = False

    End Sub

    Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged, chk5.CheckedChanged
        If m_blnBlockEvents = False Then
            Dim Chk() As CheckBox = {chk1, chk2, chk3, chk4, chk5}
            Dim intOn As Integer = 0
            _addends = String.Empty
            For intOn = 0 To Chk.Length - 1
                If Chk(intOn).Checked = True Then
                    _addends = _addends & Chk(intOn).Text & "|"
                End If
            Next
            If _addends <> String.Empty Then
                _addends = _addends.Substring(0, _addends.Length - 1)
            Else
                ' With nothing checked, the value falls back to "2".
                _addends = CStr(2)
            End If
        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
