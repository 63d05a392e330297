' A small stand-in for the Keyoti RapidSpell library, written from this program's callers.
' The program only configures this dialog component in the designer and never opens it, so it
' keeps its settings and does nothing else; FormSpellCheck is the spelling dialog in use.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Keyoti.RapidSpell

    ''' <summary>Designer settings of the spelling dialog; it shows nothing.</summary>
    Public Class RapidSpellDialog
        Inherits Component

        Private ReadOnly _texts As New DialogTexts()

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Texts As DialogTexts
            Get
                Return _texts
            End Get
        End Property

        Public Property AllOperationScope As OperationScope
        Public Property AllowAnyCase As Boolean
        Public Property AllowMixedCase As Boolean
        Public Property AlwaysShowDialog As Boolean
        Public Property BackColor As Color
        Public Property CheckCompoundWords As Boolean
        Public Property CheckDisabledTextBoxes As Boolean
        Public Property CheckFromStartOfTextOnMultiples As Boolean
        Public Property CheckReadOnlyTextBoxes As Boolean
        Public Property ConsiderationRange As Integer
        Public Property ControlBox As Boolean
        Public Property DictFilePath As String
        Public Property FindCapitalizedSuggestions As Boolean
        Public Property ForeColor As Color
        Public Property FormBorderStyle As FormBorderStyle
        Public Property GUILanguage As LanguageType
        Public Property Icon As Icon
        Public Property IgnoreCapitalizedWords As Boolean
        Public Property IgnoreIncorrectSentenceCapitalization As Boolean
        Public Property IgnoreInEnglishLowerCaseI As Boolean
        Public Property IgnoreURLsAndEmailAddresses As Boolean
        Public Property IgnoreWordsWithDigits As Boolean
        Public Property IgnoreXML As Boolean
        Public Property IncludeUserDictionaryInSuggestions As Boolean
        Public Property LanguageParser As LanguageType
        Public Property Location As Point
        Public Property LookIntoHyphenatedText As Boolean
        Public Property MdiParent As Form
        Public Property MinimizeBox As Boolean
        Public Property Modal As Boolean
        Public Property ModalAutoDispose As Boolean
        Public Property ModalOwner As Form
        Public Property NumberSuggestionList As Boolean
        Public Property OptionsEnabled As Boolean
        Public Property OptionsFileName As String
        Public Property OptionsStorageLocation As Options.UserOptions.StorageType
        Public Property QueryTextBoxMultiline As Boolean
        Public Property SeparateHyphenWords As Boolean
        Public Property ShowContextSentence As Boolean
        Public Property ShowFinishedBoxAtEnd As Boolean
        Public Property ShowInTaskbar As Boolean
        Public Property ShowOptionForCheckAsYouType As Boolean
        Public Property ShowOptionsButton As Boolean
        Public Property ShowUndoButton As Boolean
        Public Property SizeGripStyle As SizeGripStyle
        Public Property StartPosition As FormStartPosition
        Public Property SuggestionsMethod As SuggestionsMethodType
        Public Property SuggestSplitWords As Boolean
        ''' <summary>
        ''' Only stored here: this stub never checks the text box, unlike RapidSpell's own dialog,
        ''' which checks the text box set here when its check is run.
        ''' </summary>
        Public Property TextBoxBaseToCheck As TextBoxBase
        Public Property ThirdPartyTextComponentToCheck As Object
        Public Property TopLevel As Boolean
        Public Property TopMost As Boolean
        ''' <summary>
        ''' Only stored: this stub neither reads nor writes the file, unlike RapidSpell's dialog,
        ''' whose Add button writes words to the user dictionary named here.
        ''' </summary>
        Public Property UserDictionaryFile As String
        Public Property V2Parser As Boolean
        Public Property WarnDuplicates As Boolean
    End Class

    ''' <summary>The captions of the spelling dialog.</summary>
    Public Class DialogTexts
        Public Property AddButtonText As String
        Public Property CancelButtonText As String
        Public Property ChangeAllButtonText As String
        Public Property ChangeButtonText As String
        Public Property CheckCompletePopUpText As String
        Public Property CheckCompletePopUpTitle As String
        Public Property CheckingSpellingText As String
        Public Property DialogTitleText As String
        Public Property FindingSuggestionsLabelText As String
        Public Property FindSuggestionsLabelText As String
        Public Property FinishedCheckingSelectionPopUpText As String
        Public Property FinishedCheckingSelectionPopUpTitle As String
        Public Property IgnoreAllButtonText As String
        Public Property IgnoreButtonText As String
        Public Property InDictionaryLabelText As String
        Public Property LoadingDictionaryText As String
        Public Property NoSuggestionsText As String
        Public Property NotInDictionaryLabelText As String
        Public Property OptionsButtonText As String
        Public Property OptionsFormAdvancedSettingsText As String
        Public Property OptionsFormAlwaysSuggestCorrectionsText As String
        Public Property OptionsFormBasicSettingsText As String
        Public Property OptionsFormCancelText As String
        Public Property OptionsFormCheckAsYouTypeText As String
        Public Property OptionsFormIgnoreImproperCaseText As String
        Public Property OptionsFormIgnoreInternetAddressesText As String
        Public Property OptionsFormIgnoreWordsInUppercaseText As String
        Public Property OptionsFormIgnoreWordsWithNumbersText As String
        Public Property OptionsFormOKText As String
        Public Property OptionsFormRecheckTextText As String
        Public Property OptionsFormSuggestFromMainDictionaryOnlyText As String
        Public Property OptionsFormTitleText As String
        Public Property OptionsFormUserDictionaryEditText As String
        Public Property RemoveDuplicateWordText As String
        Public Property ResumeButtonText As String
        Public Property SuggestionsLabelText As String
        Public Property UndoButtonText As String
        Public Property UserDictionaryFormAddText As String
        Public Property UserDictionaryFormCancelText As String
        Public Property UserDictionaryFormContentsText As String
        Public Property UserDictionaryFormDeleteText As String
        Public Property UserDictionaryFormDictionaryLabelText As String
        Public Property UserDictionaryFormOKText As String
        Public Property UserDictionaryFormTitleText As String
        Public Property UserDictionaryFormWordLabelText As String
    End Class

End Namespace
