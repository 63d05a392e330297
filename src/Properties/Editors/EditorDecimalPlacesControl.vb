' Drop-down editor that shows decimal-place choices as four check boxes and stores them as a
' pipe-separated string. Setup clears every box and then ticks those listed in Decimals while
' events are suppressed. Any later change rebuilds Decimals from the texts of the checked boxes,
' and OK closes the drop-down.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorDecimalPlacesControl

    Private m_blnBlockEvents As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Friend Property EditorService() As IWindowsFormsEditorService

    Private _decimals As String = String.Empty

    Friend Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    Friend Sub Setup()

        Dim Chk() As CheckBox = {chk0, chk1, chk2, chk3}
        Dim chari As Char = "|"c
        Dim strOn() As String = _decimals.Split(chari)
        Dim intOn As Integer = 0
        Dim i As Integer = 0

        m_blnBlockEvents = True

        ' Unticks all four boxes so that only the values in Decimals stay checked.
        For intOn = 0 To 3
            Chk(intOn).Checked = False
        Next

        For intOn = 0 To strOn.Length - 1
            ' Each part is used directly as an index, so "0|2" ticks chk0 and chk2, and values
            ' outside 0 to 3 or non-numeric text throw.
            i = Integer.Parse(strOn(intOn), Globalization.CultureInfo.InvariantCulture)
            Chk(i).Checked = True
        Next

        m_blnBlockEvents = False

    End Sub

    Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk0.CheckedChanged, chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged
        If m_blnBlockEvents = False Then
            Dim Chk() As CheckBox = {chk0, chk1, chk2, chk3}
            Dim intOn As Integer = 0
            _decimals = String.Empty
            For intOn = 0 To Chk.Length - 1
                If Chk(intOn).Checked = True Then
                    _decimals = _decimals & Chk(intOn).Text & "|"
                End If
            Next
            If _decimals <> String.Empty Then
                ' Drops the trailing separator, so two checked boxes with texts A and B give
                ' "A|B".
                _decimals = _decimals.Substring(0, _decimals.Length - 1)
            Else
                _decimals = CStr(0)
            End If

        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
