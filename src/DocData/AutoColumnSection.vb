' Defines the section kind typed SectionTypeEnumeration.AutoColumn, building on Section for its
' elements, border, padding and flags. GetProperties binds its settings to a property grid by
' property name, so the grid edits this instance directly. WriteElement saves the settings
' followed by every element, while WriteOptions saves only the settings, with both flags forced to
' False. ReadElement and ReadOptions load the settings back in the same General, Border, Padding
' order. Clone relies on the Section.Clone overload so the copy does not share elements, border or
' padding with the original.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports Keyoti.RapidSpell
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.DocData

Namespace DocData
    Public Class AutoColumnSection : Inherits Section
        ''' <summary>
        ''' populate passed propGrid with properties of page option object
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            ' Each entry below is bound to Me by a property name given as a string, so renaming
            ' one of those Section properties breaks the binding without a compile error.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim editorPropertyEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Section Options")
            editorPropertyEnumerator.Property.Tag = PropertyTagEnumeration.Category
            Dim editorProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            ' Column Spacing is offered here but ColumnWidth is not, so this kind gives no way to
            ' edit the column split from the grid; the 0 to 100 range in the hint matches the
            ' validator on Section.ColumnSpacing.
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 5, "Column Spacing", Me, "ColumnSpacing", String.Empty)
            editorProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "Sets the spacing between columns in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 2, "Restart Numbering", Me, "RestartNumbering", String.Empty)
            editorProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            editorProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "Specifies whether document-wide numbering is restarted from this section."
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 2, "Begin On New Page", Me, "StartOnNewPage", String.Empty)
            editorProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            editorProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            ' Begin On New Page is tagged DocumentRefresh here, whereas OneColumnSection tags the
            ' same entry ChangePage.
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "Specifies whether section begins at top of new page."
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 1, "Background Color", Me, "BackgroundColor", String.Empty)
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "The color used to display the section background. Press the ellipsis button to display the " _
                & "color selection dialog."
            ' Padding and Border append their own entries under the same Section Options category,
            ' after the section's own entries.
            Me.Padding.GetProperties(propGrid, editorPropertyEnumerator, "Padding")
            Border.GetProperties(propGrid, editorPropertyEnumerator, "Border")
        End Sub

        Public Sub New()
            ' SectionType is set before any write, because both writers name the outer XML element
            ' after it.
            Me.SectionType = SectionTypeEnumeration.AutoColumn
            Me.ColumnType = "(Two Columns Auto-Flow)"
        End Sub
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' The outer element takes the enum member's name, and the General, Border, Padding
            ' order written here is the order ReadElement reads back.
            writer.WriteStartElement(Me.SectionType.ToString, "http://www.zallalor.com")
            writer = ZallaLor.MathResourceStudio5.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            ' Elements get their own wrapper; the first WriteEndElement closes it and the second
            ' closes the section, so an empty DataElements still writes an empty Elements node.
            writer.WriteStartElement("Elements", "http://www.zallalor.com")
            For Each element As Element In Me.DataElements
                writer = element.WriteElement(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.SectionType.ToString, "http://www.zallalor.com")
            ' The two flags are written as False, and the section's own values are put back
            ' once the options are written.
            Dim savedRestartNumbering As Boolean = Me.RestartNumbering
            Dim savedStartOnNewPage As Boolean = Me.StartOnNewPage
            Me.RestartNumbering = False
            Me.StartOnNewPage = False
            ' The Finally block restores both flags even when a write throws, so a failed save
            ' never leaves the live section with them cleared.
            Try
                writer = ZallaLor.MathResourceStudio5.XmlUtilities.WriteProperties(writer, Me, "General")
                writer = Me.Border.WriteProperties(writer)
                writer = Me.Padding.WriteProperties(writer)
            Finally
                Me.RestartNumbering = savedRestartNumbering
                Me.StartOnNewPage = savedStartOnNewPage
            End Try
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' A Nothing iterator is ignored and current values stay; ReadOptions passes the
                ' same key string, so both paths load the same settings.
                ZallaLor.MathResourceStudio5.XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnAutoProperties")
                Me.Border.ReadProperties(iterator)
                Me.Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ZallaLor.MathResourceStudio5.XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnAutoProperties")
                Me.Border.ReadProperties(iterator)
                Me.Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies every field, including the references to DataElements, Border
            ' and Padding, which the overload then swaps for copies; Index and the active indices
            ' are copied as they are.
            Dim copySection As Section = DirectCast(Me.MemberwiseClone, Section)
            copySection = Me.Clone(copySection)
            Return copySection
        End Function

    End Class
End Namespace
