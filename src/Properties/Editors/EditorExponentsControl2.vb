' Drop-down editor panel with nineteen check boxes whose selection is kept as a pipe-separated
' string of box captions. The host assigns Exponents and then calls setup, which ticks boxes by
' matching caption text while change handling is suppressed. After that, each tick rebuilds
' Exponents from the checked captions, and the OK button closes the drop-down through
' EditorService.
Imports System.Windows.Forms.Design

Namespace Properties.Editors

    Public Class EditorExponentsControl2

        ''' <summary>
        ''' Set by setup while it loads the boxes, so the programmatic Checked changes do not
        ''' rewrite _exponents.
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
            ' This is the same box order used in CheckedChanged, so after any tick the rebuilt
            ' string lists captions in this order, whatever order they were given in.
            Dim aryCheckBoxes() As CheckBox = {chk0, chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk1N, chk2N, chk3N, chk4N, chk5N, chk6N, chk7N, chk8N, chk9N}
            Dim aryTemp() As String = _exponents.Split("|"c)
            m_blnBlockEvents = True
            ' The bound 18 is the last index of the nineteen-box array; every box is cleared
            ' before the saved entries are applied.
            For intTemp1 As Integer = 0 To 18
                aryCheckBoxes(intTemp1).Checked = False
            Next
            Dim strExponent As String = String.Empty
            ' Entries are matched to boxes by caption text, not by position, so an entry that
            ' matches no caption is skipped without error. An empty Exponents splits into a single
            ' empty entry.
            For intTemp2 As Integer = 0 To aryTemp.Length - 1
                strExponent = aryTemp(intTemp2)
                For intTemp3 As Integer = 0 To aryCheckBoxes.Length - 1
                    If aryCheckBoxes(intTemp3).Text = strExponent Then
                        aryCheckBoxes(intTemp3).Checked = True
                        ' The search stops at the first box whose caption matches, so only one box
                        ' is ticked for each entry.
                        Exit For
                    End If
                Next
            Next
            m_blnBlockEvents = False
        End Sub

        Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
            ' EditorService must already be assigned by the host when the button is clicked.
            EditorService.CloseDropDown()
        End Sub

        Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk3.CheckedChanged, chk1.CheckedChanged, chk2.CheckedChanged, chk4.CheckedChanged, chk4N.CheckedChanged, chk2N.CheckedChanged, chk1N.CheckedChanged, chk3N.CheckedChanged, chk5N.CheckedChanged, chk5.CheckedChanged, chk0.CheckedChanged, chk6.CheckedChanged, chk9.CheckedChanged, chk8.CheckedChanged, chk7.CheckedChanged, chk9N.CheckedChanged, chk8N.CheckedChanged, chk7N.CheckedChanged, chk6N.CheckedChanged
            If Not m_blnBlockEvents Then
                Dim aryCheckBoxes() As CheckBox = {chk0, chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk1N, chk2N, chk3N, chk4N, chk5N, chk6N, chk7N, chk8N, chk9N}
                Dim intTemp As Integer = 0
                ' The string is rebuilt from every checked box's Text, in array order, whenever
                ' any box changes.
                _exponents = String.Empty
                For intTemp = 0 To aryCheckBoxes.Length - 1
                    If aryCheckBoxes(intTemp).Checked Then
                        _exponents &= aryCheckBoxes(intTemp).Text & "|"
                    End If
                Next
                If _exponents <> String.Empty Then
                    ' This removes the trailing pipe; for example, ticking the first and third
                    ' boxes gives their two captions joined by one pipe.
                    _exponents = _exponents.Substring(0, _exponents.Length - 1)
                Else
                    ' When no box is ticked, the value becomes "2", which is the Integer 2
                    ' converted to text.
                    _exponents = 2
                End If
            End If
        End Sub
    End Class

End Namespace
