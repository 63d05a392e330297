' Saves an object's browsable public properties as XML property elements and loads them back
' through reflection, and supplies the writers, header, application block and loaded documents
' that document files are built from. WriteProperties emits name, type and value attributes in
' that order, and the ReadProperties overloads read them back by position, converting each value
' by the type of the matching property rather than the stored type attribute. Font and color
' values held as base64 binary-serialized data go through DeserializeFontObject or
' DeserializeColorObject, whose nested binder allows only four drawing types. DataFileTypeIsMatch
' relies on the six-element ApplicationInfo block that WriteApplicationInfo produces.
#Region "Imports"

Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml

#End Region

''' <summary>
''' Holds no mutable state; every member works only on the writer, navigator, stream or object
''' passed in, plus the shared namespace constant.
''' </summary>
Friend Module XmlUtilities

    ''' <summary>
    ''' The XML namespace of the elements a document file is written in.
    ''' </summary>
    Public Const XmlSchemaURI As String = "http://www.zallalor.com"

#Region "Write properties"


    ''' <summary>
    '''     Used to write element properties to the open xml file stream.
    ''' </summary>
    Public Function WriteProperties(writer As XmlTextWriter, properties As Object, prefix As String) As XmlTextWriter

        ' Reflects over the properties of the runtime type of properties and writes one property
        ' element per browsable property with name, type and value attributes in that order. The
        ' ReadProperties overloads read those attributes by position, so the order must stay name,
        ' type, value. The same writer is returned so calls can be chained.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        ' These typed holders are reused across loop iterations; each case overwrites the one it
        ' needs before writing it.
        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As Color = Nothing

        Try
            Dim propertyType As String = String.Empty

            ' Under VB string comparison Nothing equals String.Empty, so both skip the wrapper
            ' element; otherwise all property elements are nested inside an element named by
            ' prefix in the document namespace, which the prefixed ReadProperties overloads look
            ' up.
            If prefix <> String.Empty Then

                Try

                    writer.WriteStartElement(prefix, XmlSchemaURI)

                Catch ex As InvalidOperationException

                    ' If the writer's state does not allow a new element here, nothing is written
                    ' and the writer is handed back unchanged.
                    Return writer

                End Try

            End If

            ' GetProperties returns the public instance and static properties of the runtime type,
            ' including inherited ones, in no guaranteed order.
            Dim pinfos As PropertyInfo() = properties.[GetType]().GetProperties()

            For Each pinfo As PropertyInfo In pinfos

                ' IsBrowsable returns False for a property with no BrowsableAttribute, so only
                ' properties explicitly marked Browsable(True) are saved.
                If XmlUtilities.IsBrowsable(pinfo) Then

                    ' The switch uses the short type name, so any type named Image, Font or Color
                    ' matches whatever namespace it is in.
                    propertyType = pinfo.PropertyType.Name

                    Select Case propertyType
                        Case "Image"

                            '' Write the image
                            writer.WriteStartElement("property")
                            writer.WriteAttributeString("name", pinfo.Name)
                            writer.WriteAttributeString("type", pinfo.PropertyType.Name)

                            propertyImage = DirectCast(pinfo.GetValue(properties, Nothing), Image)

                            ' The image is stored inline as base64 text and restored on load with
                            ' ImageFromBase64String.
                            writer.WriteAttributeString("value", ImageUtilities.ImageToBase64String(propertyImage))

                            writer.WriteEndElement()

                        Case "Font"

                            '' Write font
                            writer.WriteStartElement("property")
                            writer.WriteAttributeString("name", pinfo.Name)
                            writer.WriteAttributeString("type", pinfo.PropertyType.Name)

                            propertyFont = DirectCast(pinfo.GetValue(properties, Nothing), Font)

                            ' Text written here is parsed back by GetFontFromString when it lacks
                            ' the binary-serialization prefix checked on load.
                            writer.WriteAttributeString("value", FontUtilities.GetStringFromFont(propertyFont))

                            writer.WriteEndElement()

                        Case "Color"

                            '' Write color
                            writer.WriteStartElement("property")
                            writer.WriteAttributeString("name", pinfo.Name)
                            writer.WriteAttributeString("type", pinfo.PropertyType.Name)

                            propertyColor = DirectCast(pinfo.GetValue(properties, Nothing), Color)

                            ' Stored as the signed 32-bit ARGB integer: opaque red becomes -65536,
                            ' and Color.FromArgb turns that number back into the same color on
                            ' load.
                            writer.WriteAttributeString("value", CStr(propertyColor.ToArgb))

                            writer.WriteEndElement()

                        Case "String", "Int32", "Int64", "Boolean"

                            writer.WriteStartElement("property")
                            writer.WriteAttributeString("name", pinfo.Name)
                            writer.WriteAttributeString("type", pinfo.PropertyType.Name)

                            ' CStr writes Booleans as True or False and integers as decimal
                            ' digits, which CBool, Integer.TryParse and CLng accept when reading.
                            writer.WriteAttributeString("value", CStr(pinfo.GetValue(properties, Nothing)))

                            writer.WriteEndElement()

                        Case "Decimal", "Single", "Double"

                            writer.WriteStartElement("property")
                            writer.WriteAttributeString("name", pinfo.Name)
                            writer.WriteAttributeString("type", pinfo.PropertyType.Name)

                            writer.WriteAttributeString("value", CStr(pinfo.GetValue(properties, Nothing)))

                            writer.WriteEndElement()

                        Case Else

                            '' Must be an enumeration
                            If pinfo.PropertyType.IsEnum Then

                                '' All enumerations are stored as integers

                                writer.WriteStartElement("property")
                                writer.WriteAttributeString("name", pinfo.Name)
                                writer.WriteAttributeString("type", pinfo.PropertyType.Name)

                                writer.WriteAttributeString("value", CStr(pinfo.GetValue(properties, Nothing)))

                                writer.WriteEndElement()

                            End If

                    End Select

                End If

            Next

            ' Closes the wrapper opened at the top; this test must match the one guarding that
            ' WriteStartElement so the elements stay paired.
            If prefix <> String.Empty Then
                writer.WriteEndElement()
            End If

        Catch ex As IOException

            ' IO failures are reported to the user and not rethrown; the caller still receives the
            ' writer.
            Utilities.ShowErrorMessage(ex.Message)

        End Try

        Return writer

    End Function

