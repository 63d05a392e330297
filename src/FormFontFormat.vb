' Font-picking dialog that previews a chosen family, style and size in a sample label and offers
' checkboxes for where to apply it. The constructor fills the font, style and size combos while
' events are blocked. Load builds the checkbox array and unblocks events. After that, changing the
' font reloads the styles for that family, and style or size changes redraw the sample through
' ShowSample. ShowSample checks the size with FontSizeOk, and the form owns the Font it builds.
' Closing with OK rechecks the size and cancels the close when it is invalid.
Option Explicit On

Public Class FormFontFormat

    ''' <summary>
    ''' True from the constructor until Load ends, so the combo handlers don't reload styles or
    ''' redraw the sample while the combos are still being filled.
    ''' </summary>
    Private m_blockEvents As Boolean
    ''' <summary>
    ''' Filled in Load; CheckBoxAll_CheckedChanged walks it, so it must be set before the user can
    ''' click that box.
    ''' </summary>
    Private m_arrayCheckBoxes() As CheckBox
    ''' <summary>
    ''' The Font last built by ShowSample, held so that the next ShowSample call can dispose it. It
    ''' is Nothing when the label shows the default font instead.
    ''' </summary>
    Private m_sampleFont As Font

#Region " Load "

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set before the combos are filled so that their change handlers ignore the setup.
        m_blockEvents = True

        'Load font combo
        ComboBoxExFont.LoadFonts()
        ComboBoxExFont.DropDownWidth = 368

        'Get possible font sizes
        GetFontSizes()

        'Get initial default font
        Dim initialDefaultFont As Font = FontUtilities.GetInitialDefaultFont(10)
        ' Family, style and size are set in this order because GetFontStyles needs the family name
        ' before a style can be matched against it.
        ComboBoxExFont.Text = initialDefaultFont.Name

        'Get styles available for the initial default font
        GetFontStyles(initialDefaultFont.Name)

        'Get initial default font style and size (10)
        ComboBoxExStyles.Text = initialDefaultFont.Style.ToString
        ComboBoxExSizes.Text = 10

        'Show sample
        ShowSample()

    End Sub

    Private Sub FormFontFormat_Load(sender As Object, e As EventArgs) _
Handles Me.Load

        m_arrayCheckBoxes = New CheckBox() {CheckBoxAnswerBanks, _
                                            CheckBoxExercises, _
                                            CheckBoxNumbering, _
                                            CheckBoxInstructions, _
                                            CheckBoxTextBlocks, _
                                            CheckBoxTitles, _
                                            CheckBoxQuotes}

        SetStyleColors()

        m_blockEvents = False

    End Sub

    Private Sub SetStyleColors()

        Dim textColor As Color = FontUtilities.GetTextStyleColor()
        Me.ForeColor = textColor
        Me.GroupBoxFont.ForeColor = textColor
        Me.GroupBoxApply.ForeColor = textColor

    End Sub

#End Region

