Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.Structures
Imports ZallaLor.MathResourceStudio5.Properties.Common

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid

Namespace DocData


    ''' <summary>
    ''' Displays a picture in the document.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ImageElement
        Inherits DesignElement


        ''' <summary>
        ''' Image drawn by this element. When it is Nothing, layout draws the BadImage resource
        ''' instead of failing.
        ''' </summary>
        Private _currentImage As Image

        Private _myPicture As String = String.Empty
        Private _sizeMode As PictureSizeModeEnumeration = PictureSizeModeEnumeration.Normal
        ''' <summary>
        ''' The constructor replaces this 200 with the default image's height, so 200 only holds
        ''' before that runs.
        ''' </summary>
        Private _frameHeight As Integer = 200
        Private _pictureAlign As AlignmentEnumeration = AlignmentEnumeration.Left
        Private _editBorder As String = String.Empty


#Region "Properties"


        <Browsable(True)> _
        Public Property CurrentImage() As Image
            Get
                Return _currentImage
            End Get
            Set(ByVal Value As Image)
                _currentImage = Value
            End Set
        End Property

        <Browsable(True)> _
        Public Property MyPicture() As String
            Get
                Return _myPicture
            End Get
            Set(ByVal Value As String)
                _myPicture = Value
            End Set
        End Property

        <Browsable(True)> _
        Public Property SizeMode() As PictureSizeModeEnumeration
            Get
                Return _sizeMode
            End Get
            Set(ByVal Value As PictureSizeModeEnumeration)
                _sizeMode = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter does not clamp. The 10 to 800 range is checked only when the value is edited
        ''' through the property grid, so code can store any value.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 800), Browsable(True)> _
        Public Property FrameHeight() As Integer
            Get
                Return _frameHeight
            End Get
            Set(ByVal Value As Integer)
                _frameHeight = Value
            End Set
        End Property

        <Browsable(True)> _
        Public Property PictureAlign() As AlignmentEnumeration
            Get
                Return _pictureAlign
            End Get
            Set(ByVal Value As AlignmentEnumeration)
                _pictureAlign = Value
            End Set
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditBorder() As String
            Get
                Return _editBorder
            End Get
            Set(ByVal Value As String)
                _editBorder = Value
            End Set
        End Property


#End Region


        ''' <summary>
        ''' Setup the properties to be displayed in the property grid.
        ''' </summary>
        ''' <param name="propGrid"></param>
        ''' <remarks></remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim pe As PropertyEnumerator
            Dim pe1 As PropertyEnumerator


            pe = propGrid.AppendRootCategory(1, "Element Options")
            pe.Property.Tag = PropertyTagEnumeration.Category

            pe1 = Nothing


            pe1 = propGrid.AppendProperty(pe, 12, "Picture", Me, "MyPicture", "")
            pe1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe1.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

            pe1 = propGrid.AppendProperty(pe, 1, "Size Mode", Me, "SizeMode", "")
            pe1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe1.Property.Comment = "Determines how the picture is sized. In Normal Mode, the picture's aspect ratio is maintained. In Stretch Mode, the width of the picture is stretched to fill the picture frame."

            pe1 = propGrid.AppendProperty(pe, 5, "Size Adjustment", Me, "FrameHeight", "")
            pe1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe1.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."

            pe1 = propGrid.AppendProperty(pe, 1, "Alignment", Me, "PictureAlign", "")
            pe1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe1.Property.Comment = "Determines the alignment for the image within the picture frame."

            ' Border and padding rows are appended under the same "Element Options" category as
            ' the rows above.
            Border.GetProperties(propGrid, pe, "Border")
            Padding.GetProperties(propGrid, pe, "Padding")

        End Sub


        ''' <summary>
        ''' A new element starts with the default header image and a frame height equal to that
        ''' image's height.
        ''' </summary>
        Sub New()

            MyBase.New()

            ElementName = "ImageElement"
            Name = "Picture"
            CurrentImage = My.Resources.DefaultHeaderImage
            FrameHeight = CurrentImage.Height

            ' Zero padding and border mean the display height adds nothing beyond FrameHeight.
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 0
            Padding.Bottom = 0

            Border.LineWidth = 0

            OkToPrintForLimited = True

        End Sub


        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

            'Add an image item to the display column based on the current values in this element object.

            Dim x As DisplayElement
            Dim dr As DisplayRow
            Dim ii As ImageItem
            Dim leftMargin As Integer
            Dim rightMargin As Integer
            Dim colWidth As Integer

            leftMargin = Padding.Left
            rightMargin = Padding.Right

            ' Usable width for the image, for example a column width of 700 with 10 left and 10
            ' right padding gives 680.
            colWidth = column.Width - leftMargin - rightMargin

            ' Create a new display element and set the standard properties.
            x = New DisplayElement
            x.DataElementIndex = Index
            x.DataSectionIndex = column.SectionIndex
            ' The display element spans the full column, and padding is applied inside it.
            x.Width = column.Width
            x.Padding = Padding
            x.Border = Border
            x.OkToPrintForLimited = OkToPrintForLimited

            ' In all cases, create a new DisplayRow object.
            dr = New DisplayRow(column.Width, leftMargin)

            ' Create a new ImageItem to hold 1 image.  A column can contain many rows and
            ' elements so a row may contain many image items, but each image item will contain
            ' one image.
            If CurrentImage Is Nothing Then

                ' The placeholder keeps its own height, while the row below still takes
                ' FrameHeight.
                ii = New ImageItem(My.Resources.BadImage, colWidth, My.Resources.BadImage.Height, SizeMode, PictureAlign)

            Else

                ii = New ImageItem(CurrentImage, colWidth, FrameHeight, SizeMode, PictureAlign)

            End If

            ' Tie the newly created image item to the document element object.  During document generation, The
            ' image item will call back into the edit document to request drawing objects.
            ii.ElementIndex = Index
            ii.SectionIndex = column.SectionIndex

            ' Calculate the left and top position of the image item within the current column
            ii.SetLocationLeft(dr.CurrentLeft, colWidth)
            ii.SetLocationTop(dr.CurrentTop)

            ' Assign the height of the row
            dr.Height = FrameHeight

            ' Add the current image item to the current row
            dr.MyItems.Add(ii)

            ' This row is complete so add it to the current display element.
            ' Add the row's height to the display element
            x.Height += dr.Height

            ' Add the current row to the collection of DisplayRows contained in this display element
            x.Rows.Add(dr)

            ' After all rows have been added to the display element add the top and bottom margins and
            ' the border to account for the element's padding and border.
            x.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)
            ' The column height accumulates so that later elements are placed below this one.
            column.Height += x.Height

            ' Add the completed display element to the column's collection of display elements
            column.Elements.Add(x)

        End Sub


        ''' <summary>
        ''' Font changes have no effect on a picture.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As ApplyFormatChange, _
                                           ByVal newFont As Font)
            'No font on this element. 
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As ApplyFormatChange, _
                                           ByVal newColor As Color)
            'No font on this element. 
        End Sub


