''' <summary>
''' Previews a chosen text color and lets the user pick which text categories it should apply to.
''' Load applies the style color, gathers the seven category check boxes into an array and sets the
''' sample label's font. The color picker then drives the sample label's color. The all box checks
''' and locks every box in that array, so Load must fill the array first.
''' </summary>
Public Class FormFontColorFormat

    Private Sub FormFontColorFormat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetStyleColors()

        ' CheckBoxAll_CheckedChanged loops over this array, so it is filled here when the form
        ' loads.
        m_arrayCheckBoxes = New System.Windows.Forms.CheckBox() { _
            Me.CheckBoxAnswerBanks, _
            Me.CheckBoxExercises, _
            Me.CheckBoxNumbering, _
            Me.CheckBoxInstructions, _
            Me.CheckBoxTextBlocks, _
            Me.CheckBoxTitles, _
            Me.CheckBoxQuotes}

        LabelSampleText.Font = FontUtilities.GetInitialDefaultFont(18.0F)
        ' Starts the picker at black, and SelectedColorChanged copies the picker's color to the
        ' sample text.
        ColorPickerButton1.SelectedColor = Color.Black
    End Sub

    Private Sub SetStyleColors()
        Dim colorStyle As Color = FontUtilities.GetTextStyleColor
        Me.ForeColor = colorStyle
        Me.GroupBoxApply.ForeColor = colorStyle
    End Sub

    Private Sub ColorPickerButton1_SelectedColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                       Handles ColorPickerButton1.SelectedColorChanged
        LabelSampleText.ForeColor = ColorPickerButton1.SelectedColor
    End Sub

    Private Sub CheckBoxAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                               Handles CheckBoxAll.CheckedChanged
        Dim iBox As Integer
        If Me.CheckBoxAll.Checked = True Then
            For iBox = 0 To Me.m_arrayCheckBoxes.Length - 1
                Me.m_arrayCheckBoxes(iBox).Checked = True
                Me.m_arrayCheckBoxes(iBox).Enabled = False
            Next
        Else
            ' Unchecking All re-enables the boxes but leaves each one checked, so the user must
            ' clear them one at a time.
            For iBox = 0 To Me.m_arrayCheckBoxes.Length - 1
                Me.m_arrayCheckBoxes(iBox).Enabled = True
            Next
        End If
    End Sub

    Private Sub CheckBoxTextBlocks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                               Handles CheckBoxTextBlocks.CheckedChanged
    End Sub


#Region "Member Fields"

    ''' <summary>
    ''' Holds the seven category check boxes and stays Nothing until Load fills it.
    ''' </summary>
    Private m_arrayCheckBoxes() As System.Windows.Forms.CheckBox

#End Region


End Class
