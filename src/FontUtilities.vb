' Chooses and stores fonts so the interface only asks for families and styles that are installed.
' Each pick first checks that a family name is installed and offers regular, bold, italic and
' bold-italic, then builds the requested font or falls back to a settings default, an ordered list
' of common sans-serif families or the generic sans-serif family. GetStringFromFont and
' GetFontFromString turn a font into "name|size|Bold|Italic" text with an invariant-culture size
' and back again. The module fields are set up when the module first initializes, which creates a
' default font and a hidden text box used only for measuring.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports System.Globalization


Friend Module FontUtilities
    ''' <summary>
    ''' Built through the fallback list when the module initializes, so the first use of the module
    ''' can show the missing-font warning box.
    ''' </summary>
    Private MyDefaultFont As Font = GetFullStyleSansSerifFont(12)
    Private MyTextBox As New TextBox
    ''' <summary>
    ''' The text box is never shown; it exists only to supply a Graphics whose resolution
    ''' GetFontHeight measures against.
    ''' </summary>
    Private MyGraphics As Graphics = MyTextBox.CreateGraphics
    ''' <summary>
    ''' Returns the font's line spacing in pixels for that Graphics, rounded by CInt, so 14.5
    ''' becomes 14 and 15.5 becomes 16; returns 0 when GetHeight raises ArgumentException.
    ''' </summary>
    Friend Function GetFontHeight(ByVal font As System.Drawing.Font) As Integer
        Try
            Return CInt(font.GetHeight(MyGraphics))
        Catch argEx As ArgumentException
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The requested name is used only when it is installed and has all four styles; otherwise size
    ''' and style are kept and the DefaultInterfaceFont name from settings is used, which is not
    ''' itself checked here.
    ''' </summary>
    Friend Function GetSafeInterfaceFont(ByVal name As String, ByVal size As Single, ByVal style As FontStyle) As Font
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size, style)
        Else
            Return New Font(FormWorkspace.AppSettings.DefaultInterfaceFont, size, style)
        End If
    End Function
    ''' <summary>
    ''' Same rule as GetSafeInterfaceFont, but it falls back to the DefaultWorksheetFont setting.
    ''' </summary>
    Friend Function GetSafeWorksheetFont(ByVal name As String, ByVal size As Single, ByVal style As FontStyle) As Font
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size, style)
        Else
            Return New Font(FormWorkspace.AppSettings.DefaultWorksheetFont, size, style)
        End If
    End Function
    ''' <summary>
    ''' Tries seven families in a fixed order and returns the first that is installed with all four
    ''' styles, always in Regular style; if none qualifies, it warns and then takes the first
    ''' full-style family in FontFamily.Families order, returning Nothing only when no installed
    ''' family qualifies.
    ''' </summary>
    Friend Function GetFullStyleSansSerifFont(ByVal size As Single) As Font
        Dim fontFamilyName As String = "Arial"
        If FontNameExists(fontFamilyName) AndAlso IsFontFullStyle(fontFamilyName) Then
            Return New Font(fontFamilyName, size)
        End If
        fontFamilyName = "Microsoft Sans Serif"
        If FontNameExists(fontFamilyName) AndAlso IsFontFullStyle(fontFamilyName) Then
            Return New Font(fontFamilyName, size)
        End If
        fontFamilyName = "Verdana"
        If FontNameExists(fontFamilyName) AndAlso IsFontFullStyle(fontFamilyName) Then
            Return New Font(fontFamilyName, size)
        End If
        fontFamilyName = "Tahoma"
        If FontNameExists(fontFamilyName) AndAlso IsFontFullStyle(fontFamilyName) Then
            Return New Font(fontFamilyName, size)
        End If
        fontFamilyName = "Lucida Sans"
        If FontNameExists(fontFamilyName) AndAlso IsFontFullStyle(fontFamilyName) Then
            Return New Font(fontFamilyName, size)
        End If
        fontFamilyName = "Futura"
        If FontNameExists(fontFamilyName) AndAlso IsFontFullStyle(fontFamilyName) Then
            Return New Font(fontFamilyName, size)
        End If
        fontFamilyName = "Trebuchet MS"
        If FontNameExists(fontFamilyName) AndAlso IsFontFullStyle(fontFamilyName) Then
            Return New Font(fontFamilyName, size)
        End If
        ' Reached on every call where none of the seven families qualify, including the call made
        ' during module initialization.
        MessageBox.Show(My.Resources.MessageNoCommonSansSerifFont, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        For Each family As FontFamily In FontFamily.Families
            If IsFontFullStyle(family.Name) Then
                Return New Font(family.Name, size)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Installed full-style names get the exact style, installed partial-style names go through
    ''' GetFontWithSafeStyle, and a missing name or an ArgumentException drops the style and returns
    ''' a Regular font from the fallback list.
    ''' </summary>
    Friend Function GetSafeFont(ByVal name As String, ByVal size As Single, ByVal style As FontStyle) As Font
        Try
            If FontNameExists(name) Then
                If IsFontFullStyle(name) Then
                    Return New Font(name, size, style)
                Else
                    Return GetFontWithSafeStyle(name, size, style)
                End If
            Else
                Return GetFullStyleSansSerifFont(size)
            End If
        Catch argExp As ArgumentException
            Return GetFullStyleSansSerifFont(size)
        End Try
    End Function

    ''' <summary>
    ''' Enumerates every installed family on each call, so every check that uses this rescans the
    ''' whole font list.
    ''' </summary>
    Friend Function FontNameExists(ByVal fontName As String) As Boolean
        Dim exists As Boolean
        For Each family As FontFamily In FontFamily.Families
            If family.Name = fontName Then
                exists = True
                Exit For
            End If
        Next
        Return exists
    End Function
    ''' <summary>
    ''' True only when all four style combinations are available; the FontFamily constructor raises
    ''' ArgumentException for an unknown name, which is why callers test FontNameExists first.
    ''' </summary>
    Friend Function IsFontFullStyle(ByVal fontName As String) As Boolean
        Dim full As Boolean
        Dim bold As Boolean
        Dim italic As Boolean
        Dim boldItalic As Boolean
        Dim tempFamily As FontFamily = New FontFamily(fontName)
        Dim regular As Boolean
        If tempFamily.IsStyleAvailable(FontStyle.Regular) Then
            regular = True
        End If
        If tempFamily.IsStyleAvailable(FontStyle.Bold) Then
            bold = True
        End If
        If tempFamily.IsStyleAvailable(FontStyle.Italic) Then
            italic = True
        End If
        If tempFamily.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) Then
            boldItalic = True
        End If
        If regular And bold And italic And boldItalic Then
            full = True
        End If
        ' The temporary family is released before returning because only its style answers are
        ' needed.
        tempFamily.Dispose()
        Return full
    End Function
    ''' <summary>
    ''' Arial at 10.5 bold italic gives "Arial|10.5|Bold|Italic", and Nothing gives an empty string;
    ''' underline and strikeout are not recorded.
    ''' </summary>
    Friend Function GetStringFromFont(ByVal objFont As Font) As String
        Dim strFont As String = String.Empty
        If objFont IsNot Nothing Then
            strFont = objFont.Name.ToString
            strFont &= "|" & objFont.Size.ToString(CultureInfo.InvariantCulture)
            If objFont.Bold = True Then
                strFont &= "|Bold"
            End If
            If objFont.Italic = True Then
                strFont &= "|Italic"
            End If
        End If
        Return strFont
    End Function
    Friend Function GetFontFromString(ByVal strFont As String) As System.Drawing.Font
        ' Expects a non-Nothing string, since Trim on Nothing throws; empty or whitespace text
        ' yields a 10-point generic sans-serif font.
        If strFont.Trim = String.Empty Then
            Return GetGenericFont(10)
        End If
        Dim strFontName As String = String.Empty
        Dim intFontSize As Single = 0
        Dim parts As String()
        parts = strFont.Split("|"c)
        strFontName = parts(0)
        If strFontName = String.Empty Then strFontName = System.Drawing.FontFamily.GenericSansSerif.Name
        ' A missing size field or text that is not an invariant-culture number falls back to 12,
        ' so "Arial|abc" becomes Arial 12.
        If parts.Length < 2 OrElse Single.TryParse(parts(1), NumberStyles.Float, CultureInfo.InvariantCulture, intFontSize) = False Then
            intFontSize = 12
        End If
        ' Sizes below 3 become 9, not 3, and sizes above 145 are capped, so "Arial|2" gives 9 and
        ' "Arial|200" gives 145.
        If intFontSize < 3 Then intFontSize = 9
        If intFontSize > 145 Then intFontSize = 145
        Dim style As FontStyle
        ' Fields 2 and 3 each add Bold or Italic, and any other text is ignored;
        ' "Arial|12|Bold|Italic" builds Bold and then Bold plus Italic.
        If parts.Length > 2 Then
            If parts(2) = "Bold" Then
                style = FontStyle.Bold
            End If
            If parts(2) = "Italic" Then
                style = FontStyle.Italic
            End If
        End If
        If parts.Length > 3 Then
            If parts(3) = "Bold" Then
                style = style + FontStyle.Bold
            End If
            If parts(3) = "Italic" Then
                style = style + FontStyle.Italic
            End If
        End If
        Dim safeFont As Font
        ' An uninstalled name makes the FontFamily constructor inside GetFontWithSafeStyle raise
        ' ArgumentException, and the catch then returns a 12-point generic font, ignoring the
        ' parsed size.
        Try
            safeFont = GetFontWithSafeStyle(strFontName, intFontSize, style)
            Return safeFont
        Catch argExp As ArgumentException
            ' The font style does not exist in the specified font family, so return a known safe font
            safeFont = GetGenericFont(12)
            Return safeFont
        End Try
    End Function

    ''' <summary>
    ''' A style the family lacks is replaced by the first available of Regular, Bold, Italic and
    ''' bold-italic; if none is available, safeStyle keeps its default, Regular. An unknown name
    ''' raises ArgumentException, which is left for callers to catch.
    ''' </summary>
    Friend Function GetFontWithSafeStyle(ByVal fontName As String, ByVal size As Single, ByVal style As FontStyle) As System.Drawing.Font
        ' If the desired style is not present in the named font, then 
        ' return a safe style
        Dim family As FontFamily
        Dim desiredFont As Font = Nothing
        family = New FontFamily(fontName)
        Dim safeStyle As FontStyle
        Dim found As Boolean
        If family.IsStyleAvailable(style) Then
            safeStyle = style
        Else
            ' Try regular first
            If family.IsStyleAvailable(FontStyle.Regular) Then
                safeStyle = FontStyle.Regular
                found = True
            End If
            ' Try bold second
            If found = False Then
                If family.IsStyleAvailable(FontStyle.Bold) Then
                    safeStyle = FontStyle.Bold
                    found = True
                End If
            End If
            ' Try italic third
            If found = False Then
                If family.IsStyleAvailable(FontStyle.Italic) Then
                    safeStyle = FontStyle.Italic
                    found = True
                End If
            End If
            ' Try boldItalic fourth
            If found = False Then
                If family.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) Then
                    safeStyle = FontStyle.Bold Or FontStyle.Italic
                End If
            End If
        End If
        ' The family is released before the Font is built, because the Font is created from the
        ' name again rather than from this object.
        family.Dispose()
        desiredFont = New Font(fontName, size, safeStyle)
        Return desiredFont
    End Function
    ''' <summary>
    ''' Returns Nothing when the Font constructor rejects the size, such as zero or a negative
    ''' value, so callers must handle Nothing.
    ''' </summary>
    Friend Function GetGenericFont(ByVal size As Single) As System.Drawing.Font
        Try
            Dim desiredFont As New Font(FontFamily.GenericSansSerif, size, FontStyle.Regular)
            Return desiredFont
        Catch argEx As ArgumentException
            ' The size assigned is not accepted by the font
            Return Nothing
        End Try
    End Function

#Region "GUI Font styles"

    ''' <summary>
    ''' Takes the default check box text colour from the global renderer's Office 2007 colour table;
    ''' CType throws InvalidCastException if the global renderer is some other type.
    ''' </summary>
    Friend Function GetTextStyleColor() As System.Drawing.Color
        Dim colorTable As Office2007ColorTable = CType(GlobalManager.Renderer, Office2007Renderer).ColorTable
        Return colorTable.CheckBoxItem.Default.Text
    End Function
#End Region

#Region "Application Font"

    ''' <summary>
    ''' Copies the name and style of the module's default font at a new size; if that size is
    ''' rejected, it uses the fallback list instead.
    ''' </summary>
    Friend Function GetInitialDefaultFont(ByVal size As Single) As Font
        Try
            Dim desiredFont As New Font(MyDefaultFont.Name, size, MyDefaultFont.Style)
            Return desiredFont
        Catch argEx As ArgumentException
            ' The size assigned is not accepted by the font
            Return GetFullStyleSansSerifFont(size)
        End Try
    End Function

#End Region


End Module
