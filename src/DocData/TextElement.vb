' Holds two near-identical card layout elements, a free text block and a title, each with its own
' text, font, colours, alignment, border and padding. Values arrive from property-grid rows, the
' text and font dialogs, document-wide format changes or XML reading, and every path goes through
' the public property setters. AddToDisplayColumn turns the current values into a DisplayElement
' of one-line rows and adds its height to the column. The write and read methods handle the
' General properties, then Border, then Padding, in the same order both ways. The two classes
' differ only in text limit, default font size, border width, names and which ApplyFormatChange
' flag they honour.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.Dialogs
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Xml
Imports ZallaLor.MathResourceStudio5.Properties.Common
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Structures
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace DocData
''' <summary>
''' A text-block element whose text is capped at 5000 characters, with a 12-point default font and
''' no border line. Its font reference is owned by the instance and disposed with it.
''' </summary>
Public Class TextElement
    Inherits DesignElement
    ''' <summary>
    ''' Default text shown by a new block until the user edits it.
    ''' </summary>
    Private _text As String = "This is my text block."
    ''' <summary>
    ''' A readable font summary that MyFont's setter rebuilds. The grid's Font row is bound to this
    ''' string, not to the Font object.
    ''' </summary>
    Private _editMyFont As String = String.Empty
    ''' <summary>
    ''' Set in the constructor through MyFont so that EditMyFont is filled from the start.
    ''' </summary>
    Private _myFont As Font
    Private _myColor As Color = Color.Black
    Private _myBackgroundColor As Color = Color.White
    Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left