#Region "Read and Write elemement and options file format methods"


        ''' <summary>
        ''' Writes a wrapper element named after ElementName, then General, border and padding
        ''' properties. ReadElement reads the same groups.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.Border.WriteProperties(writer)
            writer = MyBase.Padding.WriteProperties(writer)

            writer.WriteEndElement()

            Return writer

        End Function


        ''' <summary>
        ''' Same content as WriteElement but with no wrapper element, so the caller owns the
        ''' enclosing element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.Border.WriteProperties(writer)
            writer = MyBase.Padding.WriteProperties(writer)

            Return writer

        End Function


        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

            ' A Nothing iterator leaves every current value unchanged.
            If iterator Is Nothing Then Return

            XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")
            MyBase.Border.ReadProperties(iterator)
            MyBase.Padding.ReadProperties(iterator)

        End Sub


        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return

            XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")
            MyBase.Border.ReadProperties(iterator)
            MyBase.Padding.ReadProperties(iterator)

        End Sub


#End Region


        ''' <summary>
        ''' Change a parameter on an existing image element.
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <returns>TRUE if image parameters were changed.</returns>
        ''' <remarks></remarks>
        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean

            Dim pe As FormPictureEditor
            Dim r As DialogResult

            pe = New FormPictureEditor()
            ' Disposed on leaving: Mono fails at exit on an undisposed form with a tool-strip progress bar.
            Using pe

            ' The editor receives a copy, so cancelling leaves CurrentImage untouched.
            pe.OriginalImage = ImageUtilities.GetClonedImage(Me.CurrentImage)
            r = pe.ShowDialog()

            ' Cancel, or OK with no resulting image, changes nothing and returns False.
            If (r = DialogResult.OK) AndAlso (pe.ModifiedImage IsNot Nothing) Then

                ' The result is cloned again so the element does not share a bitmap with the
                ' editor form.
                Me.CurrentImage = ImageUtilities.GetClonedImage(pe.ModifiedImage)
                ' Resets any size adjustment to the new image's height.
                Me.FrameHeight = Me.CurrentImage.Height

                Return True

            End If

            Return False
            End Using

        End Function

        ''' <summary>
        ''' Change a parameter on an existing image element.
        ''' </summary>
        ''' <param name="item"></param>
        ''' <returns>TRUE if image parameters were changed.</returns>
        ''' <remarks></remarks>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean

            Dim pe As FormPictureEditor
            Dim r As DialogResult

            ' item is checked only for Nothing. Its contents are not used.
            If item Is Nothing Then Return False

            pe = New FormPictureEditor()
            Using pe

            pe.OriginalImage = ImageUtilities.GetClonedImage(Me.CurrentImage)
            r = pe.ShowDialog()

            If (r = DialogResult.OK) AndAlso (pe.ModifiedImage IsNot Nothing) Then

                Me.CurrentImage = ImageUtilities.GetClonedImage(pe.ModifiedImage)
                Me.FrameHeight = Me.CurrentImage.Height

                Return True

            End If

            Return False
            End Using

        End Function

        Public Overrides Function EditElement1() As Boolean

            Dim pe As FormPictureEditor
            Dim r As DialogResult

            pe = New FormPictureEditor()
            Using pe

            pe.OriginalImage = ImageUtilities.GetClonedImage(Me.CurrentImage)
            r = pe.ShowDialog()

            If (r = DialogResult.OK) AndAlso (pe.ModifiedImage IsNot Nothing) Then

                Me.CurrentImage = ImageUtilities.GetClonedImage(pe.ModifiedImage)
                Me.FrameHeight = Me.CurrentImage.Height

                Return True

            Else

                ' On cancel or an empty result, the base class decides the outcome.
                Return MyBase.EditElement1()

            End If
            End Using

        End Function


        Public Overrides Function Clone() As Object
            ' Make a copy of this element.

            Dim e As ImageElement

            ' MemberwiseClone is shallow, so the copy shares the CurrentImage reference. Only
            ' Border and Padding are given their own copies below.
            e = DirectCast(Me.MemberwiseClone(), ImageElement)

            ' Be sure to clone all objects or collections contained in this class
            e.Border = CType(Border.Clone(), BorderProperties)
            e.Padding = CType(Padding.Clone(), PaddingProperties)

            ' The base class completes the copy of its own members on e.
            e = CType(MyBase.Clone(e), ImageElement)

            Return e

        End Function


    End Class


End Namespace
