' Defines the two-column section kind, a Section subclass typed SectionTypeEnumeration.TwoColumn.
' It is the only section kind here whose grid offers both Column Spacing and Column Width Percent.
' GetProperties binds those and the flags, color, padding and border to the grid by property name.
' WriteElement writes the settings followed by every element inside an Elements wrapper, and
' WriteOptions writes the settings alone with both flags forced to False. ReadElement and
' ReadOptions read the settings back, and Clone pairs MemberwiseClone with the Section.Clone
' overload so the copy gets its own elements, border and padding.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports Keyoti.RapidSpell
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.DocData

Namespace DocData
    Public Class TwoColumnSection : Inherits Section

        ''' <summary>
        ''' populate passed propGrid with properties of page option object
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            ' Every entry is bound to Me by a property name given as a string, so the names passed
            ' must stay in step with the Section properties.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim editorPropertyEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Section Options")
            editorPropertyEnumerator.Property.Tag = PropertyTagEnumeration.Category
            Dim editorProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 5, "Column Spacing", Me, "ColumnSpacing", String.Empty)
            editorProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "Sets the spacing between columns in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."
            ' Going by the hint, a value of 60 gives the first column 60 percent of the width left
            ' after the spacing and the second column 40; the grid validator limits the value to
            ' 20 through 80.
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 5, "Column Width Percent", Me, "ColumnWidth", String.Empty)
            editorProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "Sets the width of the first column as a percentage of the page width less the column spacing. The second column is sized accordingly. Valid range is 20% to 80%."
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 2, "Restart Numbering", Me, "RestartNumbering", String.Empty)
            editorProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            editorProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "Specifies whether document-wide numbering is restarted from this section."
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 2, "Begin On New Page", Me, "StartOnNewPage", String.Empty)
            editorProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            editorProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "Specifies whether section begins at top of new page."
            editorProperty = propGrid.AppendProperty(editorPropertyEnumerator, 1, "Background Color", Me, "BackgroundColor", String.Empty)
            editorProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            editorProperty.Property.Comment = "The color used to display the section background. Press the ellipsis button to display the " _
                & "color selection dialog."
            ' Padding and Border add their own entries under the same Section Options category.
            Me.Padding.GetProperties(propGrid, editorPropertyEnumerator, "Padding")
            Border.GetProperties(propGrid, editorPropertyEnumerator, "Border")
        End Sub

        Public Sub New()
            ' SectionType is set here because both writers name the outer XML element after it.
            Me.SectionType = SectionTypeEnumeration.TwoColumn
            Me.ColumnType = "(Two Columns)"
        End Sub

        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' The General, Border, Padding order written here is the order ReadElement expects.
            writer.WriteStartElement(Me.SectionType.ToString, "http://www.zallalor.com")
            writer = ZallaLor.MathResourceStudio5.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            ' The first WriteEndElement closes the Elements wrapper and the second closes the
            ' section, so a section with no elements still writes an empty Elements node.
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
            ' Both flags are written as False, and the section's own values are put back once
            ' the options are written. No elements are written here.
            Dim savedRestartNumbering As Boolean = Me.RestartNumbering
            Dim savedStartOnNewPage As Boolean = Me.StartOnNewPage
            Me.RestartNumbering = False
            Me.StartOnNewPage = False
            ' The Finally block restores both flags even if writing throws, so the live section
            ' never keeps the forced False values.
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
                ' same key string, so both paths read the same settings.
                ZallaLor.MathResourceStudio5.XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnProperties")
                Me.Border.ReadProperties(iterator)
                Me.Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ZallaLor.MathResourceStudio5.XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnProperties")
                Me.Border.ReadProperties(iterator)
                Me.Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone leaves the copy sharing DataElements, Border and Padding with this
            ' section; the Section.Clone overload then replaces all three with copies.
            Dim copySection As Section = DirectCast(Me.MemberwiseClone, Section)
            copySection = Me.Clone(copySection)
            Return copySection
        End Function

    End Class
End Namespace