#Region " Public Properties "

    <Editor(GetType(TextEditor), GetType(UITypeEditor)), Browsable(True)> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' A Nothing value is ignored and keeps the previous text, so Text never becomes
            ' Nothing through this setter.
            If value Is Nothing = False Then
                ' Longer input is cut to its first 5000 characters; a 6000-character paste keeps
                ' characters 0 to 4999. Dialog edits and XML reads pass through here too.
                If value.Length > 5000 Then
                    _text = value.Substring(0, 5000)
                Else
                    _text = value
                End If
            End If
        End Set
    End Property

    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal value As String)
            _editMyFont = value
        End Set
    End Property

    <Browsable(True)> _
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            ' The reference is stored as given, so the element then owns that font and Dispose
            ' releases it.
            _myFont = value
            If _myFont Is Nothing = False Then
                ' Builds a summary such as "Sans, 12, Bold" from name, size and style, so the grid
                ' row always matches the current font.
                EditMyFont = _myFont.Name + ", " + CStr(_myFont.Size) + ", " + _
                    _myFont.Style.ToString()
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' EditorColor is forced as the editor, so this colour is always changed through that editor.
    ''' </summary>
    <Editor(GetType(EditorColor), GetType(UITypeEditor)), Browsable(True), ForceEditor()> _
  Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    <Editor(GetType(EditorColor), GetType(UITypeEditor)), Browsable(True), ForceEditor()> _
  Public Property MyBackgroundColor() As Color
        Get
            Return _myBackgroundColor
        End Get
        Set(ByVal value As Color)
            _myBackgroundColor = value
        End Set
    End Property
    <Browsable(True)> _
    Public Property TextAlignment() As AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(ByVal value As AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Gets the property items for this element.
    ''' </summary>
    ''' <param name="propGrid">Sets the property grid.</param>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        ' The grid is required because every row below is appended to it.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim rootCatEnumerator As PropertyEnumerator = _
            propGrid.AppendRootCategory(1, "Element Options")
        ' The root category is tagged Category, while each property row below is tagged
        ' DocumentRefresh.
        rootCatEnumerator.Property.Tag = PropertyTagEnumeration.Category
        Dim e As PropertyEnumerator = Nothing
        ' ********General *********************************
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Text", Me, "Text", "")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "Sets the text for the title. Maximum length is 5000 characters."
        ' Bound to EditMyFont with the "editbutton" feel, so the row shows the summary string and
        ' offers a button instead of editing a Font directly.
        e = propGrid.AppendProperty(rootCatEnumerator, 15, "Font", Me, "EditMyFont", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "The font used to display the title. Press the ellipsis button to display " + _
            "the font selection dialog. Maximum font size is 144 points."
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Color", Me, _
            "MyColor", "")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "The color used to display the title text. Press the ellipsis button to " + _
            "display the color selection dialog."
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Background Color", Me, _
            "MyBackgroundColor", "")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "The color used to display the background. Press the ellipsis " + _
            "button to " + "display the color selection dialog."
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Text Alignment", Me, _
            "TextAlignment", "")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "Determines the alignment for the text."
        ' Border and Padding add their own rows under the same root category, after the general
        ' rows.
        Border.GetProperties(propGrid, rootCatEnumerator, "Border")
        Padding.GetProperties(propGrid, rootCatEnumerator, "Padding")
    End Sub

    Public Sub New()
        ' Assigning through the property rather than the field also fills EditMyFont.
        MyFont = FontUtilities.GetFullStyleSansSerifFont(12)
        ElementName = "TextBlockElement"
        Name = "Text Block"
        Padding.Left = 10
        Padding.Right = 10
        Padding.Top = 10
        Padding.Bottom = 10
        ' A zero line width means the border adds nothing to the width and height sums in
        ' AddToDisplayColumn.
        Border.LineWidth = 0
        OkToPrintForLimited = True
    End Sub

    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        Dim textLines() As String = Nothing
        Dim myItem As TextLineItem = Nothing
        Dim myRow As DisplayRow = Nothing
        Dim fontHeight As Integer
        Dim availableWidth As Integer
        ' Each side loses its padding plus one border line width.
        Dim paddingLeftAndBorder As Integer = Padding.Left + Border.LineWidth
        Dim paddingRightAndBorder As Integer = Padding.Right + Border.LineWidth

        ' A blank or whitespace-only text is replaced with the resource value in the stored Text
        ' itself, so the change outlives this layout call.
        If Me.Text.Trim = String.Empty Then
            Me.Text = My.Resources.LabelSpace
        End If
        ' Subtracts the border width twice more after both side sums. With width 300, padding 10
        ' and line width 1, the result is 300 - 11 - 11 - 2 = 276.
        availableWidth = column.Width - paddingLeftAndBorder - _
            paddingRightAndBorder - (Border.LineWidth * 2)

        Dim myElement As New DisplayElement
        myElement.DataElementIndex = Index
        myElement.DataSectionIndex = column.SectionIndex
        ' The display element spans the full column width, while text is measured against the
        ' narrower availableWidth.
        myElement.Width = column.Width
        myElement.BackgroundColor = MyBackgroundColor
        myElement.Padding = Padding
        myElement.Border = Border
        myElement.OkToPrintForLimited = OkToPrintForLimited
        ' The text is split into lines that fit availableWidth in MyFont; the font height is then
        ' taken once and used for every row.
        textLines = Utilities.GetTextLines(Text, availableWidth, MyFont)
        fontHeight = FontUtilities.GetFontHeight(MyFont)
        ' Rows are built for every entry except the last one in the array GetTextLines returns.
        For i As Integer = 0 To textLines.Length - 2
            ' Each line gets a fresh row of availableWidth that starts at the left padding plus
            ' border, and holds exactly one TextLineItem.
            myRow = New DisplayRow(availableWidth, paddingLeftAndBorder)
            myItem = New TextLineItem(textLines(i), MyFont, MyColor, availableWidth, TextAlignment)
            myItem.ElementIndex = Index
            myItem.SectionIndex = column.SectionIndex
            myItem.SetLocationLeft(myRow.CurrentLeft, availableWidth)
            myItem.SetLocationTop(myRow.CurrentTop)
            myItem.Height = fontHeight
            ' Item and row heights are both the font height, so each line adds exactly fontHeight
            ' to the element.
            myRow.Height = fontHeight
            myRow.MyItems.Add(myItem)
            myElement.Height += myRow.Height
            myElement.Rows.Add(myRow)
        Next
        ' Adds vertical padding and both border lines. Three lines at height 20 with padding 10
        ' and line width 1 give 60 + 10 + 10 + 2 = 82.
        myElement.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)
        ' The column's height accumulates the full height of each element added to it.
        column.Height += myElement.Height
        column.Elements.Add(myElement)
    End Sub

    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newFont As Font)
        ' Applies only when the change targets text blocks. A Nothing font is ignored, and the new
        ' font is held as given, not copied.
        If applyChangeTo.TextBlocks = True AndAlso newFont Is Nothing = False Then
            MyFont = newFont
        End If
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newColor As Color)
        ' Comparing a Color with Nothing tests against the default Color value, so a default
        ' colour leaves MyColor unchanged.
        If applyChangeTo.TextBlocks = True AndAlso newColor <> Nothing Then
            MyColor = newColor
        End If
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = True Then
            Throw New ArgumentNullException("writer")
        End If
        ' Wraps the properties in an element named by ElementName. WriteOptions writes the same
        ' content without this wrapper, so its caller must supply the enclosing element.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        ' The writer is reassigned after each helper, which returns the writer to continue with.
        ' The order General, Border, Padding matches ReadElement.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = True Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator is skipped silently. ReadElement and ReadOptions read identically, with
    ''' values applied through the property setters.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a dialog was accepted. Any other property id leaves bChanged at its
    ''' default of False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        Dim bChanged As Boolean
        Select Case propertyId
            Case PropertyIdEnumeration.ButtonEditFont
                bChanged = EditFont()
            Case PropertyIdEnumeration.ButtonEditElement1
                bChanged = EditText()
        End Select
        Return bChanged
    End Function

    Private Function EditText() As Boolean
        Dim bChanged As Boolean = False

        ' The dialog opens with the current text. On OK the result goes through the Text setter,
        ' so the 5000-character cap applies, and the form is disposed either way.
        Dim frm As New FormTextEditor
        frm.MyText = Text
        Dim dr As DialogResult = frm.ShowDialog()
        If dr = DialogResult.OK Then
            Text = frm.MyText
            bChanged = True
        End If
        frm.Dispose()
        Return bChanged
    End Function

    Private Function EditFont() As Boolean
        Dim bChanged As Boolean = False
        Dim frm As New FormFontDialog()
        ' The colour option is hidden because colour is edited through its own grid row. The font
        ' is applied only when the dialog returns OK.
        frm.HideColorOption = True
        frm.MyFont = MyFont
        Dim dr As DialogResult = frm.ShowDialog()
        If dr = DialogResult.OK Then
            MyFont = frm.MyFont
            bChanged = True
        End If
        frm.Dispose()

        Return bChanged
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references. The font, Border and Padding are replaced with their
        ' own clones, so disposing or editing the copy leaves the original's unchanged.
        Dim element As TextElement = DirectCast(MemberwiseClone(), TextElement)
        ' Assigning through MyFont on the copy also rebuilds the copy's EditMyFont from the cloned
        ' font.
        element.MyFont = DirectCast(MyFont.Clone, Font)
        element.Border = DirectCast(Border.Clone, BorderProperties)
        element.Padding = DirectCast(Padding.Clone, PaddingProperties)
        ' The base class then handles its own members on the copy, and its result is what is
        ' returned.
        element = MyBase.Clone(element)
        Return element
    End Function
#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' The flag makes repeated calls release the font only once. The font is released only when
    ''' disposing is True, and the Finally block always runs the base Dispose, even if releasing the
    ''' font throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    _myFont.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region
End Class

''' <summary>
''' Represents the title for the card.
''' </summary>
Public Class TitleElement
    Inherits DesignElement
    ''' <summary>
    ''' Default title text for a new element. The title's setter caps text at 1000 characters
    ''' instead of 5000.
    ''' </summary>
    Private _text As String = "MY TITLE"
    Private _editMyFont As String = String.Empty
    Private _myFont As Font
    Private _myColor As Color = Color.Black
    Private _myBackgroundColor As Color = Color.White
    Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left
