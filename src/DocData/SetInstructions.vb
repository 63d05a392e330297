' Holds the instruction text and display options for an exercise set, shows them in the property
' grid, and saves or restores them through XmlUtilities under the "Instructions" section.
' AddToDisplayRow lays the text into a DisplayRow: an optional numbering letter, then one line
' item per wrapped line, advancing the row's top and height. The Text and MyFont setters keep
' Visible and EditMyFont in step with the values they receive.
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel

Namespace DocData
    Public Class SetInstructions
        Implements ICloneable
        Private _visible As Boolean = True
        Private _text As String = "Solve." 'instructions
        Private _editMyFont As String = String.Empty
        ''' <summary>
        ''' Set through MyFont in the constructor, so it holds a font from construction on.
        ''' </summary>
        Private _myFont As Font
        Private _myColor As Color = Color.Black
        ''' <summary>
        ''' Gap added below the instructions in AddToDisplayRow; the grid validator limits it to 0
        ''' through 100.
        ''' </summary>
        Private _spacing As Integer = 10
        Private _label As New Components.XLabel()
        Private _numberingLetter As String = String.Empty
        Private _elementIndex As Integer
        Private _height As Integer
        Private _pageStart As Integer


        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        <Browsable(True), Editor(GetType(Properties.Editors.TextEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                ' A null value is ignored, leaving text and visibility unchanged. Longer text is
                ' cut to its first 1000 characters, and visibility follows the result: only
                ' exactly empty text hides the instructions, so whitespace-only text stays
                ' visible.
                If value IsNot Nothing Then
                    If value.Length > 1000 Then
                        _text = value.Substring(0, 1000)
                    Else
                        _text = value
                    End If
                    If _text = String.Empty Then
                        _visible = False
                    Else
                        _visible = True
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' String form of MyFont that the grid's Font row binds to with an edit button, so the grid
        ''' shows text instead of a Font object.
        ''' </summary>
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
                ' Keeps EditMyFont as name, size and style joined by ", ", such as a 10-point bold
                ' font giving its name followed by ", 10, Bold"; a null font clears it.
                If _myFont IsNot Nothing Then
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString()
                Else
                    EditMyFont = String.Empty
                End If
            End Set
        End Property
        <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
                ForceEditor()> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
        Public Property Spacing() As Integer
            Get
                Return _spacing
            End Get
            Set(ByVal value As Integer)
                _spacing = value
            End Set
        End Property

        ''' <summary>
        ''' Adds a root category with four rows bound to properties by name, each tagged
        ''' DocumentRefresh.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            ' Primary Section

            Dim catGeneral As PropertyEnumerator = propGrid.AppendRootCategory(1, "Instructions Display Options")
            catGeneral.Property.Tag = Enumerations.PropertyTagEnumeration.Category

            Dim prop As PropertyEnumerator = Nothing

            prop = propGrid.AppendProperty(catGeneral, 1, "Instructions Text", Me, "Text", "")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "Sets the text for the instructions. Maximum length is 1000 characters."

            prop = propGrid.AppendProperty(catGeneral, 7, "Font", Me, "EditMyFont", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "The font used to display the instructions. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            prop = propGrid.AppendProperty(catGeneral, 1, "Color", Me, "MyColor", "")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "The color used to display the instructions. Press the ellipsis button to display the color selection dialog."

            prop = propGrid.AppendProperty(catGeneral, 5, "Bottom Padding", Me, "Spacing", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.DocumentRefresh
            prop.Property.Comment = "Sets the padding between the instructions and the first exercises in the set in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."
        End Sub
        ''' <summary>
        ''' A null writer is returned as is with nothing written; ReadProperties reads the same
        ''' section name.
        ''' </summary>
        Public Function WriteProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer IsNot Nothing Then
                XmlUtilities.WriteProperties(writer, Me, "Instructions")
            End If
            Return writer
        End Function

        Public Sub ReadProperties(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "Instructions", "InstructionsProperties")
            End If
        End Sub

        Public Property Label() As Components.XLabel
            Get
                Return _label
            End Get
            Set(ByVal value As Components.XLabel)
                _label = value
            End Set
        End Property


        Public Property NumberingLetter() As String
            Get
                Return _numberingLetter
            End Get
            Set(ByVal value As String)
                _numberingLetter = value
            End Set
        End Property
        Public Property ElementIndex() As Integer
            Get
                Return _elementIndex
            End Get
            Set(ByVal value As Integer)
                _elementIndex = value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property
        Public Property PageStart() As Integer
            Get
                Return _pageStart
            End Get
            Set(ByVal value As Integer)
                _pageStart = value
            End Set
        End Property

        ''' <summary>
        ''' Going through the setter instead of the field also fills EditMyFont.
        ''' </summary>
        Public Sub New()
            MyFont = FontUtilities.GetFullStyleSansSerifFont(10)
        End Sub

        ''' <summary>
        ''' Adds the instruction items to the row and grows it by their height; a null row or
        ''' Visible set to False adds nothing.
        ''' </summary>
        Public Sub AddToDisplayRow(ByVal displayRow As DisplayRow, ByVal elementIndex As Integer, ByVal numberingFont As Font, ByVal numberingColor As Color)
            If displayRow Is Nothing Then Exit Sub
            If Me.Visible = False Then Exit Sub

            Dim cCounter As Integer
            Dim cNumberingLetterWidth As Integer
            Dim cInstructionLines() As String = Nothing
            Dim cFontHeight As Integer
            Dim cTextLineItem As Items.TextLineItem
            Dim cTextItem As Items.TextItem

            ' The letter sits at the row's current position and pushes the text right by its width
            ' plus 5.
            If Me.NumberingLetter <> String.Empty Then
                cTextItem = New Items.TextItem(NumberingLetter, numberingFont, numberingColor)
                cTextItem.ElementIndex = elementIndex
                cTextItem.SectionIndex = displayRow.SectionIndex
                cTextItem.SetLocationLeft(displayRow.CurrentLeft, 0)
                cTextItem.SetLocationTop(displayRow.CurrentTop)
                cNumberingLetterWidth = cTextItem.Width + 5
                displayRow.MyItems.Add(cTextItem)
            End If
            cFontHeight = FontUtilities.GetFontHeight(Me.MyFont)

            ' Whitespace-only text gets past the Visible check, so it is replaced with the
            ' LabelSpace resource before wrapping; this assignment also passes through the Text
            ' setter.
            If Me.Text.Trim = String.Empty Then Me.Text = My.Resources.LabelSpace
            ' Lines wrap at 94% of the width left after the letter: a 700-wide row with a 30-wide
            ' letter gives (700 - 35) * 0.94 = 625.1, passed here as a Single and as 625 through
            ' CInt for each line item's width.
            cInstructionLines = Utilities.GetTextLines(Me.Text, CSng((displayRow.Width - cNumberingLetterWidth) * 0.94), Me.MyFont)

            For cCounter = 0 To cInstructionLines.Length - 2
                cTextLineItem = New Items.TextLineItem(cInstructionLines(cCounter), Me.MyFont, Me.MyColor, CInt((displayRow.Width - cNumberingLetterWidth) * 0.94), Enumerations.AlignmentEnumeration.Left)
                cTextLineItem.ItemType = Enumerations.ItemTypeEnumeration.Instructions
                cTextLineItem.ElementIndex = elementIndex
                cTextLineItem.SectionIndex = displayRow.SectionIndex
                cTextLineItem.SetLocationLeft(displayRow.CurrentLeft + cNumberingLetterWidth, 0)
                cTextLineItem.SetLocationTop(displayRow.CurrentTop)
                cTextLineItem.Height = cFontHeight
                displayRow.MyItems.Add(cTextLineItem)
                ' Each line advances the cursor and row height by one font height; three line
                ' items with font height 16 and Spacing 10 grow both by 58 in all.
                displayRow.CurrentTop += cFontHeight
                displayRow.Height += cFontHeight
            Next
            ' Added once after the last line, as the gap before the exercises.
            displayRow.CurrentTop += Me.Spacing
            displayRow.Height += Me.Spacing
        End Sub

        ''' <summary>
        ''' MemberwiseClone shares reference fields, so the XLabel is cloned to give the copy its
        ''' own; the Font instance stays shared between the two.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim cSetInstructions As SetInstructions = CType(Me.MemberwiseClone(), SetInstructions)
            Dim cLabel As Components.XLabel = CType(Me.Label.Clone, Components.XLabel)
            cSetInstructions.Label = cLabel
            Return cSetInstructions
        End Function
    End Class
End Namespace