#End Region

#Region "Read properties"

    Public Sub ReadProperties(iterator As XPath.XPathNodeIterator, properties As Object, prefix As String)

        ' Finds the first child named prefix in the document namespace under the iterator's
        ' current node and walks its element children as property elements. The conversion is
        ' chosen by the matching property's type on properties, and a stored name with no matching
        ' property is ignored.
        If iterator Is Nothing Then
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        Dim propertyName As String = String.Empty
        Dim propertyValue As String = String.Empty
        Dim propertyType As String = String.Empty

        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As Color = Nothing

        Dim iterator1 As XPath.XPathNodeIterator = iterator.Current.SelectChildren(prefix, XmlSchemaURI)
        ' Only the first element with this name is used; later siblings with the same name are not
        ' read.
        iterator1.MoveNext()

        Dim properties_iterator As XPath.XPathNodeIterator = iterator1.Current.SelectChildren(XPath.XPathNodeType.Element)


        If properties_iterator.Count > 0 Then

            While properties_iterator.MoveNext()

                ' Each property is converted inside its own Try, so an InvalidCastException skips
                ' only that property and the loop continues; other exception types are not caught
                ' here and leave the method.
                Try

                    Dim integerValue As Integer

                    '' Property setter/getter reflection

                    properties_iterator.Current.MoveToFirstAttribute()

                    propertyName = properties_iterator.Current.Value  ' name

                    properties_iterator.Current.MoveToNextAttribute()
                    properties_iterator.Current.MoveToNextAttribute()

                    propertyValue = properties_iterator.Current.Value ' value

                    ' Returns the shared navigator to the property element so the iterator
                    ' continues from the right node.
                    properties_iterator.Current.MoveToParent()

                    Dim propertyInfo As PropertyInfo = properties.[GetType]().GetProperty(propertyName)

                    If propertyInfo IsNot Nothing Then

                        propertyType = propertyInfo.PropertyType.Name

                        Select Case propertyType
                            Case "Image"
                                'Background image for this element property is stored as base 64 string
                                propertyImage = ImageUtilities.ImageFromBase64String(propertyValue)

                                propertyInfo.SetValue(properties, propertyImage, Nothing)
                            Case "Font"
                                ' A value starting with this seven-character prefix is taken as a
                                ' base64 binary-serialized Font and sent to DeserializeFontObject;
                                ' any other value, including one of six characters or fewer, is
                                ' parsed by GetFontFromString.
                                If propertyValue.Length > 6 AndAlso propertyValue.Substring(0, 7) = "AAEAAAD" Then
                                    propertyFont = DeserializeFontObject(propertyValue)
                                Else
                                    propertyFont = FontUtilities.GetFontFromString(propertyValue)
                                End If

                                propertyInfo.SetValue(properties, propertyFont, Nothing)
                            Case "Color"
                                ' Example: -65536 has six characters, so it goes straight to
                                ' FromArgb; -16777216 is longer but fails the prefix test and also
                                ' reaches FromArgb. Only prefixed values are binary-deserialized.
                                If propertyValue.Length > 6 Then
                                    If propertyValue.Substring(0, 7) = "AAEAAAD" Then
                                        propertyColor = DeserializeColorObject(propertyValue)
                                    Else
                                        propertyColor = Color.FromArgb(CInt(propertyValue))
                                    End If
                                Else
                                    propertyColor = Color.FromArgb(CInt(propertyValue))
                                End If

                                propertyInfo.SetValue(properties, propertyColor, Nothing)
                            Case "String"

                                propertyInfo.SetValue(properties, propertyValue, Nothing)
                            Case "Int32"

                                ' Non-numeric text leaves the property at its current value
                                ' instead of throwing.
                                If Integer.TryParse(propertyValue, integerValue) Then
                                    propertyInfo.SetValue(properties, integerValue, Nothing)
                                End If
                            Case "Int64"

                                ' CLng on non-numeric text throws InvalidCastException, which the
                                ' catch below turns into skipping this property.
                                propertyInfo.SetValue(properties, CLng(propertyValue), Nothing)
                            Case "Decimal"

                                ' Decimals are parsed by DecimalStringToInvariantDecimal rather
                                ' than CDec.
                                propertyInfo.SetValue(properties, Utilities.DecimalStringToInvariantDecimal(propertyValue), Nothing)

                            Case "Single"
                                propertyInfo.SetValue(properties, CSng(propertyValue), Nothing)
                            Case "Boolean"

                                ' CBool accepts True or False text; other text it cannot parse
                                ' throws InvalidCastException and the property is skipped.
                                propertyInfo.SetValue(properties, CBool(propertyValue), Nothing)
                            Case Else

                                '' Must be an enumeration
                                If propertyInfo.PropertyType.IsEnum Then

                                    '' All enumerations are stored as integers

                                    Try

                                        ' Numeric text sets the enum from its integer; text such
                                        ' as a member name makes CInt throw InvalidCastException,
                                        ' which hands the value to GetStringToEnumeration.
                                        propertyInfo.SetValue(properties, CInt(propertyValue), Nothing)

                                    Catch ex As System.InvalidCastException

                                        propertyInfo.SetValue(properties, GetStringToEnumeration(propertyInfo, propertyValue), Nothing)

                                    End Try


                                End If

                        End Select

                    End If

                Catch ex As InvalidCastException

                End Try

            End While

        End If

    End Sub

    Public Sub ReadProperties(iterator As XPath.XPathNodeIterator, properties As Object, prefix As String, altPrefix As String)

        ' Reads the same way as the overload above, except that when no child named prefix exists
        ' the child named altPrefix is used, so elements saved under either name load.
        If iterator Is Nothing Then
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        Dim propertyName As String = String.Empty
        Dim propertyValue As String = String.Empty
        Dim propertyType As String = String.Empty

        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As Color = Nothing

        Dim iterator1 As XPath.XPathNodeIterator = iterator.Current.SelectChildren(prefix, XmlSchemaURI)
        iterator1.MoveNext()

        ' Count is the number of matching children, so altPrefix is tried only when prefix matches
        ' nothing; there is no further fallback if both are absent.
        If iterator1.Count < 1 Then
            iterator1 = iterator.Current.SelectChildren(altPrefix, XmlSchemaURI)
            iterator1.MoveNext()
        End If

        Dim properties_iterator As XPath.XPathNodeIterator = iterator1.Current.SelectChildren(XPath.XPathNodeType.Element)


        If properties_iterator.Count > 0 Then

            While properties_iterator.MoveNext()

                Try

                    Dim integerValue As Integer

                    '' Property setter/getter reflection

                    properties_iterator.Current.MoveToFirstAttribute()

                    propertyName = properties_iterator.Current.Value  ' name

                    properties_iterator.Current.MoveToNextAttribute()
                    properties_iterator.Current.MoveToNextAttribute()

                    propertyValue = properties_iterator.Current.Value ' value

                    properties_iterator.Current.MoveToParent()

                    Dim propertyInfo As PropertyInfo = properties.[GetType]().GetProperty(propertyName)

                    If propertyInfo IsNot Nothing Then

                        propertyType = propertyInfo.PropertyType.Name

                        Select Case propertyType
                            Case "Image"

                                '' Image is stored as base 64 string
                                propertyImage = ImageUtilities.ImageFromBase64String(propertyValue)
                                propertyInfo.SetValue(properties, propertyImage, Nothing)
                            Case "Font"

                                ' Unlike the overload above, a Font value of six characters or
                                ' fewer is not parsed at all and the property keeps its current
                                ' font.
                                If propertyValue.Length > 6 Then

                                    If propertyValue.Substring(0, 7) = "AAEAAAD" Then
                                        propertyFont = DeserializeFontObject(propertyValue)
                                    Else
                                        propertyFont = FontUtilities.GetFontFromString(propertyValue)
                                    End If

                                    propertyInfo.SetValue(properties, propertyFont, Nothing)

                                End If

                            Case "Color"

                                If propertyValue.Length > 6 Then
                                    If propertyValue.Substring(0, 7) = "AAEAAAD" Then
                                        propertyColor = DeserializeColorObject(propertyValue)
                                    Else
                                        propertyColor = Color.FromArgb(CInt(propertyValue))
                                    End If
                                Else
                                    propertyColor = Color.FromArgb(CInt(propertyValue))
                                End If

                                propertyInfo.SetValue(properties, propertyColor, Nothing)
                            Case "String"

                                propertyInfo.SetValue(properties, propertyValue, Nothing)
                            Case "Int32"

                                If Integer.TryParse(propertyValue, integerValue) Then
                                    propertyInfo.SetValue(properties, integerValue, Nothing)
                                End If

                            Case "Int64"

                                propertyInfo.SetValue(properties, CLng(propertyValue), Nothing)
                            Case "Decimal"
                                propertyInfo.SetValue(properties, Utilities.DecimalStringToInvariantDecimal(propertyValue), Nothing)
                            Case "Single"
                                propertyInfo.SetValue(properties, CSng(propertyValue), Nothing)
                            Case "Boolean"
                                propertyInfo.SetValue(properties, CBool(propertyValue), Nothing)
                            Case Else

                                '' Must be an enumeration
                                If propertyInfo.PropertyType.IsEnum Then

                                    '' All enumerations are stored as integers

                                    Try
                                        ' A member name instead of a number makes CInt throw
                                        ' InvalidCastException and falls back to
                                        ' GetStringToEnumeration.
                                        propertyInfo.SetValue(properties, CInt(propertyValue), Nothing)
                                    Catch ex As System.InvalidCastException

                                        propertyInfo.SetValue(properties, GetStringToEnumeration(propertyInfo, propertyValue), Nothing)

                                    End Try

                                End If

                        End Select

                    End If

                Catch ex As InvalidCastException

                End Try

            End While

        End If

    End Sub

    Private Function GetStringToEnumeration(propertyInfo As Reflection.PropertyInfo, propertyValue As String) As Object

        ' Resolves enum names only for the Columns and Numbering properties of a type named
        ' AnswerBank, all names compared case-insensitively; every other property, and any text
        ' Enum.Parse rejects with ArgumentException, yields Nothing.
        Dim value As Object = Nothing

        If propertyInfo.DeclaringType.Name.ToLower = "answerbank" Then

            If propertyInfo.Name.ToLower = "columns" Then

                Try

                    ' Enum.Parse here is case-sensitive and accepts a member name or a
                    ' comma-separated list of names.
                    Dim columns As MathResourceStudio5.Enumerations.AnswerBankColumnsEnumeration = CType(System.Enum.Parse(GetType(MathResourceStudio5.Enumerations.AnswerBankColumnsEnumeration), propertyValue), MathResourceStudio5.Enumerations.AnswerBankColumnsEnumeration)

                    Return columns

                Catch ex As ArgumentException

                End Try

            ElseIf propertyInfo.Name.ToLower = "numbering" Then

                Try
                    Dim numbering As Enumerations.AnswerBankNumberingEnumeration

                    ' Two descriptive labels are mapped by hand; for example, Uppercase Alphabetic
                    ' lowercases to uppercase alphabetic and becomes Uppercase. Any other text
                    ' goes to the case-sensitive Enum.Parse.
                    Select Case propertyValue.ToLower

                        Case "lowercase alphabetic"

                            numbering = MathResourceStudio5.Enumerations.AnswerBankNumberingEnumeration.Lowercase

                        Case "uppercase alphabetic"

                            numbering = MathResourceStudio5.Enumerations.AnswerBankNumberingEnumeration.Uppercase

                        Case Else

                            numbering = CType(System.Enum.Parse(GetType(MathResourceStudio5.Enumerations.AnswerBankNumberingEnumeration), propertyValue), MathResourceStudio5.Enumerations.AnswerBankNumberingEnumeration)
                    End Select

                    Return numbering

                Catch ex As ArgumentException

                End Try

            End If

        End If

        Return value

    End Function

    Public Sub ReadProperties(iterator As XPath.XPathNodeIterator, properties As Object)

        ' Reads property elements that are direct children of the iterator's current node, with no
        ' prefix lookup. It has fewer fallbacks than the other overloads: fonts always go through
        ' GetFontFromString, colors through Color.FromArgb, Int32 through CInt, and enums only
        ' from integer text.
        If iterator Is Nothing Then
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        Dim propertyName As String = String.Empty
        Dim propertyValue As String = String.Empty
        Dim propertyType As String = String.Empty

        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As Color = Nothing

        Dim properties_iterator As XPath.XPathNodeIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)


        If properties_iterator.Count > 0 Then

            While properties_iterator.MoveNext()

                Try

                    '' Property setter/getter reflection

                    properties_iterator.Current.MoveToFirstAttribute()

                    propertyName = properties_iterator.Current.Value  ' name

                    properties_iterator.Current.MoveToNextAttribute()
                    properties_iterator.Current.MoveToNextAttribute()

                    propertyValue = properties_iterator.Current.Value ' value

                    properties_iterator.Current.MoveToParent()

                    Dim propertyInfo As PropertyInfo = properties.[GetType]().GetProperty(propertyName)

                    If propertyInfo IsNot Nothing Then

                        propertyType = propertyInfo.PropertyType.Name

                        Select Case propertyType
                            Case "Image"

                                '' Image is stored as base 64 string
                                propertyImage = ImageUtilities.ImageFromBase64String(propertyValue)
                                propertyInfo.SetValue(properties, propertyImage, Nothing)
                            Case "Font"
                                propertyFont = FontUtilities.GetFontFromString(propertyValue)
                                propertyInfo.SetValue(properties, propertyFont, Nothing)
                            Case "Color"

                                propertyColor = Color.FromArgb(CInt(propertyValue))
                                propertyInfo.SetValue(properties, propertyColor, Nothing)
                            Case "String"

                                propertyInfo.SetValue(properties, propertyValue, Nothing)
                            Case "Int32"

                                ' Non-numeric text throws InvalidCastException, so the property is
                                ' skipped and keeps its current value.
                                propertyInfo.SetValue(properties, CInt(propertyValue), Nothing)
                            Case "Int64"

                                propertyInfo.SetValue(properties, CLng(propertyValue), Nothing)
                            Case "Decimal"
                                propertyInfo.SetValue(properties, Utilities.DecimalStringToInvariantDecimal(propertyValue), Nothing)
                            Case "Single"
                                propertyInfo.SetValue(properties, CSng(propertyValue), Nothing)
                            Case "Boolean"
                                propertyInfo.SetValue(properties, CBool(propertyValue), Nothing)
                            Case Else

                                '' Must be an enumeration
                                If propertyInfo.PropertyType.IsEnum Then

                                    '' All enumerations are stored as integers

                                    propertyInfo.SetValue(properties, CInt(propertyValue), Nothing)

                                End If

                        End Select

                    End If

                Catch ex As InvalidCastException

                End Try

            End While

        End If

    End Sub

    ''' <summary>
    ''' Checks the property and determines if it is Browsable
    ''' </summary>
    Public Function IsBrowsable(propertyInfo As MemberInfo) As Boolean

        If propertyInfo Is Nothing Then
            Throw New ArgumentNullException("propertyInfo")
        End If

        ' Passing True includes attributes inherited from base members.
        Dim property_results As Object() = propertyInfo.GetCustomAttributes(GetType(System.ComponentModel.BrowsableAttribute), True)

        ' With no BrowsableAttribute the function reaches its end and returns the Boolean default
        ' False, so unmarked properties count as not browsable.
        If property_results IsNot Nothing AndAlso property_results.Length > 0 Then

            Dim property_result As ComponentModel.BrowsableAttribute = DirectCast(property_results(0), System.ComponentModel.BrowsableAttribute)

            ' Only the first BrowsableAttribute found is used.
            Return property_result.Browsable

        End If

    End Function

    Public Function GetCustomTextCollection(filePath As String) As ArrayList

        ' Returns Nothing when the path is empty, the file is missing, the stream cannot be opened
        ' or the XML is malformed; otherwise an ArrayList, possibly empty, of the values of every
        ' text node in the file, in document order, whatever element holds them.
        Dim retVal As ArrayList = Nothing

        If filePath = String.Empty Then
            Return retVal
        End If

        If Not File.Exists(filePath) Then
            Return retVal
        End If

        Dim fs As FileStream = Nothing

        Try

            fs = FileUtilities.OpenFileStreamReadOnly(filePath, True)

            If fs Is Nothing Then
                Return retVal
            End If

            Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
            ' With no resolver the loader does not fetch external resources such as DTDs
            ' referenced by the file.
            xmlDoc.XmlResolver = Nothing

            Try
                xmlDoc.Load(fs)

            Catch ex As Xml.XmlException
                Return retVal
            End Try

            Dim navigator As Xml.XPath.XPathNavigator = xmlDoc.CreateNavigator()

            If navigator Is Nothing Then
                Return retVal
            End If

            Dim root_selection As Xml.XPath.XPathNodeIterator = navigator.[Select]("/")

            Dim root_node As Xml.XPath.XPathNavigator = root_selection.Current

            ' Collects text nodes at any depth below the root, not only direct children.
            Dim selection_iterator As Xml.XPath.XPathNodeIterator = root_node.SelectDescendants(Xml.XPath.XPathNodeType.Text, False)


            Dim itemCounter As Integer
            Dim customText As String

            retVal = New ArrayList()

            While selection_iterator.MoveNext()

                itemCounter += 1

                customText = selection_iterator.Current.Value.ToString()

                retVal.Add(customText)

            End While

        Finally
            ' The stream is closed on every exit path, including the early returns inside the Try.
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

        Return retVal

    End Function

#End Region

#Region "Write XML basics"

    ''' <summary>
    ''' Adds document's general application information to the given xml writer
    ''' and returns the provided xml writer after such action.
    ''' </summary>
    ''' <param name="writer">The xml writer to which general application information data will be written.</param>
    ''' <param name="fileType">File type of document to which the data will be written.</param>
    Public Function WriteApplicationInfo(writer As XmlTextWriter, fileType As String) As XmlTextWriter

        ' Writes exactly six child elements; DataFileTypeIsMatch uses that count to recognise this
        ' block, so adding or removing one changes which branch it takes.
        writer.WriteStartElement("ApplicationInfo")

        ' Version parts come from the running application's assembly, so each file records the
        ' version that saved it.
        Dim major As Integer = My.Application.Info.Version.Major

        Dim minor As Integer = My.Application.Info.Version.Minor

        Dim build As Integer = My.Application.Info.Version.Build

        Dim revision As Integer = My.Application.Info.Version.Revision

        writer.WriteElementString("Application", My.Application.Info.ProductName)
        writer.WriteElementString("VersionMajor", CStr(major))
        writer.WriteElementString("VersionMinor", CStr(minor))
        writer.WriteElementString("VersionBuild", CStr(build))
        writer.WriteElementString("VersionRevision", CStr(revision))

        writer.WriteElementString("FileType", fileType)

        writer.WriteEndElement()

        Return writer

    End Function

    Public Function WriteXmlDocHeader(writer As XmlTextWriter) As XmlTextWriter

        ' Sets indented output, then writes the XML declaration and three comments; it must run
        ' before any element, since WriteStartDocument is only valid at the start of output.
        writer.Formatting = Formatting.Indented
        writer.Indentation = 4

        writer.WriteStartDocument()

        writer.WriteComment("Company Website: http://www.zallalor.com")
        writer.WriteComment("Company Email: support@zallalor.com")
        writer.WriteComment("Modifying this generated file will probably render it invalid.")

        Return writer

    End Function

    Public Function GetNewXmlTextWriter(fs As FileStream) As Xml.XmlTextWriter

        ' Returns Nothing for a missing stream, or after warning the user when the writer cannot
        ' be built, so callers must check for Nothing.
        If fs Is Nothing Then
            Return Nothing
        End If

        Dim writer As XmlTextWriter = Nothing

        Try
            ' Encoding.Unicode writes the document as UTF-16 little-endian text.
            writer = New Xml.XmlTextWriter(fs, System.Text.Encoding.Unicode)
        Catch ex As ArgumentNullException
            Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
            Return Nothing
        Catch ex As ArgumentException
            Utilities.ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
            Return Nothing
        End Try

        ' Produces the same header as WriteXmlDocHeader, but the comment text comes from the
        ' application resources.
        writer.Formatting = Formatting.Indented
        writer.Indentation = 4

        writer.WriteStartDocument()

        writer.WriteComment(My.Resources.TextCompanyWebsite)
        writer.WriteComment(My.Resources.TextCompanyEmail)
        writer.WriteComment(My.Resources.MessageXMLWarning)

        Return writer

    End Function

    ''' <summary>
    ''' For the given xml navigator, checks the data file type and compares with provided match data file type 
    ''' and returns the comparison result. If navigator is at ApplicationInfo element, this method will work well,
    ''' but if it is not, then only scanning through includes the entire XML document. Ideally, ApplicationInfo 
    ''' information should be the first element around which the file type check is done.
    ''' </summary>
    Public Function DataFileTypeIsMatch(navigator As XPath.XPathNavigator, matchFileType As String) As Boolean

        ' Returns True only when the FileType text equals matchFileType exactly, compared
        ' case-sensitively; the FileType element name itself is matched case-insensitively.
        Dim fileType As String = String.Empty

        Dim iterator As XPath.XPathNodeIterator


        ' For SMR5 formatted XmlDocument or Version 5 navigator
        iterator = navigator.SelectDescendants("ApplicationInfo", XmlSchemaURI, True)

        ' The True argument lets the navigator's own node match, so a navigator already on
        ' ApplicationInfo is used directly; only the first match is examined.
        iterator.MoveNext()

        iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.[Element])

        ' Six is the count WriteApplicationInfo writes, so a block with that many children is read
        ' as ApplicationInfo; any other count sends the search to the first Info element instead.
        If iterator.Count = 6 Then    ' number of elements in ApplicationInfo element (5.0.17.0 version)

            If iterator.Count > 0 Then

                While iterator.MoveNext()

                    If iterator.Current.Name.ToLower = "filetype" Then
                        ' If several FileType children exist, the last one read wins.
                        fileType = iterator.Current.Value
                    End If

                End While

            End If

        Else
            ' For old SMR4 and SMP formatted documents or Version 4 navigator
            iterator = navigator.SelectDescendants("Info", XmlSchemaURI, True)
            iterator.MoveNext()

            iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.[Element])

            If iterator.Count > 0 Then

                While iterator.MoveNext()

                    If iterator.Current.Name.ToLower = "filetype" Then
                        fileType = iterator.Current.Value
                    End If

                End While

            End If

        End If

        If fileType <> matchFileType Then
            Return False
        End If

        Return True

    End Function

    Public Function GetNewXmlDocumentForRead(filePath As String) As Xml.XmlDocument

        Dim fs As FileStream = Nothing

        ' Returns Nothing when the file cannot be opened, or after warning the user when it is not
        ' well-formed XML.
        fs = FileUtilities.OpenFileStreamReadOnly(filePath, False)

        If fs Is Nothing Then
            Return Nothing
        End If

        Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument()    '' Create new xml document
        xmlDoc.XmlResolver = Nothing

        Try
            xmlDoc.Load(fs)
        Catch ex As Xml.XmlException
            Utilities.ShowWarningMessage("File cannot be accessed. Reason: " & ex.Message)
            Return Nothing
        Finally
            ' The stream is closed whether or not loading succeeded; the loaded document is held
            ' in memory and keeps no open file.
            fs.Close()
        End Try

        Return xmlDoc

    End Function

#End Region

#Region "Serialization"

    Private Function DeserializeFontObject(fnt As String) As Font

        ' Decodes base64 text into bytes and binary-deserializes them through DrawingTypesBinder;
        ' each failure caught below returns a 9-point font from GetFullStyleSansSerifFont instead
        ' of throwing.
        Dim retVal As Font
        Dim fontBytes() As Byte

        Try
            fontBytes = System.Convert.FromBase64String(fnt)
        Catch ex As ArgumentNullException
            Return MathResourceStudio5.FontUtilities.GetFullStyleSansSerifFont(9.0F)
        Catch ex As FormatException
            Return MathResourceStudio5.FontUtilities.GetFullStyleSansSerifFont(9.0F)
        End Try

        Dim ms As IO.MemoryStream

        Try
            ms = New IO.MemoryStream(fontBytes)
        Catch ex As ArgumentNullException
            Return MathResourceStudio5.FontUtilities.GetFullStyleSansSerifFont(9.0F)
        End Try

        Dim f As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        ' The binder limits which types the formatter may create; a payload naming any other type
        ' raises SerializationException, which falls back below.
        f.Binder = New DrawingTypesBinder()

        Try

            ' If the payload is an allowed type other than Font, such as a Color, the cast throws
            ' InvalidCastException, which is not caught here and reaches the per-property catch in
            ' ReadProperties, skipping that property.
            retVal = CType(f.Deserialize(ms), Font)

        Catch ex As Reflection.TargetInvocationException

            Return MathResourceStudio5.FontUtilities.GetFullStyleSansSerifFont(9.0F)

        Catch ex As Runtime.Serialization.SerializationException

            Return MathResourceStudio5.FontUtilities.GetFullStyleSansSerifFont(9.0F)

        Catch ex As Security.SecurityException

            Return MathResourceStudio5.FontUtilities.GetFullStyleSansSerifFont(9.0F)

        Catch ex As ArgumentNullException

            Return MathResourceStudio5.FontUtilities.GetFullStyleSansSerifFont(9.0F)

        Finally
            ' The stream is closed on success and after each caught failure.
            If ms IsNot Nothing Then
                ms.Close()
            End If

        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' String representation of Binary Serialized color data
    ''' </summary>
    ''' <returns>A color object of the binary serialized string</returns>
    Private Function DeserializeColorObject(clr As String) As Color

        ' Follows the same steps as DeserializeFontObject, but every caught failure, including a
        ' payload that is not a Color, returns Color.Black.
        Dim color_byte_array() As Byte
        Dim retVal As Color

        Try
            color_byte_array = System.Convert.FromBase64String(clr)
        Catch ex As ArgumentNullException
            Return Color.Black
        Catch ex As FormatException
            Return Color.Black
        End Try

        Dim ms As IO.MemoryStream

        Try
            ms = New IO.MemoryStream(color_byte_array)
        Catch ex As ArgumentNullException
            Return Color.Black
        End Try

        Dim f As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        f.Binder = New DrawingTypesBinder()

        Try
            retVal = CType(f.Deserialize(ms), Color)
        Catch ex As Reflection.TargetInvocationException
            Return Color.Black
        Catch ex As Runtime.Serialization.SerializationException
            Return Color.Black
        Catch ex As Security.SecurityException
            Return Color.Black
        Catch ex As ArgumentNullException
            Return Color.Black
        Catch ex As InvalidCastException
            Return Color.Black
        Finally
            If ms IsNot Nothing Then
                ms.Close()
            End If

        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' Restricts binary deserialization to the drawing types stored in legacy documents.
    ''' </summary>
    Private NotInheritable Class DrawingTypesBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Matches on the full type name only and ignores assemblyName, so an allowed type resolves
        ''' whatever assembly the payload names; FontStyle and GraphicsUnit are allowed because a
        ''' serialized Font carries values of those types.
        ''' </summary>
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type

            Select Case typeName
                Case GetType(Font).FullName
                    Return GetType(Font)
                Case GetType(Color).FullName
                    Return GetType(Color)
                Case GetType(FontStyle).FullName
                    Return GetType(FontStyle)
                Case GetType(GraphicsUnit).FullName
                    Return GetType(GraphicsUnit)
            End Select

            ' Any other type stops deserialization with SerializationException, which both callers
            ' catch and turn into their default value.
            Throw New SerializationException("Type not allowed: " & typeName)

        End Function

    End Class

#End Region

End Module
