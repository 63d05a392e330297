' Holds the settings of a fraction line element (a number line split into units and unit
' fractions) and lays it out as a single display row. Units, start point, fraction, number
' display, font, colours and line width are edited in the property grid, with validators limiting
' the numbers. AddToDisplayColumn hands these values to one FractionLineItem, whose height sets
' the row height. Only the General properties and Padding are saved and loaded. Border is switched
' off in the constructor and has no grid rows.
Imports System.Resources
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio5.Properties.Editors
Imports ZallaLor.MathResourceStudio5.Properties.Common
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Structures

Namespace DocData
    Public Class FractionLineElement
        Inherits DesignElement

        ''' <summary>
        ''' Number of units on the line. The grid validator allows 1 to 10, but the setter stores
        ''' any value it is given.
        ''' </summary>
        Private _units As Integer = 2
        ''' <summary>
        ''' First point on the line, 0 unless set. The grid validator allows -1000 to 1000.
        ''' </summary>
        Private _startPoint As Integer
        ''' <summary>
        ''' Unit fraction passed to FractionLineItem.Setup. The grid validator allows 1 to 12.
        ''' </summary>
        Private _fraction As Integer = 5
        Private _showUnitNumbers As Boolean = True
        ''' <summary>
        ''' Description of MyFont shown in the grid's Font row. It is kept current by the MyFont
        ''' setter, and storing a string here does not change the font.
        ''' </summary>
        Private _editMyFont As String = String.Empty
        Private _myFont As System.Drawing.Font
        Private _myNumberColor As System.Drawing.Color = Color.Black
        Private _lineColor As System.Drawing.Color = Color.Black
        Private _lineWidth As Integer = 1

        <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 10)> _
        Public Property Units() As Integer
            Get
                Return _units
            End Get
            Set(ByVal Value As Integer)
                _units = Value
            End Set
        End Property

        <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -1000, 1000)> _
        Public Property StartPoint() As Integer
            Get
                Return _startPoint
            End Get
            Set(ByVal Value As Integer)
                _startPoint = Value
            End Set
        End Property

        <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 12)> _
        Public Property Fraction() As Integer
            Get
                Return _fraction
            End Get
            Set(ByVal Value As Integer)
                _fraction = Value
            End Set
        End Property

        <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
        Public Property ShowUnitNumbers() As Boolean
            Get
                Return _showUnitNumbers
            End Get
            Set(ByVal Value As Boolean)
                _showUnitNumbers = Value
            End Set
        End Property

        Public Property EditMyFont() As String
            Get
                Return _editMyFont
            End Get
            Set(ByVal Value As String)
                _editMyFont = Value
            End Set
        End Property

        <Browsable(True)> _
        Public Property MyFont() As System.Drawing.Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As System.Drawing.Font)
                ' Each font assignment rebuilds EditMyFont as "Name, Size, Style", or clears it
                ' when the font is Nothing.
                _myFont = Value
                If Not _myFont Is Nothing Then
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                Else
                    EditMyFont = String.Empty
                End If
            End Set
        End Property

        <Browsable(True), VisualHint.SmartPropertyGrid.ForceEditorAttribute(), Editor(GetType(EditorColor), GetType(UITypeEditor))> _
        Public Property MyNumberColor() As System.Drawing.Color
            Get
                Return _myNumberColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _myNumberColor = Value
            End Set
        End Property

        <Browsable(True), VisualHint.SmartPropertyGrid.ForceEditorAttribute(), Editor(GetType(EditorColor), GetType(UITypeEditor))> _
        Public Property LineColor() As System.Drawing.Color
            Get
                Return _lineColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _lineColor = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed to FractionLineItem as the stroke width. The grid restricts it to 1 to 4 with an
        ''' up-down editor.
        ''' </summary>
        <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 4)> _
        Public Property LineWidth() As Integer
            Get
                Return _lineWidth
            End Get
            Set(ByVal Value As Integer)
                _lineWidth = Value
            End Set
        End Property


        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            ' Lists the element's rows under one root category, each tagged DocumentRefresh. Only
            ' Padding is added from the shared properties, so there are no border rows.
            Dim rootEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            rootEnumerator.Property.Tag = PropertyTagEnumeration.Category

            Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Units", Me, "Units", "")
            pe.Property.Comment = "Sets the number of units shown on the fraction line. Valid range: 1 to 10"
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Start Point", Me, "StartPoint", "")
            pe.Property.Comment = "Sets the first point on the fraction line. Valid range: 1000 to +1000"
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Fraction", Me, "Fraction", "")
            pe.Property.Comment = "Sets the unit fraction. Valid range: 1 to 12"
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            ' Shown as a checkbox, so the Boolean is toggled directly in the grid.
            pe = propGrid.AppendProperty(rootEnumerator, 2, "Show Unit Numbers", Me, "ShowUnitNumbers", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "Sets whether the unit numbers are shown on the fraction line."

            ' Bound to the EditMyFont string. The edit button opens the font dialog through
            ' EditItem.
            pe = propGrid.AppendProperty(rootEnumerator, 15, "Font", Me, "EditMyFont", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "The font used to display the fraction line units. Press the ellipsis button to display the font selection dialog."

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Color", Me, "MyNumberColor", "")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "The color used to display the numbers. Press the ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(rootEnumerator, 1, "Line Color", Me, "LineColor", "")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(rootEnumerator, 4, "Line Width", Me, "LineWidth", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "Determines the width of the line. Valid values: 1 to 4."

            Padding.GetProperties(propGrid, rootEnumerator, "Padding")
        End Sub

        Public Sub New()
            ' Goes through the MyFont setter so that EditMyFont is filled at once.
            MyFont = FontUtilities.GetFullStyleSansSerifFont(12)
            ElementName = "FractionLineElement"
            Name = "Fraction Line"
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 5
            Padding.Bottom = 5
            ' All four sides are turned off and the width is 0. Because Border is neither shown in
            ' the grid nor written to XML, these stay the element's border settings.
            Border.LineWidth = 0
            Border.Left = False
            Border.Right = False
            Border.Top = False
            Border.Bottom = False
            OkToPrintForLimited = True
        End Sub

        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim w As Integer = column.Width
            Dim padLeft As Integer = Padding.Left
            Dim padRight As Integer = Padding.Right
            ' Border width is left out here. For example, a column 400 wide with padding 0 gives
            ' the item a width of 400.
            Dim padWidth As Integer = w - padLeft - padRight
            Dim dspElement As New DisplayElement
            dspElement.DataElementIndex = Index
            dspElement.DataSectionIndex = column.SectionIndex
            dspElement.Width = column.Width
            dspElement.Padding = Padding
            dspElement.Border = Border
            dspElement.OkToPrintForLimited = OkToPrintForLimited
            ' The row is as wide as the whole column, with its left edge offset by the left
            ' padding.
            Dim dr As New DisplayRow(column.Width, padLeft)
            Dim item As New FractionLineItem(MyNumberColor, LineColor, padWidth, LineWidth)
            item.ElementIndex = Index
            item.SectionIndex = column.SectionIndex
            ' Setup receives the row's position and all line settings. The item works out its own
            ' Height, which becomes the row height.
            item.Setup(dr.CurrentLeft, dr.CurrentTop, Units, StartPoint, Fraction, ShowUnitNumbers, MyFont)
            dr.Height = item.Height
            dr.MyItems.Add(item)
            dspElement.Height += dr.Height
            dspElement.Rows.Add(dr)
            ' The element height is the item height plus the top and bottom padding. For example,
            ' an item height of 40 with padding 5/5 gives 50, which is then added to the column
            ' height.
            dspElement.Height += (Padding.Top + Padding.Bottom + Border.LineWidth * 2)
            column.Height += dspElement.Height
            column.Elements.Add(dspElement)
        End Sub

        ''' <summary>
        ''' Left empty, so document-wide font changes leave this element unchanged.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As System.Drawing.Font)
        End Sub

        ''' <summary>
        ''' Left empty, so document-wide colour changes do not touch the number or line colours.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As System.Drawing.Color)
        End Sub

        Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Writes the General properties, then Padding, inside an element named by ElementName,
            ' in the same order ReadElement expects.
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Same content as WriteElement but without its own enclosing element.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Padding.WriteProperties(writer)
            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                ' Reads General properties, then Padding. ReadOptions performs the same steps.
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyFractionLineElementProperties")
                Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyFractionLineElementProperties")
                Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Function Clone() As Object
            ' After the shallow copy, the font and padding are given separate copies before the
            ' result goes through the base Clone overload.
            Dim tmp As FractionLineElement = DirectCast(MemberwiseClone(), FractionLineElement)
            tmp.MyFont = DirectCast(MyFont.Clone, System.Drawing.Font)
            tmp.Padding = DirectCast(Padding.Clone(), PaddingProperties)
            Return DirectCast(Clone(tmp), FractionLineElement)
        End Function

        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
            ' Only the font button is handled here. Any other id returns the default False.
            Select Case propertyId
                Case PropertyIdEnumeration.ButtonEditFont
                    Return EditFont()
            End Select
        End Function

        Private Function EditFont() As Boolean
            Using dialog As New FormFontDialog
            ' The colour choice is hidden because the number and line colours have their own rows.
            ' Confirming the dialog sets MyFont and returns True, while cancelling returns False.
            dialog.HideColorOption = True
            dialog.MyFont = MyFont
            If dialog.ShowDialog = DialogResult.OK Then
                MyFont = dialog.MyFont
                Return True
            End If
            End Using
        End Function

#Region " IDisposable Support "
        ''' <summary>
        ''' Makes a repeated Dispose call skip the font disposal.
        ''' </summary>
        Private disposedValue As Boolean 'To detect redundant calls

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If Not Me.disposedValue Then
                    If disposing Then
                        ' The font is disposed only on an explicit dispose, and the base Dispose
                        ' runs in the Finally block whatever happens here.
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
