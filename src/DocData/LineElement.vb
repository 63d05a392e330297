' Defines three page elements that inherit DesignElement: a solid divider line, a blank vertical
' spacer, and a labelled number line. Each one lists its editable options in a SmartPropertyGrid
' through GetProperties, and reads and writes the same options as XML through XmlUtilities. In
' AddToDisplayColumn each builds one DisplayElement holding one DisplayRow with a single item,
' then adds that element's height to the column's running height, so elements stack in the order
' they are added. Clone starts from a memberwise copy, replaces members that would otherwise be
' shared, and passes the copy to the base Clone to finish.
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Structures
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid

Namespace DocData

#Region "DividerLineElement"

  ''' <summary>
  ''' Horizontal line drawn across the column width minus the left and right padding. It has no
  ''' text, so the font hooks below do nothing.
  ''' </summary>
  Public Class LineElement : Inherits DesignElement

    Private _myColor As System.Drawing.Color = Drawing.Color.Black
    ''' <summary>
    ''' The custom color editor is forced so that the grid opens the color dialog from the ellipsis
    ''' button.
    ''' </summary>
    <Browsable(True), ForceEditor(), Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))> _
    Public Property MyColor() As System.Drawing.Color
      Get
        Return Me._myColor
      End Get
      Set(ByVal value As System.Drawing.Color)
        Me._myColor = value
      End Set
    End Property

    ''' <summary>
    ''' Line thickness, which layout also uses as the row height. The validator keeps it in the
    ''' range 1 to 10.
    ''' </summary>
    Private _lineWidth As Integer = 1
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)> _
    Public Property LineWidth() As Integer
      Get
        Return Me._lineWidth
      End Get
      Set(ByVal value As Integer)
        Me._lineWidth = value
      End Set
    End Property

    ''' <summary>
    ''' Grid rows bind to properties by name ("MyColor", "LineWidth"), so renaming either property
    ''' means updating these strings too.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
      If propGrid Is Nothing Then
        Throw New ArgumentNullException(NameOf(propGrid))
      End If

      '(parentId, id, label, object, property, description)
      Dim mainCategory As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
      mainCategory.Property.Tag = PropertyTagEnumeration.Category

      Dim prop As PropertyEnumerator = Nothing

      prop = propGrid.AppendProperty(mainCategory, 1, "Color", Me, "MyColor", "")
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."

      prop = propGrid.AppendProperty(mainCategory, 4, "Line Width", Me, "LineWidth", "")
      ' The up/down edit feel lets the user step the width, and the MinMax validator on LineWidth
      ' limits the result.
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "Determines the width of the line."

      ' Padding appends its own rows under the same "Element Options" category.
      Padding.GetProperties(propGrid, mainCategory, "Padding")

    End Sub

    ''' <summary>
    ''' Replaces the base defaults with no horizontal padding, 5 units of vertical padding, and no
    ''' border. Layout therefore adds LineWidth + 10 to the column height.
    ''' </summary>
    Sub New()

      MyBase.New()
      ElementName = "LineElement"
      Name = "Divider Line"
      Padding.Left = 0
      Padding.Right = 0
      Padding.Top = 5
      Padding.Bottom = 5
      Border.LineWidth = 0
      Border.Left = False
      Border.Right = False
      Border.Top = False
      Border.Bottom = False

      OkToPrintForLimited = True
    End Sub

    ''' <summary>
    ''' Worked example: column width 600 and padding 0/0/5/5 give itemWidth 600. With LineWidth 3
    ''' the row is 3 high and the element is 3 + 5 + 5 + 0 = 13, so the column grows by 13.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

      Dim left As Integer = Me.Padding.Left
      Dim right As Integer = Me.Padding.Right

      Dim itemWidth As Integer = column.Width - left - right

      Dim DE As New DisplayElement
      DE.DataElementIndex = Me.Index
      DE.DataSectionIndex = column.SectionIndex
      DE.Width = column.Width
      DE.Padding = Me.Padding
      DE.Border = Me.Border
      DE.OkToPrintForLimited = Me.OkToPrintForLimited


      ' The row starts at the left padding, so the line begins inside the padded area rather than
      ' at the column edge.
      Dim R As New DisplayRow(column.Width, left)

      Dim lineItem As New LineItem(MyColor, itemWidth, LineWidth)
      lineItem.ElementIndex = Me.Index
      lineItem.SectionIndex = column.SectionIndex

      lineItem.SetLocationLeft(R.CurrentLeft, itemWidth)
      lineItem.SetLocationTop(R.CurrentTop)

      ' The row height comes straight from the line thickness, not from the item.
      R.Height = LineWidth
      R.MyItems.Add(lineItem)

      DE.Height += R.Height
      DE.Rows.Add(R)

      ' Vertical padding and both border edges are added only after the row height, giving the
      ' element's full height.
      DE.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)
      column.Height += DE.Height
      column.Elements.Add(DE)

    End Sub

    ''' <summary>
    ''' Has no effect, because the line carries no font.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newFont As System.Drawing.Font)

    End Sub

    ''' <summary>
    ''' Has no effect; the line's color comes only from MyColor.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newColor As System.Drawing.Color)

    End Sub

    ''' <summary>
    ''' Writes the reflected "General" properties and then the padding, wrapped in an element named
    ''' by ElementName. ReadElement reads the same two parts in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      If writer Is Nothing Then
        Throw New ArgumentNullException(NameOf(writer))
      End If

      writer.WriteStartElement(Me.ElementName, "http://www.worksheetmaker.example")

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = Me.Padding.WriteProperties(writer)

      writer.WriteEndElement()
      Return writer
    End Function

    ''' <summary>
    ''' Writes the same content as WriteElement but without the wrapping element, so the caller
    ''' supplies the enclosing node.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      If writer Is Nothing Then
        Throw New ArgumentNullException(NameOf(writer))
      End If

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = Me.Padding.WriteProperties(writer)
      Return writer

    End Function

    ''' <summary>
    ''' A null iterator is ignored here, while the writers throw on a null writer.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

      If iterator Is Nothing Then
        Return
      End If
      XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")
      Me.Padding.ReadProperties(iterator)

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

      If iterator Is Nothing Then
        Return
      End If
      XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")
      Me.Padding.ReadProperties(iterator)

    End Sub

    ''' <summary>
    ''' MemberwiseClone would leave the original and the copy sharing one Padding object, so Padding
    ''' is cloned before the base Clone finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object

      Dim newClone As LineElement = DirectCast(Me.MemberwiseClone(), LineElement)

      newClone.Padding = CType(Me.Padding.Clone(), Properties.Common.PaddingProperties)

      newClone = DirectCast((MyBase.Clone(newClone)), LineElement)
      Return newClone
    End Function

    ''' <summary>
    ''' Has no custom editors: with no Return, it yields the default False for every property id.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean

    End Function

  End Class

#End Region
#Region "LineSpaceElement"

  ''' <summary>
  ''' Blank vertical gap spanning the full column width and painted with the column's background
  ''' color. It has no padding or border by default, so it adds only its row height.
  ''' </summary>
  Public Class LineSpaceElement : Inherits DesignElement

    ''' <summary>
    ''' Gap height in hundredths of an inch, according to the grid comment. It defaults to 10, and
    ''' the validator limits it to 1 to 100.
    ''' </summary>
    Private _height As Integer = 10
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100), Browsable(True)> _
    Public Property MyHeight() As Integer
      Get
        Return Me._height
      End Get
      Set(ByVal value As Integer)
        Me._height = value
      End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

      If propGrid Is Nothing Then
        Throw New ArgumentNullException(NameOf(propGrid))
      End If


      '(parentId, id, label, object, property, description)
      Dim mainCategory As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
      mainCategory.Property.Tag = PropertyTagEnumeration.Category

      Dim prop As PropertyEnumerator = Nothing

      prop = propGrid.AppendProperty(mainCategory, 5, "Height", Me, "MyHeight", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "Sets the height of the line spacing in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 100."

    End Sub

    ''' <summary>
    ''' All padding is zero and the border is off, so the padding and border terms added during
    ''' layout come to 0.
    ''' </summary>
    Sub New()
      MyBase.New()
      ElementName = "LineSpaceElement"
      Name = "Line Space"
      Padding.Left = 0
      Padding.Right = 0
      Padding.Top = 0
      Padding.Bottom = 0
      Border.LineWidth = 0
      Border.Left = False
      Border.Right = False
      Border.Top = False
      Border.Bottom = False

      OkToPrintForLimited = True

    End Sub

    ''' <summary>
    ''' Unlike the other two elements, the row starts at column.Left and the item spans the full
    ''' column.Width. Padding is not subtracted.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

      Dim DE As New DisplayElement
      DE.DataElementIndex = Me.Index
      DE.DataSectionIndex = column.SectionIndex
      DE.Width = column.Width
      DE.Padding = Me.Padding
      DE.Border = Me.Border
      DE.OkToPrintForLimited = Me.OkToPrintForLimited

      Dim x As New DisplayRow(column.Width, column.Left)

      Dim lineSpaceItem As New LineSpaceItem(MyHeight, column.Width)
      ' Copies the column's background color so the gap blends with the column fill.
      lineSpaceItem.BackgroundColor = column.BackgroundColor
      lineSpaceItem.ElementIndex = Me.Index
      lineSpaceItem.SectionIndex = column.SectionIndex

      lineSpaceItem.SetLocationLeft(x.CurrentLeft, column.Width)
      lineSpaceItem.SetLocationTop(x.CurrentTop)

      ' The row height is read from the item rather than from MyHeight, so any unit conversion
      ' done by LineSpaceItem carries through to the layout.
      x.Height = lineSpaceItem.Height
      x.MyItems.Add(lineSpaceItem)

      DE.Height += x.Height
      DE.Rows.Add(x)
      DE.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)

      column.Height += DE.Height
      column.Elements.Add(DE)
    End Sub

    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newFont As System.Drawing.Font)

    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newColor As System.Drawing.Color)

    End Sub

    ''' <summary>
    ''' Only the "General" properties are written, and the readers below read no padding, so padding
    ''' stays at its constructed values across a save and load.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      If writer Is Nothing Then
        Throw New ArgumentNullException(NameOf(writer))
      End If

      writer.WriteStartElement(Me.ElementName, "http://www.worksheetmaker.example")

      writer = XmlUtilities.WriteProperties(writer, Me, "General")

      writer.WriteEndElement()
      Return writer

    End Function

    Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      If writer Is Nothing Then
        Throw New ArgumentNullException(NameOf(writer))
      End If

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator IsNot Nothing Then
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineSpaceElementProperties")
      End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator IsNot Nothing Then
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineSpaceElementProperties")
      End If

    End Sub

    ''' <summary>
    ''' Has no reference members of its own to replace, so the memberwise copy goes straight to the
    ''' base Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object

      Dim newClone As LineSpaceElement = DirectCast(Me.MemberwiseClone(), LineSpaceElement)
      newClone = DirectCast((MyBase.Clone(newClone)), LineSpaceElement)
      Return newClone
    End Function

    Public Overrides Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean

    End Function


  End Class

