' A dialog that edits either a document header or a document footer with one shared set of
' controls, and which of the two it edits is decided by the form's Text, set to "Header" or
' "Footer" by LoadHeaderProperties or LoadFooterProperties. Loading copies a properties object
' into the controls through UpdateControls while m_BlockEvents suppresses the change handlers, and
' ShowSample then previews the chosen font, style, size and color on LabelSampleText. OK and Make
' Default write the controls back into the held object in place, taking the font and text color
' from the sample label rather than from the combo boxes. Defaults live in
' FormWorkspace.AppSettings and are exchanged only as clones, so the dialog and the stored default
' never share one object.
Imports System.ComponentModel

Public Class FormDocumentHeaderFooter

    ''' <summary>
    ''' Raised only while UpdateControls fills the controls, so the font, style and size handlers
    ''' skip GetFontStyles and ShowSample and the sample is drawn once at the end; CheckBoxVisible's
    ''' handler ignores it.
    ''' </summary>
    Dim m_BlockEvents As Boolean

    ''' <summary>
    ''' Only the field matching the form's Text is used in a given instance; the other stays Nothing
    ''' unless a caller sets it.
    ''' </summary>
    Private _headerProperties As DocumentHeaderProperties
    Private _footerProperties As DocumentFooterProperties

    Public Property HeaderProperties() As DocumentHeaderProperties
        Get
            Return _headerProperties
        End Get
        Set(ByVal Value As DocumentHeaderProperties)
            _headerProperties = Value
        End Set
    End Property

    Public Property FooterProperties() As DocumentFooterProperties
        Get
            Return _footerProperties
        End Get
        Set(ByVal Value As DocumentFooterProperties)
            _footerProperties = Value
        End Set
    End Property

    ''' <summary>
    ''' Sizes are listed before any properties load, and enabling follows the checkbox's initial
    ''' state until a load changes it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = FormWorkspace.Font
        MySuperTooltip1.DefaultFont = SystemFonts.MessageBoxFont
        ComboBoxExFont.LoadFonts()
        ComboBoxExFont.DropDownWidth = 368
        GetFontSizes()
        EnableDisableControls()
        SetStyleColors()

    End Sub

    ''' <summary>
    ''' Any Text other than "Header" opens the footer topic.
    ''' </summary>
    Private Sub FormDocumentHeaderFooter_HelpButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.HelpButtonClicked
        If Me.Text = "Header" Then
            Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "Add_a_Header.htm")
        Else
            Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "Add_a_Footer.htm")
        End If
    End Sub

    Private Sub SetStyleColors()
        Dim color As Color = FontUtilities.GetTextStyleColor()
        Me.ForeColor = color
        GroupText.ForeColor = color
        GroupBoxFont.ForeColor = color
        GroupLine.ForeColor = color
    End Sub

    ''' <summary>
    ''' Writes the control values into the object held by this form; any Text other than "Header"
    ''' goes to the footer path, which does nothing if no footer was loaded.
    ''' </summary>
    Private Sub ButtonOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        If Me.Text = "Header" Then
            UpdateHeaderProperties()
        Else
            UpdateFooterProperties()
        End If
    End Sub

    ''' <summary>
    ''' Commits the controls first, then stores a clone so later edits to the loaded object leave
    ''' the default unchanged; unlike OK, Text must be exactly "Footer" for the second branch.
    ''' </summary>
    Private Sub ButtonMakeDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonMakeDefault.Click
        If Me.Text = "Header" Then
            UpdateHeaderProperties()
            FormWorkspace.AppSettings.DefaultDocumentHeaderProperties = CType(HeaderProperties.Clone, DocumentHeaderProperties)
        ElseIf Me.Text = "Footer" Then
            UpdateFooterProperties()
            FormWorkspace.AppSettings.DefaultDocumentFooterProperties = CType(FooterProperties.Clone, DocumentFooterProperties)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the held field with a clone of the default, so the object passed to Load*Properties
    ''' is no longer the one edited; callers must read HeaderProperties or FooterProperties
    ''' afterwards to get the result.
    ''' </summary>
    Private Sub ButtonLoadDefaultClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoadDefault.Click
        If Me.Text = "Header" Then
            _headerProperties = CType(FormWorkspace.AppSettings.DefaultDocumentHeaderProperties.Clone, DocumentHeaderProperties)
            UpdateControls(_headerProperties)
        Else
            _footerProperties = CType(FormWorkspace.AppSettings.DefaultDocumentFooterProperties.Clone, DocumentFooterProperties)
            UpdateControls(_footerProperties)
        End If
    End Sub

    ''' <summary>
    ''' The object is kept by reference and edited in place by UpdateHeaderProperties, with no copy
    ''' taken.
    ''' </summary>
    Public Sub LoadHeaderProperties(ByVal properties As DocumentHeaderProperties)
        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If
        _headerProperties = properties
        Me.Text = "Header"
        UpdateControls(_headerProperties)
    End Sub

    Public Sub LoadFooterProperties(ByVal properties As DocumentFooterProperties)
        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If
        _footerProperties = properties
        Me.Text = "Footer"
        UpdateControls(_footerProperties)
    End Sub

    ''' <summary>
    ''' Any StartPage other than 1 selects the second option, so a stored 3 shows as option 2 and is
    ''' saved back as 2.
    ''' </summary>
    Public Sub UpdateControls(ByVal properties As DocumentHeaderProperties)
        m_BlockEvents = True
        CheckBoxVisible.Checked = properties.Visible
        If properties.StartPage = 1 Then
            RadioButtonStartPage1.Checked = True
        Else
            RadioButtonStartPage2.Checked = True
        End If
        ' NumericUpDown.Value throws ArgumentOutOfRangeException for values outside the control's
        ' Minimum and Maximum.
        NumericUpDownPadding.Value = properties.Padding

        TextBoxLeft.Text = properties.Fields.Field1
        TextBoxCenter.Text = properties.Fields.Field2
        TextBoxRight.Text = properties.Fields.Field3

        Me.ComboBoxExFont.Text = properties.Fields.MyFont.Name
        ' The style list must be rebuilt for the loaded family before the style text is set,
        ' otherwise the old family's list would still be shown; FontStyle.ToString gives "Bold,
        ' Italic" for Bold Or Italic, matching the list entry.
        Me.GetFontStyles(properties.Fields.MyFont.Name)
        Me.ComboBoxExStyles.Text = properties.Fields.MyFont.Style.ToString
        Me.ComboBoxExSizes.Text = CStr(properties.Fields.MyFont.Size)
        CheckBoxLineVisible.Checked = properties.Line.Visible
        NumericUpDownLineWidth.Value = properties.Line.LineWidth

        NumericUpDownLinePadding.Value = properties.Line.LinePadding

        ' An ArgumentException from either color assignment is ignored and loading continues; if
        ' the first one throws, the line color is not assigned.
        Try
            ColorPickerButton1.SelectedColor = properties.Fields.MyColor
            ColorPickerButton2.SelectedColor = properties.Line.MyColor
        Catch ex As ArgumentException
        End Try

        ' The sample is drawn once from the fully loaded controls, then the handlers are
        ' unblocked.
        ShowSample()
        m_BlockEvents = False
    End Sub

    ''' <summary>
    ''' Mirrors the header overload line for line, so a new field needs adding to both.
    ''' </summary>
    Public Sub UpdateControls(ByVal properties As DocumentFooterProperties)
        m_BlockEvents = True
        CheckBoxVisible.Checked = properties.Visible
        If properties.StartPage = 1 Then
            RadioButtonStartPage1.Checked = True
        Else
            RadioButtonStartPage2.Checked = True
        End If
        NumericUpDownPadding.Value = properties.Padding

        TextBoxLeft.Text = properties.Fields.Field1
        TextBoxCenter.Text = properties.Fields.Field2
        TextBoxRight.Text = properties.Fields.Field3

        Me.ComboBoxExFont.Text = properties.Fields.MyFont.Name
        Me.GetFontStyles(properties.Fields.MyFont.Name)
        Me.ComboBoxExStyles.Text = properties.Fields.MyFont.Style.ToString
        Me.ComboBoxExSizes.Text = CStr(properties.Fields.MyFont.Size)
        CheckBoxLineVisible.Checked = properties.Line.Visible
        NumericUpDownLineWidth.Value = properties.Line.LineWidth

        NumericUpDownLinePadding.Value = properties.Line.LinePadding

        Try
            ColorPickerButton1.SelectedColor = properties.Fields.MyColor
            ColorPickerButton2.SelectedColor = properties.Line.MyColor
        Catch ex As ArgumentException
        End Try

        ShowSample()
        m_BlockEvents = False
    End Sub

    Private Sub CheckBoxVisibleCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVisible.CheckedChanged
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Only the form's direct children are walked; controls inside a group follow their container's
    ''' Enabled state.
    ''' </summary>
    Private Sub EnableDisableControls()
        If Me.CheckBoxVisible.Checked Then
            For Each c As Control In Me.Controls
                c.Enabled = True
            Next
        Else
            ' Everything is disabled, then the checkbox and OK and Cancel are re-enabled so the
            ' user can switch visibility back on or close the dialog.
            For Each c As Control In Me.Controls
                c.Enabled = False
            Next
            CheckBoxVisible.Enabled = True
            ButtonOK.Enabled = True
            ButtonCancel.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no header is loaded; otherwise overwrites every edited member of the held
    ''' object.
    ''' </summary>
    Public Sub UpdateHeaderProperties()
        If HeaderProperties Is Nothing Then Exit Sub
        HeaderProperties.Visible = Me.CheckBoxVisible.Checked
        If Me.RadioButtonStartPage1.Checked Then
            HeaderProperties.StartPage = 1
        Else
            HeaderProperties.StartPage = 2
        End If
        HeaderProperties.Padding = CInt(Me.NumericUpDownPadding.Value)

        HeaderProperties.Fields.Field1 = Me.TextBoxLeft.Text
        HeaderProperties.Fields.Field2 = Me.TextBoxCenter.Text
        HeaderProperties.Fields.Field3 = Me.TextBoxRight.Text
        'UpdateFont
        HeaderProperties.Fields.MyFont = Me.LabelSampleText.Font
        HeaderProperties.Fields.MyColor = Me.LabelSampleText.ForeColor

        'line
        HeaderProperties.Line.Visible = Me.CheckBoxLineVisible.Checked
        HeaderProperties.Line.LineWidth = CInt(Me.NumericUpDownLineWidth.Value)
        HeaderProperties.Line.LinePadding = CInt(Me.NumericUpDownLinePadding.Value)
        ' The line color is read from its picker directly, since no sample shows it.
        HeaderProperties.Line.MyColor = Me.ColorPickerButton2.SelectedColor
    End Sub

    Public Sub UpdateFooterProperties()
        If FooterProperties Is Nothing Then Exit Sub
        FooterProperties.Visible = Me.CheckBoxVisible.Checked
        If Me.RadioButtonStartPage1.Checked Then
            FooterProperties.StartPage = 1
        Else
            FooterProperties.StartPage = 2
        End If
        FooterProperties.Padding = CInt(Me.NumericUpDownPadding.Value)

        FooterProperties.Fields.Field1 = Me.TextBoxLeft.Text
        FooterProperties.Fields.Field2 = Me.TextBoxCenter.Text
        FooterProperties.Fields.Field3 = Me.TextBoxRight.Text
        'UpdateFont
        FooterProperties.Fields.MyFont = Me.LabelSampleText.Font
        FooterProperties.Fields.MyColor = Me.LabelSampleText.ForeColor

        'line
        FooterProperties.Line.Visible = Me.CheckBoxLineVisible.Checked
        FooterProperties.Line.LineWidth = CInt(Me.NumericUpDownLineWidth.Value)
        FooterProperties.Line.LinePadding = CInt(Me.NumericUpDownLinePadding.Value)
        FooterProperties.Line.MyColor = Me.ColorPickerButton2.SelectedColor
    End Sub

    ''' <summary>
    ''' Rebuilds the style list for the named family in the order Regular, Italic, Bold, Bold
    ''' Italic, then keeps the previous style if the new family offers it, else picks the first
    ''' entry.
    ''' </summary>
    Private Sub GetFontStyles(ByVal fontName As String)
        ' Store the current style to re-select if possible
        Dim currentText As String = ComboBoxExStyles.Text
        Dim i As Integer
        Dim reselected As Boolean

        ' Display the font styles
        Dim family As New FontFamily(fontName)
        ComboBoxExStyles.Items.Clear()

        ' Add the available styles
        If family.IsStyleAvailable(FontStyle.Regular) Then
            ComboBoxExStyles.Items.Add(FontStyle.Regular.ToString)
        End If
        If family.IsStyleAvailable(FontStyle.Italic) Then
            ComboBoxExStyles.Items.Add(FontStyle.Italic.ToString)
        End If
        If family.IsStyleAvailable(FontStyle.Bold) Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString)
        End If
        ' The combined entry is added only when Bold and Italic are each available.
        If family.IsStyleAvailable(FontStyle.Italic) And family.IsStyleAvailable(FontStyle.Bold) Then
            ComboBoxExStyles.Items.Add(FontStyle.Bold.ToString + ", " + FontStyle.Italic.ToString)
        End If
        family.Dispose()

        ' Try to re-select the current item
        For i = 0 To ComboBoxExStyles.Items.Count - 1
            If ComboBoxExStyles.Items(i).ToString = currentText Then
                ComboBoxExStyles.Text = currentText
                reselected = True
                Exit For
            End If
        Next i

        ' Setting SelectedIndex raises the style combo's SelectedIndexChanged, which redraws the
        ' sample unless events are blocked.
        If Not (reselected) Then
            ' The style was not found; select the first style
            If ComboBoxExStyles.Items.Count > 0 Then ComboBoxExStyles.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Preset sizes only; typed sizes are also accepted when FontSizeOk finds them between 4 and
    ''' 144.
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

    ''' <summary>
    ''' Draws nothing when the size text fails FontSizeOk, leaving the label's previous font and
    ''' color.
    ''' </summary>
    Private Sub ShowSample()
        If FontSizeOk() Then
            Dim style As FontStyle = GetFontStyleFromString(ComboBoxExStyles.Text)
            ' The string to Single conversion follows the current culture's number format.
            Dim fontSize As Single = CType(ComboBoxExSizes.Text, System.Single)
            Dim fontName As String = ComboBoxExFont.Text

            Dim userFont As Font = Nothing
            Try
                userFont = New Font(fontName, fontSize, style)
            Catch ex As ArgumentException
                userFont = FontUtilities.GetInitialDefaultFont(fontSize)
            End Try
            LabelSampleText.Font = userFont
            LabelSampleText.ForeColor = ColorPickerButton1.SelectedColor
        End If
    End Sub

    ''' <summary>
    ''' Unrecognised text, including an empty style box, maps to Regular.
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
            Case Else
                Return FontStyle.Regular
        End Select
    End Function

    ''' <summary>
    ''' Refreshes the sample only indirectly, through the style combo's change event raised when
    ''' GetFontStyles alters its selection.
    ''' </summary>
    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExFont.SelectedIndexChanged
        If Not m_BlockEvents Then GetFontStyles(ComboBoxExFont.Text)
    End Sub

    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExStyles.SelectedIndexChanged
        If Not m_BlockEvents Then ShowSample()
    End Sub

    ''' <summary>
    ''' Lets through digits and control keys such as Backspace and rejects everything else, so a
    ''' decimal point cannot be typed and fractional sizes arrive only from loaded properties.
    ''' </summary>
    Private Sub ComboBoxSizes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxExSizes.KeyPress
        Const handledTrue As Boolean = True
        Const handledFalse As Boolean = False

        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = handledFalse
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = handledFalse
        Else
            e.Handled = handledTrue
        End If
    End Sub

    ''' <summary>
    ''' Typing a size raises no SelectedIndexChanged, so the typed value is checked and previewed
    ''' when focus leaves.
    ''' </summary>
    Private Sub ComboBoxSizes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.Leave
        If Not m_BlockEvents Then ShowSample()
    End Sub

    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExSizes.SelectedIndexChanged
        If Not m_BlockEvents Then ShowSample()
    End Sub

    ''' <summary>
    ''' Returns True only for numeric text from 4 to 144 inclusive; "3" warns and refocuses the box,
    ''' "144" passes, and non-numeric or empty text returns the default False without a message.
    ''' </summary>
    Private Function FontSizeOk() As Boolean
        If IsNumeric(ComboBoxExSizes.Text) Then
            Dim size As Single = CType(ComboBoxExSizes.Text, System.Single)
            If size < 4 Or size > 144 Then
                Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
                ComboBoxExSizes.Focus()
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Updates the label color directly without rebuilding the font; an empty color is skipped, so
    ''' the label keeps its previous color, which is what gets saved as the text color.
    ''' </summary>
    Private Sub ColorPickerButtonFont_SelectedColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        If Not ColorPickerButton1.SelectedColor.IsEmpty Then
            LabelSampleText.ForeColor = ColorPickerButton1.SelectedColor
        End If
    End Sub
End Class
