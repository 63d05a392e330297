' A dialog that loads the MyText string into a spell-checking text box, lets the user edit it
' through menu and ribbon commands, and writes the edited text back to MyText only when OK is
' clicked. On load it applies the style color, an interface font and the as-you-type spelling
' settings. A full spelling check replaces the box text with the checked result unless canceled,
' then reapplies the spelling settings. Callers set MyText before showing the dialog and read it
' afterwards.
Imports ZallaLor.MathResourceStudio5.FontUtilities

Namespace Dialogs
''' <summary>This dialog is used to edit paragraph text with spellchecking.</summary>
Public Class FormTextEditor
    ''' <summary>
    ''' Starts empty, so MyText returns an empty string rather than Nothing if it was never set.
    ''' </summary>
    Private _text As String = String.Empty
    Public Property MyText() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property
    ''' <summary>
    ''' MyText is copied into the box only here, so it must be set before the form loads; later
    ''' changes to MyText do not reach the box.
    ''' </summary>
    Private Sub TextEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set style colors
        SetStyleColors()
        'Set font
        AytTextBox1.Font = GetSafeInterfaceFont("Arial", 11.25, FontStyle.Regular)
        'Set dictionary path
        SpellingSetup()
        'Set the initial text
        AytTextBox1.Text = MyText
        'Set focus to the edit box
        AytTextBox1.Focus()
    End Sub
    'Sets style colors
    Private Sub SetStyleColors()
        Dim styleColor As Color = FontUtilities.GetTextStyleColor
        ForeColor = styleColor
    End Sub
#Region "Button Events"
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Only OK copies the box text back, so closing the dialog any other way leaves MyText with
        ' its original value.
        MyText = AytTextBox1.Text
    End Sub
#End Region
#Region "Spelling"
    Private Sub CheckSpelling()
        'Check if we can do a spelling check
        If SpellingUtilities.PreSpellCheck(AytTextBox1.Text.Trim) = True Then
            Dim Result As New SpellCheckResult
            ' The returned result replaces the instance created on the line above.
            Result = SpellingUtilities.SpellCheckItem(AytTextBox1.Text.Trim)
            If Result.Canceled = False Then
                ' The checked text comes from the trimmed input, so any leading and trailing
                ' whitespace is dropped after a check that is not canceled.
                AytTextBox1.Text = Result.CheckedText
                'Display completion message
                Utilities.ShowInfoMessage(Me, "The spelling check is complete.")
            End If
        Else
            Utilities.ShowInfoMessage(Me, "The spelling check is complete.")
        End If
        ' Runs on every path, including a cancel, reapplying the dictionary paths, the language
        ' and the as-you-type flag.
        SpellingSetup()
    End Sub
    'Spelling setup
    Private Sub SpellingSetup()
        'Set a new dictionary path
        RapidSpellAsYouType1.DictFilePath = SpellingUtilities.DictionaryFilePath
        RapidSpellAsYouType1.UserDictionaryFile = SpellingUtilities.UserDictionaryFilePath
        'Set the language
        RapidSpellAsYouType1.LanguageParser = SpellingUtilities.LanguageType
        'Set automatic spell-checking
        RapidSpellAsYouType1.CheckAsYouType = My.Forms.FormWorkspace.AppSettings.AutoSpellchecker
    End Sub
#End Region
#Region "Menu Item Events"
    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        AytTextBox1.Undo()
    End Sub
    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        AytTextBox1.Cut()
    End Sub
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        AytTextBox1.Copy()
    End Sub
    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        AytTextBox1.Paste()
    End Sub
    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        AytTextBox1.Focus()
        AytTextBox1.SelectAll()
    End Sub

    Private Sub SpellingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpellingToolStripMenuItem.Click
        CheckSpelling()
    End Sub
#End Region
#Region "Ribbon Bar Events"
    ''' <summary>
    ''' The ribbon buttons call the same text box methods as the matching menu items.
    ''' </summary>
    Private Sub ButtonItemCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCut.Click
        AytTextBox1.Cut()
    End Sub

    Private Sub ButtonItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCopy.Click
        AytTextBox1.Copy()
    End Sub

    Private Sub ButtonItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemPaste.Click
        AytTextBox1.Paste()
    End Sub

    Private Sub ButtonItemSpelling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSpelling.Click
        CheckSpelling()
    End Sub

#End Region

End Class
End Namespace
