' Looks up a search word in the Keyoti thesaurus engine and shows the matching terms and their
' synonyms in a dialog. Each search fills two parallel lists in the same order: the form-level
' term collection and the meanings list box. Because of that order, the selected meaning index
' picks its Term directly. Choosing a meaning binds that term's synonyms to the synonyms list, and
' choosing a synonym copies it into the selection box, from which it can be put on the clipboard.
' Double-clicking a synonym, or pressing Enter in the search box, runs the search again.
Imports System.Globalization
Imports Keyoti.Thesaurus.Model
Imports Keyoti.Thesaurus.Windows
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' Presents a dialog for looking up synonyms in a thesaurus.
''' </summary>
Public Class FormThesaurus

#Region "Fields"

    ''' <summary>
    ''' Created with the form and kept for its lifetime; each search goes through its
    ''' ThesaurusEngine.
    ''' </summary>
    Private myThesaurus As New Thesaurus
    ''' <summary>
    ''' Kept in the same order as the ListBoxMeanings items, so a list box index is also an index
    ''' into this collection.
    ''' </summary>
    Private myTerms As New TCollection(Of Term)

#End Region

#Region "Methods"
    ''' ----------------------------------------------------------------------------
#Region "Form"

    Private Sub FormThesaurus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Font = FormWorkspace.Font
        ForeColor = FontUtilities.GetTextStyleColor

    End Sub

#End Region
    ''' ----------------------------------------------------------------------------

#Region "Primary Commands"

    Private Sub ButtonSearchClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click

        '*** Initialize
        Dim myMeaningStart As Integer
        ' This local shadows the field of the same name, so the field is reached through
        ' Me.myTerms below.
        Dim myTerms As ArrayList = Nothing
        Dim myMeaning As String = String.Empty
        Dim myTerm As Term = Nothing

        '*** Get terms
        myTerms = myThesaurus.ThesaurusEngine.GetMatchingTerms(TextBoxSearch.Text.Trim)

        '*** Clear collections
        myMeaning = String.Empty
        Me.myTerms.Clear()
        ' Clearing the items can raise SelectedIndexChanged with index -1, which the meanings
        ' handler ignores.
        ListBoxMeanings.Items.Clear()

        '*** Add each term
        For i As Integer = 0 To myTerms.Count - 1
            myTerm = CType(myTerms(i), Term)
            Me.myTerms.Add(myTerm)
            ' The meaning text starts two characters past the first "]", skipping that bracket and
            ' one following character. For example, a Value of "[n] joy" with WordType "Noun"
            ' shows "joy (noun)".
            If myTerm.Value.IndexOf("]", StringComparison.OrdinalIgnoreCase) > -1 Then
                myMeaningStart = myTerm.Value.IndexOf("]", StringComparison.OrdinalIgnoreCase) + 2
                If myMeaningStart < myTerm.Value.Length Then
                    myMeaning = myTerm.Value.Substring(myMeaningStart) & " (" & myTerm.WordType.ToLower(CultureInfo.CurrentCulture) & ")"
                Else
                    ' Reached when "]" is one of the last two characters, so there is no meaning
                    ' text and only the word type is shown.
                    myMeaning = "(" & myTerm.WordType.ToLower(CultureInfo.CurrentCulture) & ")"
                End If
            Else
                ' With no bracket, the whole Value is used as the meaning.
                myMeaning = myTerm.Value & " (" & myTerm.WordType.ToLower(CultureInfo.CurrentCulture) & ")"
            End If
            ListBoxMeanings.Items.Add(myMeaning)
        Next

    End Sub

#End Region
    ''' ----------------------------------------------------------------------------
#Region "Secondary Commands"

    ''' <summary>
    ''' Handles the meanings listbox index changed
    ''' </summary>
    Private Sub ListBoxMeaningsSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxMeanings.SelectedIndexChanged

        '*** Initialize
        Dim myIndex As Integer = ListBoxMeanings.SelectedIndex
        ' Index -1 means no selection, for example while the list is being cleared by a new
        ' search.
        If myIndex < 0 Then Exit Sub
        Dim myTerm As Term = myTerms(myIndex)

        '*** Display term synonyms
        ListBoxSynonyms.DataSource = Nothing
        ' The items can only be cleared after DataSource is set to Nothing; the term's Synonyms
        ' are then bound as the new source.
        ListBoxSynonyms.Items.Clear()
        ListBoxSynonyms.DataSource = myTerm.Synonyms

    End Sub

    ''' <summary>
    ''' Handles the selected synonyms index changed
    ''' </summary>
    Private Sub ListBoxSynonymsSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxSynonyms.SelectedIndexChanged

        '*** Set selected text
        TextBoxSelection.Text = CType(ListBoxSynonyms.SelectedValue, String)

    End Sub

    ''' <summary>
    ''' Makes the double-clicked synonym the new search word and reruns the search, replacing both
    ''' lists.
    ''' </summary>
    Private Sub ListBoxSynonymsDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxSynonyms.DoubleClick

        '*** Set search text
        TextBoxSearch.Text = CType(ListBoxSynonyms.SelectedValue, String)

        '*** Do search
        ButtonSearchClick(Me, e)

    End Sub

    ''' <summary>
    ''' Puts the synonym into the clipboard
    ''' </summary>
    Private Sub ButtonCopyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCopy.Click

        Dim myText As String = TextBoxSelection.Text.Trim
        ' The trimmed text is placed on the clipboard.
        Clipboard.SetDataObject(myText)

    End Sub

    ''' <summary>
    ''' Handles searching with an enter.
    ''' </summary>
    Private Sub TextBoxSearchKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxSearch.KeyUp

        If e.KeyCode = Keys.Enter Then
            ' The key arguments are passed on as plain EventArgs, because the search handler only
            ' reads the search box.
            ButtonSearchClick(Me, e)
        End If

    End Sub

#End Region
    ''' ----------------------------------------------------------------------------

#End Region

End Class
