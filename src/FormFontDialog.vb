Imports DevComponents.DotNetBar

Public Class FormFontDialog
    ''' <summary>
    ''' Set while Load fills the combo boxes, so the change events raised by setting Text and
    ''' SelectedIndex do not rebuild styles or redraw the sample halfway through setup.
    ''' </summary>
    Private m_blockOnFormLoad As Boolean
    Private m_sampleFont As Font

    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            _myFont = value
        End Set
    End Property
    Private _myFont As Font
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property
    Private _myColor As Color

    Public Property HideColorOption() As Boolean
        Get
            Return _hideColorOption
        End Get
        Set(ByVal value As Boolean)
            _hideColorOption = value
        End Set
    End Property
    Private _hideColorOption As Boolean

    Public Sub New()
        InitializeComponent()

        ' Uses the workspace font so the dialog's own text matches the main window.
        Me.Font = My.Forms.FormWorkspace.Font
    End Sub

    Private Sub FormFontFormat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_blockOnFormLoad = True

        If HideColorOption Then
            LabelXColor.Visible = False
            ColorPickerButton1.Visible = False
        End If

        ' With no font passed in, the dialog starts from the default font at size 10.
        If MyFont Is Nothing Then
            MyFont = FontUtilities.GetInitialDefaultFont(10)
        End If

        Dim fontName As String = MyFont.FontFamily.Name

        ComboBoxExFont.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxExFont.DrawMode = DrawMode.OwnerDrawVariable
        ComboBoxExFont.LoadFonts()
        ComboBoxExFont.DropDownWidth = 368
        'need to pick one that was selected
        ComboBoxExFont.Text = fontName

        'load styles
        GetFontStyles(fontName)
        ' Enum ToString gives the same names GetFontStyles adds, e.g. Bold Or Italic becomes
        ' "Bold, Italic".
        ComboBoxExStyles.Text = MyFont.Style.ToString

        'Get sizes
        GetFontSizes()
        ' CInt rounds half to even, so a 10.5 pt font shows as 10 and 11.5 shows as 12.
        ComboBoxExSizes.Text = CStr(CInt(MyFont.Size))

        ' An ArgumentException from the picker is ignored so the dialog still opens.
        Try
            ColorPickerButton1.SelectedColor = MyColor
        Catch ex As ArgumentException
        End Try

        ShowSample()

        'Set style colors, fore color of form, colors of other controls
        SetStyleColors()

        ' From here on, user changes in the combo boxes update the sample.
        m_blockOnFormLoad = False
    End Sub

    ''' <summary>
    '''   Sets the fore color of the form, colors of certain controls from
    '''   the style colors 
    ''' </summary>
    Private Sub SetStyleColors()
        Dim foreColor As Color = FontUtilities.GetTextStyleColor()

        Me.ForeColor = foreColor
        Me.GroupBoxFont.ForeColor = foreColor
    End Sub


    Private Sub FormFontFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK Then
            ' FontSizeOk warns for an out-of-range size and non-numeric text is warned about here;
            ' cancelling keeps the dialog open on an invalid size.
            If Not FontSizeOk() Then
                'show a warning
                If Not IsNumeric(ComboBoxExSizes.Text) Then
                    Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                    ComboBoxExSizes.Focus()
                End If
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub GetFontStyles(ByVal fontName As String)
        'adds the styles to the combobox

        Dim comboStyleName As String
        Dim font As System.Drawing.FontFamily
        ' Read before Clear so the previous style can be kept if the new font offers it.
        Dim currentComboStyleName As String = ComboBoxExStyles.Text
        Dim bFound As Boolean

        ' A name that is not an installed family throws ArgumentException here.
        font = New System.Drawing.FontFamily(fontName)

        ComboBoxExStyles.Items.Clear()

        If font.IsStyleAvailable(FontStyle.Regular) Then
            ComboBoxExStyles.Items.Add(FontStyle.Regular.ToString)
        End If

        If font.IsStyleAvailable(FontStyle.Italic) Then
            ComboBoxExStyles.Items.Add(FontStyle.Italic.ToString)
        End If

        If font.IsStyleAvailable(FontStyle.Bold) Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString)
        End If

        ' "Bold, Italic" is offered only when the font has both Bold and Italic.
        If font.IsStyleAvailable(FontStyle.Italic) And font.IsStyleAvailable(FontStyle.Bold) Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString & ", " & FontStyle.Italic.ToString)
        End If

        font.Dispose()

        'keep the style names the same if possible.
        For i As Integer = 0 To ComboBoxExStyles.Items.Count - 1
            comboStyleName = ComboBoxExStyles.Items(i).ToString
            If comboStyleName = currentComboStyleName Then
                ComboBoxExStyles.Text = currentComboStyleName
                bFound = True
                Exit For
            End If
        Next i

        'otherwise set it to regular
        If Not bFound Then
            ' Index 0 is Regular when the font has it, otherwise the first style it does have.
            If ComboBoxExStyles.Items.Count > 0 Then
                ComboBoxExStyles.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends without clearing; Load is the only caller, so the list is built once.
    ''' </summary>
    Private Sub GetFontSizes()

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

    Private Sub ShowSample()
        Dim f As Font, fontName As String
        Dim fSize As Single, fStyle As FontStyle

        ' An invalid size leaves the sample and MyFont unchanged.
        If FontSizeOk() Then
            fStyle = GetFontStyleFromString(ComboBoxExStyles.Text)
            fSize = CSng(ComboBoxExSizes.Text)
            fontName = ComboBoxExFont.Text

            f = Nothing

            'This whole Try block should not be needed as the combobox style
            'only allows styles which are available for the font.  This should
            'prevent Nothing from being returned.
            'However, this is still a bug in the framework, because we have
            'noted that for some fonts, a Paste command behaves differently
            'than the context menu when selecting bold, particularly for
            'the Broadway font.
            'And if a different version of .Net is used (not 2.0) this may change.
            Dim previousFont As Font = m_sampleFont
            Try
                f = New Font(fontName, fSize, fStyle)
                m_sampleFont = f
            Catch ex As ArgumentException
                'just set to a default font of the same size.
                f = FontUtilities.GetInitialDefaultFont(fSize)
                m_sampleFont = Nothing
            End Try

            LabelSampleText.Font = f
            ' MyFont follows every valid preview, so it already holds the last sample font before
            ' OK or Cancel.
            Me.MyFont = f
            If previousFont IsNot Nothing Then previousFont.Dispose()
            'set the color of the string
            LabelSampleText.ForeColor = Me.MyColor
        End If
    End Sub

    ''' <summary>
    ''' Any unrecognised name falls back to Regular.
    ''' </summary>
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
        End Select

        Return FontStyle.Regular
    End Function

    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExFont.SelectedIndexChanged
        ' Only the style list is rebuilt here; ShowSample is not called directly.
        If Not m_blockOnFormLoad Then
            'you are changing the font
            GetFontStyles(ComboBoxExFont.Text)
        End If
    End Sub

    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExStyles.SelectedIndexChanged
        If Not m_blockOnFormLoad Then
            ShowSample()
        End If
    End Sub

    ''' <summary>
    ''' No decimal point is accepted, so typed sizes are whole numbers; pasted text is still checked
    ''' by FontSizeOk.
    ''' </summary>
    Private Sub ComboBoxSizes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxExSizes.KeyPress
        'you can type in the box
        'only allow numbers to be typed in the box

        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            'allows backspace
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub ComboBoxSizes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.Leave
        If Not m_blockOnFormLoad Then
            ShowSample()
        End If
    End Sub

    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.SelectedIndexChanged
        If Not m_blockOnFormLoad Then
            ShowSample()
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric text returns False without a warning; 3 or 145 warns and refocuses, while 4 and
    ''' 144 pass.
    ''' </summary>
    Private Function FontSizeOk() As Boolean
        If IsNumeric(ComboBoxExSizes.Text) Then
            Dim fSize As Single = CSng(ComboBoxExSizes.Text)

            'validate the size

            If fSize < 4 Or fSize > 144 Then
                Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                ComboBoxExSizes.Focus()
            Else
                Return True
            End If
        End If
    End Function

    Private Sub ColorPickerButton_SelectedColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        ' An empty colour is ignored, so MyColor keeps its last value.
        If Not ColorPickerButton1.SelectedColor.IsEmpty Then
            Me.MyColor = ColorPickerButton1.SelectedColor
            LabelSampleText.ForeColor = ColorPickerButton1.SelectedColor
        End If
    End Sub
End Class
