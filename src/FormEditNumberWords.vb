''' <summary>
''' Edits the words of an alternate number-word set, one row for each number from 0 to 20. OK writes
''' the words into the set that was passed in, which SelectedNumberWords then returns; Cancel leaves
''' it unchanged.
''' </summary>
Public Class FormEditNumberWords

    Private Const NumberCount As Integer = 21

    Private ReadOnly _numberWords As NumberWords

    Public Sub New(ByVal numberWords As NumberWords)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _numberWords = numberWords

    End Sub

    Public ReadOnly Property SelectedNumberWords() As NumberWords
        Get
            Return _numberWords
        End Get
    End Property

    ''' <summary>
    ''' A set saved empty has no entries, so its rows start blank.
    ''' </summary>
    Private Sub FormEditNumberWords_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = FormWorkspace.Font
        DataGridViewWords.Rows.Clear()
        For i As Integer = 0 To NumberCount - 1
            Dim word As String = String.Empty
            If i < _numberWords.Numbers.Count Then
                word = _numberWords.Numbers(i).Word
            End If
            DataGridViewWords.Rows.Add(i, word)
        Next
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        DataGridViewWords.EndEdit()
        While _numberWords.Numbers.Count < NumberCount
            _numberWords.Numbers.Add(New NumberWord())
        End While
        For i As Integer = 0 To NumberCount - 1
            Dim value As Object = DataGridViewWords.Rows(i).Cells(ColumnWord.Index).Value
            If value Is Nothing Then
                _numberWords.Numbers(i).Word = String.Empty
            Else
                _numberWords.Numbers(i).Word = CStr(value).Trim()
            End If
        Next
    End Sub

End Class