#End Region
#Region "NumberLineElement"

  ''' <summary>
  ''' Number line with Units segments, starting at StartPoint and stepping by Increment, with
  ''' optional number labels. NumberLineItem.Setup does the geometry.
  ''' </summary>
  Public Class NumberLineElement : Inherits DesignElement

#Region "General Properties"

    ''' <summary>
    ''' Number of units on the line: defaults to 2, and the validator allows 1 to 20.
    ''' </summary>
    Private _units As Integer = 2
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> _
    Public Property Units() As Integer
      Get
        Return Me._units
      End Get
      Set(ByVal value As Integer)
        Me._units = value
      End Set
    End Property

    ''' <summary>
    ''' First value on the line: defaults to 0, and the validator allows -10000 to 10000.
    ''' </summary>
    Private _startPoint As Integer
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -10000, 10000)> _
    Public Property StartPoint() As Integer
      Get
        Return Me._startPoint
      End Get
      Set(ByVal value As Integer)
        Me._startPoint = value
      End Set
    End Property

    ''' <summary>
    ''' Step between units: defaults to 5, and the validator allows 1 to 1000.
    ''' </summary>
    Private _increment As Integer = 5
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)> _
    Public Property Increment() As Integer
      Get
        Return Me._increment
      End Get
      Set(ByVal value As Integer)
        Me._increment = value
      End Set
    End Property

    Private _showUnitNumbers As Boolean = True
    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property ShowUnitNumbers() As Boolean
      Get
        Return _showUnitNumbers
      End Get
      Set(ByVal value As Boolean)
        _showUnitNumbers = value
      End Set
    End Property

#End Region
#Region "Font Properties"

    ''' <summary>
    ''' Display text for the grid's "Font" row, which binds to this string rather than to MyFont.
    ''' The MyFont setter keeps it in step.
    ''' </summary>
    Private _editMyFont As String = String.Empty
    Public Property EditMyFont() As String
      Get
        Return _editMyFont
      End Get
      Set(ByVal value As String)
        _editMyFont = value
      End Set
    End Property

    ''' <summary>
    ''' Set it through MyFont so that EditMyFont is refreshed. This element owns the font and
    ''' disposes it in Dispose.
    ''' </summary>
    Private _myFont As System.Drawing.Font
    <Browsable(True)> _
    Public Property MyFont() As System.Drawing.Font
      Get
        Return Me._myFont
      End Get
      Set(ByVal value As System.Drawing.Font)
        Me._myFont = value
        If _myFont IsNot Nothing Then
          ' Example: a 12-point bold font named X produces "X, 12, Bold".
          EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
        Else
          EditMyFont = String.Empty
        End If
      End Set
    End Property

    Private _numberColor As System.Drawing.Color = Drawing.Color.Black
    <Browsable(True), ForceEditor(), Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))> _
    Public Property NumberColor() As System.Drawing.Color
      Get
        Return Me._numberColor
      End Get
      Set(ByVal value As System.Drawing.Color)
        Me._numberColor = value
      End Set
    End Property

#End Region
#Region "Line Richt"

    Private _lineColor As System.Drawing.Color = Drawing.Color.Black
    <Browsable(True), ForceEditor(), Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))> _
    Public Property LineColor() As System.Drawing.Color
      Get
        Return Me._lineColor
      End Get
      Set(ByVal value As System.Drawing.Color)
        Me._lineColor = value
      End Set
    End Property

    ''' <summary>
    ''' Line thickness; the validator limits it to 1 to 4, which is narrower than LineElement's
    ''' range.
    ''' </summary>
    Private _lineWidth As Integer = 1
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)> _
    Public Property LineWidth() As Integer
      Get
        Return Me._lineWidth
      End Get
      Set(ByVal value As Integer)
        Me._lineWidth = value
      End Set
    End Property

#End Region

    ''' <summary>
    ''' Several rows here share id 1. Every row binds by property name, so property renames must be
    ''' matched in these strings.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

      If propGrid Is Nothing Then
        Throw New ArgumentNullException(NameOf(propGrid))
      End If

      '(parentId, id, label, object, property, description)
      Dim mainCategory As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
      mainCategory.Property.Tag = PropertyTagEnumeration.Category

      Dim prop As PropertyEnumerator = Nothing

      prop = propGrid.AppendProperty(mainCategory, 1, "Units", Me, "Units", "")
      prop.Property.Comment = "Sets the number of units shown on the number line. Valid range: 1 to 20"
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh

      prop = propGrid.AppendProperty(mainCategory, 1, "Start Point", Me, "StartPoint", "")
      prop.Property.Comment = "Sets the first point on the number line. Valid range: -10000 to 10000"
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh

      prop = propGrid.AppendProperty(mainCategory, 1, "Increment", Me, "Increment", "")
      prop.Property.Comment = "Sets the amount by which the number line is incremented. Valid range: 1 to 1000"
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh

      prop = propGrid.AppendProperty(mainCategory, 2, "Show Unit Numbers", Me, "ShowUnitNumbers", "")
      ' The checkbox feel and look show the Boolean as a tick box instead of as text.
      prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      prop.Property.Value.Look = New PropertyCheckboxLook
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "Sets whether the unit numbers are shown on the number line."

      ' The edit-button feel shows an ellipsis on the font text. EditItem handles ButtonEditFont
      ' by opening the font dialog.
      prop = propGrid.AppendProperty(mainCategory, 15, "Font", Me, "EditMyFont", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "The font used to display the number line units. Press the ellipsis button to display the font selection dialog."

      prop = propGrid.AppendProperty(mainCategory, 1, "Color", Me, "NumberColor", "")
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "The color used to display the numbers. Press the ellipsis button to display the color selection dialog."

      prop = propGrid.AppendProperty(mainCategory, 1, "Line Color", Me, "LineColor", "")
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."

      prop = propGrid.AppendProperty(mainCategory, 4, "Line Width", Me, "LineWidth", "")
      prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      prop.Property.Comment = "Determines the width of the line. Valid values: 1 to 4."

      Padding.GetProperties(propGrid, mainCategory, "Padding")

    End Sub

    Sub New()

      MyBase.New()
      ' Assigns through the property so that EditMyFont is filled in from the start.
      MyFont = FontUtilities.GetFullStyleSansSerifFont(12.0F)
      ElementName = "NumberLineElement"
      Name = "Number Line"
      Padding.Left = 0
      Padding.Right = 0
      Padding.Top = 5
      Padding.Bottom = 5
      Border.LineWidth = 0
      Border.Left = False
      Border.Right = False
      Border.Top = False
      Border.Bottom = False

      OkToPrintForLimited = True

    End Sub

    ''' <summary>
    ''' Same width and padding arithmetic as LineElement. The only difference is that the row height
    ''' comes from NumberLineItem.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

      Dim left As Integer = Me.Padding.Left
      Dim right As Integer = Me.Padding.Right

      Dim itemWidth As Integer = column.Width - left - right

      Dim DE As New DisplayElement
      DE.DataElementIndex = Me.Index
      DE.DataSectionIndex = column.SectionIndex
      DE.Width = column.Width
      DE.Padding = Me.Padding
      DE.Border = Me.Border
      DE.OkToPrintForLimited = Me.OkToPrintForLimited

      Dim R As New DisplayRow(column.Width, left)

      Dim numberLineItem As New NumberLineItem(NumberColor, LineColor, itemWidth, LineWidth)
      numberLineItem.ElementIndex = Me.Index
      numberLineItem.SectionIndex = column.SectionIndex
      ' Setup receives the row position and every option. It must run before Height is read on the
      ' next line.
      numberLineItem.Setup(R.CurrentLeft, R.CurrentTop, Units, StartPoint, Increment, ShowUnitNumbers, MyFont)

      R.Height = numberLineItem.Height
      R.MyItems.Add(numberLineItem)

      DE.Height += R.Height
      DE.Rows.Add(R)

      DE.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)
      column.Height += DE.Height
      column.Elements.Add(DE)

    End Sub

    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newFont As System.Drawing.Font)

    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As ApplyFormatChange, ByVal newColor As System.Drawing.Color)

    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      If writer Is Nothing Then
        Throw New ArgumentNullException(NameOf(writer))
      End If

      writer.WriteStartElement(Me.ElementName, "http://www.worksheetmaker.example")

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = Me.Padding.WriteProperties(writer)

      writer.WriteEndElement()
      Return writer
    End Function

    Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

      If writer Is Nothing Then
        Throw New ArgumentNullException(NameOf(writer))
      End If

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = Me.Padding.WriteProperties(writer)
      Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

      If iterator Is Nothing Then
        Return
      End If
      XmlUtilities.ReadProperties(iterator, Me, "General", "MyNumberLineElementProperties")
      Me.Padding.ReadProperties(iterator)

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

      If iterator Is Nothing Then
        Return
      End If
      XmlUtilities.ReadProperties(iterator, Me, "General", "MyNumberLineElementProperties")
      Me.Padding.ReadProperties(iterator)

    End Sub

    ''' <summary>
    ''' After MemberwiseClone, both objects share one font. Giving the copy its own clone lets each
    ''' dispose its font independently, and the setter also refreshes the copy's EditMyFont.
    ''' </summary>
    Public Overrides Function Clone() As Object

      Dim newClone As NumberLineElement = DirectCast(Me.MemberwiseClone(), NumberLineElement)

      newClone.MyFont = CType(Me.MyFont.Clone(), System.Drawing.Font)

      newClone.Padding = CType(Me.Padding.Clone(), Properties.Common.PaddingProperties)

      newClone = DirectCast((MyBase.Clone(newClone)), NumberLineElement)
      Return newClone
    End Function

    ''' <summary>
    ''' Handles only ButtonEditFont and returns True when the font changed. Any other id falls
    ''' through and returns the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean

      Select Case propertyId

        Case Enumerations.PropertyIdEnumeration.ButtonEditFont
          Return Me.EditFont()

      End Select

    End Function

    ''' <summary>
    ''' Opens the font dialog preloaded with the current font and with its color option hidden,
    ''' because NumberColor is edited separately. OK assigns the new font through the setter and
    ''' returns True; any other result returns False. Using disposes the dialog.
    ''' </summary>
    Private Function EditFont() As Boolean

      Using frmFont As New FormFontDialog()
        frmFont.HideColorOption = True
        frmFont.MyFont = MyFont
        If frmFont.ShowDialog() = Windows.Forms.DialogResult.OK Then
          MyFont = frmFont.MyFont
          Return True
        End If
      End Using

    End Function

#Region "IDisposable Support"

    ''' <summary>
    ''' Prevents the font from being disposed twice when Dispose is called repeatedly.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Disposes the font only on the first call, and only when disposing is True. The flag is set
    ''' on either path, and Finally makes sure the base Dispose runs even if disposing the font
    ''' throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
        If Not Me.disposedValue Then
          If disposing Then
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

#End Region


End Namespace
