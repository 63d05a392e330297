' Holds the settings of an epigraph element (a block of quotation text) and turns them into
' display rows, property-grid entries and XML. The property grid edits Text, the font description,
' the colours and the alignment. The edit buttons for text and font go through EditItem to a
' selector dialog or a font dialog. AddToDisplayColumn wraps Text into lines that fit the column
' minus padding and border, and adds one display element to the column. When the element is built
' as a template, ReadElement replaces the loaded text with a random entry from the custom text
' file once the stored properties have been read.
Imports System.Resources
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.Common
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Dialogs
Imports ZallaLor.MathResourceStudio5.Structures

Namespace DocData
    Public Class EpigraphElement
        Inherits DesignElement

        ''' <summary>
        ''' Set from the constructor's template flag. When True, ReadElement ends by replacing Text
        ''' with a random custom text entry.
        ''' </summary>
        Private m_newText As Boolean

        ''' <summary>
        ''' Default epigraph text, used until the property grid, a dialog, the custom text file or
        ''' loaded XML replaces it.
        ''' </summary>
        Private _text As String = "You have brains in your head. You have feet in your shoes. You can steer yourself any direction you choose. - Dr. Seuss, ""Oh, the Places You'll Go!"""
        ''' <summary>
        ''' Readable description of MyFont ("Name, Size, Style") that the property grid's Font row
        ''' binds to. It is kept in step only by the MyFont setter.
        ''' </summary>
        Private _editMyFont As String = String.Empty
        Private _myFont As System.Drawing.Font
        Private _myColor As System.Drawing.Color = System.Drawing.Color.Black
        Private _myBackgroundColor As System.Drawing.Color = System.Drawing.Color.White
        ''' <summary>
        ''' Passed to every TextLineItem built in AddToDisplayColumn, so it sets how each wrapped
        ''' line sits within the usable width.
        ''' </summary>
        Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left

        <Browsable(True)> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                ' A Nothing value is ignored and the old text stays. Longer input is cut to its
                ' first 1000 characters, so a 1200-character string keeps characters 0 to 999.
                If Not Value Is Nothing Then
                    If Value.Length > 1000 Then
                        _text = Value.Substring(0, 1000)
                    Else
                        _text = Value
                    End If
                End If
            End Set
        End Property

        Public Property EditMyFont() As String
            Get
                Return _editMyFont
            End Get
            Set(ByVal Value As String)
                ' Storing a string here does not change MyFont. The font itself changes only
                ' through the MyFont setter.
                _editMyFont = Value
            End Set
        End Property

        <Browsable(True)> _
        Public Property MyFont() As System.Drawing.Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As System.Drawing.Font)
                ' Every font assignment, including those from the constructor, Clone, EditFont and
                ' ApplyFontChange, refreshes EditMyFont. For example, a 12-point bold font named
                ' Sans becomes "Sans, 12, Bold". Nothing clears it back to an empty string.
                _myFont = Value
                If Not _myFont Is Nothing Then
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                Else
                    EditMyFont = String.Empty
                End If
            End Set
        End Property

        <Editor(GetType(EditorColor), GetType(UITypeEditor)), _
        [Browsable](True), _
        VisualHint.SmartPropertyGrid.ForceEditorAttribute()> _
        Public Property MyColor() As System.Drawing.Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _myColor = Value
            End Set
        End Property

        <Editor(GetType(EditorColor), GetType(UITypeEditor)), _
        [Browsable](True), _
        VisualHint.SmartPropertyGrid.ForceEditorAttribute()> _
        Public Property MyBackgroundColor() As System.Drawing.Color
            Get
                Return _myBackgroundColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _myBackgroundColor = Value
            End Set
        End Property

        <Browsable(True)> _
        Public Property TextAlignment() As AlignmentEnumeration
            Get
                Return _textAlignment
            End Get
            Set(ByVal Value As AlignmentEnumeration)
                _textAlignment = Value
            End Set
        End Property

        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            ' Builds the element's property-grid category. Every row is tagged DocumentRefresh,
            ' and Border and Padding add their own rows under the same root.
            Dim rootEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            rootEnumerator.Property.Tag = PropertyTagEnumeration.Category

            Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            ' The edit-button feel gives the Text row a button. Its press is handled through
            ' EditItem, which opens the custom text selector.
            pe = propGrid.AppendProperty(rootEnumerator, 12, "Text", Me, "Text", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "Sets the epigraph text. Maximum length is 1000 characters. Press the ellipsis button to display the epigraph selector."

            ' Bound to the EditMyFont string rather than to the Font object, so the row shows the
            ' description while the font itself is chosen in the font dialog.
            pe = propGrid.AppendProperty(rootEnumerator, 15, "Font", Me, "EditMyFont", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "The font used to display the epigraph. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Color", Me, "MyColor", "")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "The color used to display the epigraph text. Press the ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Background Color", Me, "MyBackgroundColor", "")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Text Alignment", Me, "TextAlignment", "")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "Determines the alignment for the text."

            Border.GetProperties(propGrid, rootEnumerator, "Border")

            Padding.GetProperties(propGrid, rootEnumerator, "Padding")
        End Sub

        ''' <summary>
        ''' template is only remembered here. It takes effect later in ReadElement.
        ''' </summary>
        Public Sub New(ByVal template As Boolean)
            m_newText = template
            ' Goes through the MyFont setter so that EditMyFont is filled from the start.
            MyFont = FontUtilities.GetFullStyleSansSerifFont(12)
            ElementName = "EpigraphElement"
            Name = "Epigraph"
            Padding.Left = 10
            Padding.Right = 10
            Padding.Top = 10
            Padding.Bottom = 10
            Border.LineWidth = 0
            OkToPrintForLimited = True
        End Sub

        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim lines() As String = Nothing
            ' Blank or whitespace-only text is replaced in the element itself, not just for this
            ' layout, with a resource label. This gives GetTextLines something to measure.
            If Text.Trim = String.Empty Then Text = My.Resources.LabelSpace
            Dim w As Integer = column.Width
            ' The border width counts on each side, both in the left offset and again when the
            ' wrapping width is worked out.
            Dim padLeft As Integer = Padding.Left + Border.LineWidth
            Dim padRight As Integer = Padding.Right + Border.LineWidth
            Dim padWidth As Integer = w - padLeft - padRight
            ' Worked example: a column 500 wide with padding 10 on each side and border 2 gives
            ' padLeft 12, padRight 12, padWidth 476 and a wrapping width of 472. With border 0,
            ' both padWidth and whiteSpace are 480.
            Dim whiteSpace As Integer = padWidth - Border.LineWidth * 2
            Dim dspElement As New DisplayElement
            dspElement.DataElementIndex = Index
            dspElement.DataSectionIndex = column.SectionIndex
            dspElement.Width = column.Width
            dspElement.BackgroundColor = MyBackgroundColor
            dspElement.Padding = Padding
            dspElement.Border = Border
            dspElement.OkToPrintForLimited = OkToPrintForLimited
            ' Wraps Text into lines that fit whiteSpace pixels in MyFont. Each line then becomes
            ' one row of fixed font height.
            lines = Utilities.GetTextLines(Text, whiteSpace, MyFont)
            Dim fontHeight As Integer = FontUtilities.GetFontHeight(MyFont)

            Dim dl As DisplayRow
            Dim l As Items.TextLineItem
            Dim rowNum As Integer
            For rowNum = 0 To lines.Length - 2
                dl = New DisplayRow(whiteSpace, padLeft)
                ' Every row holds a single TextLineItem of the same font, colour, width and
                ' alignment. Each row's height is the font height, and that height is added to the
                ' element total.
                l = New Items.TextLineItem((lines(rowNum)), MyFont, MyColor, whiteSpace, TextAlignment)
                l.ElementIndex = Index
                l.SectionIndex = column.SectionIndex
                l.SetLocationLeft(dl.CurrentLeft, whiteSpace)
                l.SetLocationTop(dl.CurrentTop)
                l.Height = fontHeight
                dl.Height = fontHeight
                dl.MyItems.Add(l)
                dspElement.Height += dl.Height
                dspElement.Rows.Add(dl)
            Next rowNum

            ' Adds the vertical padding and both border widths. For example, 3 rows of height 20
            ' with padding 10/10 and border 0 give 60 + 20 = 80, and this total is then added to
            ' the column height.
            dspElement.Height += (Padding.Top + Padding.Bottom + Border.LineWidth * 2)
            column.Height += dspElement.Height
            column.Elements.Add(dspElement)
        End Sub

        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As System.Drawing.Font)
            ' Only changes flagged for quotes reach this element, and a Nothing font is ignored.
            If applyChangeTo.Quotes AndAlso Not newFont Is Nothing Then
                MyFont = newFont
            End If
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As System.Drawing.Color)
            ' Comparing with Nothing checks for the default Color value, so an empty colour leaves
            ' MyColor unchanged.
            If applyChangeTo.Quotes AndAlso Not newColor = Nothing Then
                MyColor = newColor
            End If
        End Sub

        ''' <summary>
        ''' If the custom text file is missing or cannot be read, a message is shown and Text is
        ''' kept. If the file holds no entries, Text becomes an empty string. Otherwise one entry is
        ''' picked at the index returned by GetNewRandom.
        ''' </summary>
        Public Sub GetRandomCustomText()
            Dim text As String = String.Empty
            Dim path As String = FileUtilities.AcquireCustomTextFilePath()
            If Not IO.File.Exists(path) Then
                Utilities.ShowInfoMessage("Custom text file is not available.")
            Else
                Dim arr As ArrayList = XmlUtilities.GetCustomTextCollection(path)
                If arr Is Nothing Then
                    Utilities.ShowInfoMessage("Custom text file not accessible")
                Else
                    If arr.Count <> 0 Then
                        Dim i As Integer = Utilities.GetNewRandom(arr.Count)
                        text = CStr(arr.Item(i))
                    End If
                    Me.Text = text
                End If
            End If
        End Sub

        Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Wraps the General properties, then Border, then Padding, in an element named by
            ' ElementName. ReadElement reads them back in that same order.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Writes the same content as WriteElement but without an enclosing element, so it
            ' lands inside whatever element the caller has open.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
            ' Runs after the stored properties are read, so for template elements the random text
            ' overwrites the loaded Text rather than being overwritten by it.
            If Me.m_newText Then Me.GetRandomCustomText()
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                ' Same reading as ReadElement, but template elements keep their loaded text here.
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
            ' Any other property id falls through, and the function returns the default False.
            Select Case propertyId
                Case PropertyIdEnumeration.ButtonEditFont
                    Return EditFont()
                Case PropertyIdEnumeration.ButtonEditElement1
                    Return EditText()
            End Select
        End Function

        ''' <summary>
        ''' Another entry point to the same text selector used by the Text row's edit button.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Return EditText()
        End Function

        ''' <summary>
        ''' Returns True only when the dialog is confirmed. The new text still passes through the
        ''' Text setter, so it is capped at 1000 characters. Cancel returns False, and the form is
        ''' disposed in both cases.
        ''' </summary>
        Private Function EditText() As Boolean
            Dim frm As New CustomTextSelector()
            Try
                frm.TextBoxXSelection.Text = Me.Text
                Dim result As DialogResult = frm.ShowDialog()
                If result = DialogResult.OK Then
                    Me.Text = frm.TextBoxXSelection.Text
                    Return True
                End If
            Finally
                If Not frm Is Nothing Then frm.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' The colour option is hidden because text colour is edited on its own row. Confirming the
        ''' dialog sets MyFont, which also updates EditMyFont.
        ''' </summary>
        Private Function EditFont() As Boolean
            Using dialog As New FormFontDialog
                dialog.HideColorOption = True
                dialog.MyFont = MyFont
                If dialog.ShowDialog = DialogResult.OK Then
                    MyFont = dialog.MyFont
                    Return True
                End If
            End Using
        End Function


        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares every reference field with the original, so the font, border
            ' and padding are then swapped for their own copies before the result goes through the
            ' base Clone overload.
            Dim tmp As EpigraphElement = DirectCast(MemberwiseClone(), EpigraphElement)
            ' The font is cloned so that disposing the copy leaves the original's font usable.
            tmp.MyFont = DirectCast(MyFont.Clone, System.Drawing.Font)
            tmp.Border = DirectCast(Border.Clone(), BorderProperties)
            tmp.Padding = DirectCast(Padding.Clone(), PaddingProperties)
            Return DirectCast(Clone(tmp), EpigraphElement)
        End Function

#Region " IDisposable Support "
        ''' <summary>
        ''' Makes a second Dispose call skip disposing the font, while the base Dispose still runs
        ''' on every call.
        ''' </summary>
        Private disposedValue As Boolean 'To detect redundant calls

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If Not Me.disposedValue Then
                    If disposing Then
                        ' The font is released only on an explicit dispose. The Finally block
                        ' passes control to the base class whether or not this part throws.
                        Me._myFont.Dispose()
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