#Region " Public Properties "

    <Editor(GetType(TextEditor), GetType(UITypeEditor)), Browsable(True)> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' A Nothing value is ignored. A 1200-character value keeps only its first 1000
            ' characters.
            If value Is Nothing = False Then
                If value.Length > 1000 Then
                    _text = value.Substring(0, 1000)
                Else
                    _text = value
                End If
            End If
        End Set
    End Property

    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal value As String)
            _editMyFont = value
        End Set
    End Property

    <Browsable(True)> _
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            _myFont = value
            If _myFont Is Nothing = False Then
                ' Produces the same "name, size, style" summary as the text block, for the Font
                ' row's display string.
                EditMyFont = _myFont.Name + ", " + CStr(_myFont.Size) + ", " + _
                    _myFont.Style.ToString()
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    <Editor(GetType(EditorColor), GetType(UITypeEditor)), Browsable(True), ForceEditor()> _
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    <Editor(GetType(EditorColor), GetType(UITypeEditor)), Browsable(True), ForceEditor()> _
    Public Property MyBackgroundColor() As Color
        Get
            Return _myBackgroundColor
        End Get
        Set(ByVal value As Color)
            _myBackgroundColor = value
        End Set
    End Property

    <Browsable(True)> _
    Public Property TextAlignment() As AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(ByVal value As AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Gets the property items for this element.
    ''' </summary>
    ''' <param name="propGrid">Sets the property grid.</param>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim rootCatEnumerator As PropertyEnumerator = _
            propGrid.AppendRootCategory(1, "Title Options")
        rootCatEnumerator.Property.Tag = PropertyTagEnumeration.Category
        Dim e As PropertyEnumerator = Nothing
        ' ********General *********************************
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Text", Me, "Text", "")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "Sets the text for the title. Maximum length is 1000 characters."
        e = propGrid.AppendProperty(rootCatEnumerator, 15, "Font", Me, "EditMyFont", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "The font used to display the card items. Press the ellipsis button to " + _
            "display the font selection dialog. Maximum font size is 144 points."
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Color", Me, _
            "MyColor", "")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "The color used to display the title text. Press the ellipsis button to " + _
            "display the color selection dialog."
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Background Color", Me, _
            "MyBackgroundColor", "")
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "The color used to display the background. Press the ellipsis " + _
            "button to " + "display the color selection dialog."
        e = propGrid.AppendProperty(rootCatEnumerator, 1, "Text Alignment", Me, _
            "TextAlignment", "")
        ' Only the Text Alignment row's value is drawn in midnight blue; the other rows keep the
        ' grid's default colour.
        e.Property.Value.ForeColor = Color.MidnightBlue
        e.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        e.Property.Comment = "Determines the alignment for the text."
        Border.GetProperties(propGrid, rootCatEnumerator, "Border")
        Padding.GetProperties(propGrid, rootCatEnumerator, "Padding")
    End Sub
    Public Sub New()
        ' Titles default to a 16-point font and a one-pixel border, unlike the text block's 12
        ' points and no border.
        MyFont = FontUtilities.GetFullStyleSansSerifFont(16)
        ElementName = "TitleElement"
        Name = "Title"
        Padding.Left = 10
        Padding.Right = 10
        Padding.Top = 10
        Padding.Bottom = 10
        Border.LineWidth = 1
        OkToPrintForLimited = True
    End Sub

    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        Dim textLines() As String = Nothing
        Dim myItem As TextLineItem = Nothing
        Dim myRow As DisplayRow = Nothing
        Dim fontHeight As Integer
        Dim availableWidth As Integer

        Dim paddingLeftAndBorder As Integer = Padding.Left + Border.LineWidth
        Dim paddingRightAndBorder As Integer = Padding.Right + Border.LineWidth

        If Me.Text.Trim = String.Empty Then
            Me.Text = My.Resources.LabelSpace
        End If
        ' With a line width of 1, the border takes 4 pixels beyond the padding. A 300-wide column
        ' with padding 10 leaves 276 for text.
        availableWidth = column.Width - paddingLeftAndBorder - _
            paddingRightAndBorder - (Border.LineWidth * 2)

        Dim myElement As New DisplayElement
        myElement.DataElementIndex = Index
        myElement.DataSectionIndex = column.SectionIndex
        myElement.Width = column.Width
        myElement.BackgroundColor = MyBackgroundColor
        myElement.Padding = Padding
        myElement.Border = Border
        myElement.OkToPrintForLimited = OkToPrintForLimited

        textLines = Utilities.GetTextLines(Text, availableWidth, MyFont)
        fontHeight = FontUtilities.GetFontHeight(MyFont)
        ' As in the text block, the last entry of the line array gets no row, and each row holds
        ' one item that is one font height tall.
        For i As Integer = 0 To textLines.Length - 2
            myRow = New DisplayRow(availableWidth, paddingLeftAndBorder)
            myItem = New TextLineItem(textLines(i), MyFont, MyColor, availableWidth, TextAlignment)
            myItem.ElementIndex = Index
            myItem.SectionIndex = column.SectionIndex
            myItem.SetLocationLeft(myRow.CurrentLeft, availableWidth)
            myItem.SetLocationTop(myRow.CurrentTop)
            myItem.Height = fontHeight
            myRow.Height = fontHeight
            myRow.MyItems.Add(myItem)
            myElement.Height += myRow.Height
            myElement.Rows.Add(myRow)
        Next
        ' Adds padding and two border lines to the summed line heights to give the element's total
        ' height.
        myElement.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)
        column.Height += myElement.Height
        column.Elements.Add(myElement)
    End Sub

    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newFont As Font)
        ' Honours the Titles flag, so a change aimed only at text blocks leaves titles untouched.
        If applyChangeTo.Titles = True AndAlso newFont Is Nothing = False Then
            MyFont = newFont
        End If
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newColor As Color)
        ' Skips the default Color value, so only a real colour replaces the title colour.
        If applyChangeTo.Titles = True AndAlso newColor <> Nothing Then
            MyColor = newColor
        End If
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = True Then
            Throw New ArgumentNullException("writer")
        End If
        ' The enclosing element is named "TitleElement", which keeps it apart from text blocks
        ' when the XML is read back.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = True Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            ' Reads with the "MyTitleElementProperties" name, then Border and Padding in the order
            ' they were written.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches grid button presses to the font or text dialog. Unknown ids return False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        Dim bChanged As Boolean
        Select Case propertyId
            Case PropertyIdEnumeration.ButtonEditFont
                bChanged = EditFont()
            Case PropertyIdEnumeration.ButtonEditElement1
                bChanged = EditText()
        End Select
        Return bChanged
    End Function

    Private Function EditText() As Boolean
        Dim bChanged As Boolean = False

        Dim frm As New FormTextEditor
        frm.MyText = Text
        Dim dr As DialogResult = frm.ShowDialog()
        If dr = DialogResult.OK Then
            ' Goes through the Text setter, so accepted dialog text is capped at 1000 characters.
            Text = frm.MyText
            bChanged = True
        End If
        frm.Dispose()
        Return bChanged
    End Function

    Private Function EditFont() As Boolean
        Dim bChanged As Boolean = False
        Dim frm As New FormFontDialog()
        frm.HideColorOption = True
        ' The dialog starts from the current font, and the returned font becomes owned by this
        ' element on OK.
        frm.MyFont = MyFont
        Dim dr As DialogResult = frm.ShowDialog()
        If dr = DialogResult.OK Then
            MyFont = frm.MyFont
            bChanged = True
        End If
        frm.Dispose()

        Return bChanged
    End Function

    Public Overrides Function Clone() As Object
        ' The font, Border and Padding get their own clones so that disposing or editing the copy
        ' does not reach the original.
        Dim element As TitleElement = DirectCast(MemberwiseClone(), TitleElement)
        ' The clone needs its own font because each instance disposes its own font.
        element.MyFont = DirectCast(MyFont.Clone, Font)
        element.Border = DirectCast(Border.Clone, BorderProperties)
        element.Padding = DirectCast(Padding.Clone, PaddingProperties)
        element = MyBase.Clone(element)
        Return element
    End Function
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Mirrors the text block: the font is released once and only when disposing, and base cleanup
    ''' always runs.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    _myFont.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class

End Namespace