#Region " Load ComboBox with font styles "

    ''' <summary>
    ''' Rebuilds the style list from the styles this family supports and keeps the previous style
    ''' text if it is still offered. Otherwise it falls back to the first entry. For example, Bold,
    ''' Italic kept for a family with only Regular and Bold becomes Regular.
    ''' </summary>
    Private Sub GetFontStyles(ByVal fontName As String)

        Dim styleCounter As Integer
        Dim fontFamily As FontFamily
        Dim styleFound As Boolean

        ' Read before Items.Clear, which would otherwise lose the current style.
        Dim existingStyle As String = ComboBoxExStyles.Text

        fontFamily = New FontFamily(fontName)

        ComboBoxExStyles.Items.Clear()

        If fontFamily.IsStyleAvailable(FontStyle.Regular) Then
            ComboBoxExStyles.Items.Add(FontStyle.Regular.ToString)
        End If

        If fontFamily.IsStyleAvailable(FontStyle.Italic) Then
            ComboBoxExStyles.Items.Add(FontStyle.Italic.ToString)
        End If

        If fontFamily.IsStyleAvailable(FontStyle.Bold) Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString)
        End If

        If fontFamily.IsStyleAvailable(FontStyle.Italic) And _
          fontFamily.IsStyleAvailable(FontStyle.Bold) Then
            ' The text must match the Case "Bold, Italic" in GetFontStyleFromString exactly, or it
            ' maps to Regular.
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString + ", " + _
                                       FontStyle.Italic.ToString)
        End If

        fontFamily.Dispose()

        'Now see if 'existingStyle' is in combo
        For styleCounter = 0 To ComboBoxExStyles.Items.Count - 1
            If ComboBoxExStyles.Items.Item(styleCounter).ToString = existingStyle Then
                ComboBoxExStyles.Text = existingStyle
                styleFound = True
                Exit For
            End If
        Next styleCounter

        If Not styleFound Then
            ' A family that supports none of the four styles leaves the list empty and the old
            ' text unchanged.
            If ComboBoxExStyles.Items.Count > 0 Then
                'Regular or first style in list
                ComboBoxExStyles.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub GetFontSizes()
        'Load sizes combo
        ComboBoxExSizes.Items.Add(8)
        ComboBoxExSizes.Items.Add(9)
        ComboBoxExSizes.Items.Add(10)
        ComboBoxExSizes.Items.Add(11)
        ComboBoxExSizes.Items.Add(12)
        ComboBoxExSizes.Items.Add(13)
        ComboBoxExSizes.Items.Add(14)
        ComboBoxExSizes.Items.Add(15)
        ComboBoxExSizes.Items.Add(16)
        ComboBoxExSizes.Items.Add(18)
        ComboBoxExSizes.Items.Add(20)
        ComboBoxExSizes.Items.Add(22)
        ComboBoxExSizes.Items.Add(24)
        ComboBoxExSizes.Items.Add(26)
        ComboBoxExSizes.Items.Add(28)
        ComboBoxExSizes.Items.Add(36)
        ComboBoxExSizes.Items.Add(48)
        ComboBoxExSizes.Items.Add(72)
    End Sub

#End Region

#Region " Show sample "

    ''' <summary>
    ''' Does nothing unless FontSizeOk passes, so an invalid size leaves the previous sample
    ''' showing.
    ''' </summary>
    Private Sub ShowSample()

        If FontSizeOk() Then

            Dim fontStyle As FontStyle
            Dim fontSize As Single
            Dim fontName As String
            Dim font As Font = Nothing

            fontStyle = GetFontStyleFromString(ComboBoxExStyles.Text)
            fontSize = CSng(ComboBoxExSizes.Text)
            fontName = ComboBoxExFont.Text

            Dim previousFont As Font = m_sampleFont
            Try
                ' The Font constructor throws ArgumentException for a name it cannot resolve,
                ' which is caught below.
                font = New Font(fontName, fontSize, fontStyle)
                m_sampleFont = font
            Catch ex As ArgumentException
                'Invalid font name, use default instead
                font = FontUtilities.GetInitialDefaultFont(fontSize)
                ' Set to Nothing so that the next call does not dispose the default font.
                m_sampleFont = Nothing
            End Try

            LabelSampleText.Font = font
            ' Disposed only after the label has its new font, so the label never holds a disposed
            ' one.
            If previousFont IsNot Nothing Then previousFont.Dispose()

        End If

    End Sub

    Private Shared Function GetFontStyleFromString(ByVal styleName As String) As FontStyle
        Select Case styleName
            Case "Regular"
                Return FontStyle.Regular
            Case "Bold"
                Return FontStyle.Bold
            Case "Italic"
                Return FontStyle.Italic
            Case "Bold, Italic"
                Return FontStyle.Bold Or FontStyle.Italic
            ' Any unexpected or empty text is treated as Regular.
            Case Else
                Return FontStyle.Regular
        End Select
    End Function

#End Region

#Region " Validate settings "

    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExFont.SelectedIndexChanged

        If Not m_blockEvents Then
            GetFontStyles(ComboBoxExFont.Text)
        End If

    End Sub

    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExStyles.SelectedIndexChanged

        If Not m_blockEvents Then
            ShowSample()
        End If

    End Sub

    Private Sub ComboBoxSizes_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxExSizes.KeyPress

        ' Only digits and control keys such as Backspace get through. A decimal point cannot be
        ' typed, but IsNumeric in FontSizeOk still guards any other text.
        e.Handled = Not Char.IsNumber(e.KeyChar) AndAlso _
            Not Char.IsControl(e.KeyChar)

    End Sub

    Private Sub ComboBoxSizes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.Leave

        'Insert text into label
        If Not m_blockEvents Then
            ShowSample()
        End If

    End Sub

    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ComboBoxExSizes.SelectedIndexChanged

        If Not m_blockEvents Then
            ShowSample()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only for numeric text from 4 to 144. For 3 or 200 it warns, refocuses and
    ''' returns False. For text that isn't numeric it returns False without a warning, since the
    ''' function falls through to its default value.
    ''' </summary>
    Private Function FontSizeOk() As Boolean

        If IsNumeric(ComboBoxExSizes.Text) Then

            Dim fontSize As Single = CSng(ComboBoxExSizes.Text)

            ' Or evaluates both sides, which is harmless here because both are plain comparisons.
            If fontSize < 4 Or fontSize > 144 Then
                Utilities.ShowWarningMessage( _
                    "Font size must be between 4 and 144.")

                ComboBoxExSizes.Focus()
            Else
                Return True
            End If

        End If

    End Function

    Private Sub CheckBoxAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CheckBoxAll.CheckedChanged

        Dim i As Integer

        ' Checking All forces every listed box on and locks it. Unchecking only unlocks the boxes
        ' and leaves them checked.
        If CheckBoxAll.Checked Then
            For i = 0 To m_arrayCheckBoxes.Length - 1
                m_arrayCheckBoxes(i).Checked = True
                m_arrayCheckBoxes(i).Enabled = False
            Next
        Else
            For i = 0 To m_arrayCheckBoxes.Length - 1
                m_arrayCheckBoxes(i).Enabled = True
            Next
        End If

    End Sub

    Private Sub CheckBoxUnderline_CheckedChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs)

        ShowSample()

    End Sub

#End Region

    Private Sub FormFontFormat_FormClosing(sender As Object, e As FormClosingEventArgs) _
        Handles Me.FormClosing

        ' The size is checked again on OK, because it can be typed without leaving the box. An
        ' invalid size keeps the dialog open; FontSizeOk warns for an out-of-range size and
        ' non-numeric text is warned about here.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then

            ' FontSizeOk has already warned when the text is numeric, so the inner check warns
            ' only for non-numeric text and avoids a second message.
            If Not FontSizeOk() Then
                If Not IsNumeric(ComboBoxExSizes.Text) Then
                    Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                    ComboBoxExSizes.Focus()
                End If
                'Don't close
                e.Cancel = True
            End If

        End If

    End Sub

End Class
