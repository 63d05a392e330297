Imports ZallaLor.MathResourceStudio5.AtlasElv
Imports ZallaLor.MathResourceStudio5.PageParts
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Stateless image helpers. Every function that returns an Image or Bitmap hands back a new object
''' the caller must dispose, except DarkenImage, which returns its own argument.
''' </summary>
Module ImageUtilities
#Region "Sizing"
    ''' <summary>
    ''' With maintainRatio, the longer source side gets its target and the other side follows the
    ''' source ratio: 400x200 into 100x100 gives 100x50. A square source takes the larger target for
    ''' both sides.
    ''' </summary>
    Public Function ScaleImage(ByVal sourceImage As System.Drawing.Image,
                               ByVal targetWidth As Integer,
                               ByVal targetHeight As Integer,
                               ByVal maintainRatio As Boolean) As System.Drawing.Bitmap
        'Uses High Quality bicubic scaling

        Const method As System.Drawing.Drawing2D.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

        Dim bitmapSource As System.Drawing.Bitmap
        Dim bitmapScaled As System.Drawing.Bitmap
        Dim grp As System.Drawing.Graphics = Nothing

        Dim scaledWidth As Integer
        Dim scaledHeight As Integer

        Dim sourceWidth As Integer
        Dim sourceHeight As Integer
        bitmapScaled = Nothing

        Try
            If maintainRatio Then
                'Get the actual width and height of the original unscaled image (parameter)
                sourceWidth = sourceImage.Width
                sourceHeight = sourceImage.Height
                'Get the aspect ratio of the image
                Select Case True
                    Case sourceWidth = sourceHeight
                        scaledHeight = System.Math.Max(targetHeight, targetWidth)
                        scaledWidth = scaledHeight
                    Case sourceHeight > sourceWidth
                        scaledHeight = targetHeight
                        scaledWidth = CInt(sourceWidth * (scaledHeight / sourceHeight))
                    Case sourceWidth > sourceHeight
                        scaledWidth = targetWidth
                        scaledHeight = CInt(sourceHeight * (scaledWidth / sourceWidth))
                End Select
            Else
                scaledWidth = targetWidth
                scaledHeight = targetHeight
            End If
            'Ensure width and height at least 1 (otherwise an exception is thrown)
            If scaledWidth < 1 Then scaledWidth = 1
            ' Example: a 1000x1 source scaled to width 100 gives height CInt(0.1) = 0, which is
            ' raised here to 1.
            If scaledHeight < 1 Then scaledHeight = 1
            Dim rectDestination As New Rectangle(0, 0, scaledWidth, scaledHeight)

            bitmapScaled = New System.Drawing.Bitmap(scaledWidth, scaledHeight)

            grp = System.Drawing.Graphics.FromImage(bitmapScaled)
            grp.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            grp.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            grp.InterpolationMode = method

            ' If DrawImage runs out of memory the exception is swallowed, and the still-blank
            ' transparent bitmap is returned.
            Try
                grp.DrawImage(sourceImage, rectDestination)

            Catch objException As OutOfMemoryException
                'grp.DrawImage failed
            End Try

            'Use Clone to avoid runtime "Object is in use" GDI+ exceptions
            Return DirectCast(bitmapScaled.Clone, System.Drawing.Bitmap)

        Finally
            If Not grp Is Nothing Then
                grp.Dispose()
            End If
            'Don't forget to dispose unused managed resources
            If Not bitmapScaled Is Nothing Then
                ' Only the clone leaves the function. The working bitmap is disposed here on every
                ' path, including after the return.
                bitmapScaled.Dispose()
            End If
        End Try
    End Function

    Public Function ScaleImageToWidth(ByVal image As System.Drawing.Image,
                                      ByVal targetWidth As Integer) As System.Drawing.Image
        Dim bitmap As System.Drawing.Bitmap = Nothing

        If image Is Nothing Then
            'Don't allow null reference for source image
            Return Nothing
        End If

        Try
            'Determine the scaled height for when we want to scale to width
            Dim height As Integer = CInt((CDbl(targetWidth) / image.Width) * image.Height)

            ' maintainRatio is False because the height is already derived; for example, 800x600
            ' to width 200 gives height 150.
            bitmap = ScaleImage(image, targetWidth, height, False)
            Return DirectCast(bitmap.Clone(), System.Drawing.Image)
        Finally
            'Dispose of nested objects
            If Not bitmap Is Nothing Then
                bitmap.Dispose()
            End If
        End Try
    End Function

    Public Function ScaleImageToHeight(ByVal image As System.Drawing.Image,
                                       ByVal targetHeight As Integer) As System.Drawing.Image
        Dim bitmap As System.Drawing.Bitmap = Nothing

        If image Is Nothing Then
            'Don't allow null reference for source image
            Return Nothing
        End If

        Try
            'Determine the scaled width for when we want to scale to height
            Dim width As Integer = CInt((CDbl(targetHeight) / image.Height) * image.Width)

            ' For example, 800x600 to height 150 gives width 200.
            bitmap = ScaleImage(image, width, targetHeight, False)
            'Use Clone to avoid runtime "Object is in use" GDI+ exceptions
            Return DirectCast(bitmap.Clone(), System.Drawing.Image)
        Finally
            'Dispose of nested objects
            If Not bitmap Is Nothing Then
                bitmap.Dispose()
            End If
        End Try
    End Function
#End Region

#Region "Image conversion to/from Base64String"
    ''' <summary>
    ''' This always encodes as PNG, whatever the source format. It returns an empty string, never
    ''' Nothing, for a Nothing image or when saving or encoding fails.
    ''' </summary>
    Public Function ImageToBase64String(ByVal image As System.Drawing.Image) As String
        Dim result As String = String.Empty
        Dim stream As MemoryStream = Nothing
        Dim byteArray() As Byte

        Try
            If Not image Is Nothing Then
                stream = New MemoryStream
                Try
                    image.Save(stream, Imaging.ImageFormat.Png)
                Catch ex As ArgumentException
                    Return String.Empty
                Catch ex As ExternalException
                    Return String.Empty
                End Try

                byteArray = stream.ToArray
                result = Convert.ToBase64String(byteArray)
            End If
            Return result
        Catch ex As ArgumentNullException
            Return String.Empty
        Catch ex As ArgumentException
            Return String.Empty
        Catch ex As FormatException
            Return String.Empty
        Catch ex As IOException
            Return String.Empty
        Finally
            If Not stream Is Nothing Then
                stream.Close()
            End If
        End Try
    End Function

    Public Function ImageFromBase64String(ByVal base64 As String) As System.Drawing.Image
        Dim bitmap As System.Drawing.Bitmap = Nothing
        Dim result As System.Drawing.Image = Nothing
        Dim bytes() As Byte
        Dim stream As MemoryStream = Nothing

        ' In VB a Nothing string compares equal to String.Empty, so both Nothing and "" return
        ' Nothing without decoding.
        If base64 <> String.Empty Then
            Try
                bytes = Convert.FromBase64String(base64)
                stream = New MemoryStream(bytes)
                bitmap = New System.Drawing.Bitmap(stream)

                'Rather than just return the bitmap directly into the result, clone it
                'and add it to the result. 
                'See the answers to http://stackoverflow.com/questions/603240/how-can-convert-byte-array-to-bitmap for additional explanation

                result = CopyImage(bitmap)
                Return result
            Catch ex As ArgumentNullException
                Return Nothing
            Catch ex As ArgumentException
                Return Nothing
            Catch ex As FormatException
                Return Nothing
            Catch ex As IOException
                Return Nothing
            Finally
                ' The stream is closed only after CopyImage has drawn the pixels into a new bitmap
                ' that does not read from it.
                If Not stream Is Nothing Then
                    stream.Close()
                End If
                If Not bitmap Is Nothing Then
                    bitmap.Dispose()
                End If
            End Try
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Redraws the image into a new 32bpp ARGB bitmap. Nothing in gives Nothing out.
    ''' </summary>
    Public Function CopyImage(ByVal value As System.Drawing.Image) As System.Drawing.Image
        Dim bitmap As Bitmap
        Dim height As Integer
        Dim width As Integer
        Dim graphics As Graphics

        If value Is Nothing Then
            'Don't allow null reference for source image
            Return Nothing
        End If

        bitmap = Nothing
        graphics = Nothing

        Try
            Try
                If Not value.Width = 0 Then
                    width = value.Width
                End If
            Catch ex As ArgumentException
                'Error getting width
            End Try

            Try
                If Not value.Height = 0 Then
                    height = value.Height
                End If
            Catch ex As ArgumentException
                'Error getting height
            End Try

            ' If either side reads as 0 or throws, the pixel bounds are tried next. Any side still
            ' 0 after that falls back to 100.
            If width = 0 OrElse height = 0 Then
                Try
                    Dim f As RectangleF = value.GetBounds(GraphicsUnit.Pixel)
                    width = CType(f.Width, Integer)
                    height = CType(f.Height, Integer)
                Catch ex As ArgumentException
                    'Error getting bounds
                End Try
            End If
            If width = 0 Then
                width = 100
            End If
            If height = 0 Then
                height = 100
            End If

            bitmap = New Bitmap(width, height, PixelFormat.Format32bppArgb)
            graphics = Graphics.FromImage(bitmap)

            Try
                ' Drawing uses the source's own size at 0,0, so when the 100 fallback applies the
                ' picture is not stretched to fill it.
                graphics.DrawImage(value, 0, 0, value.Width, value.Height)
            Catch ex As OutOfMemoryException
                'Graphics.DrawImage failed
            End Try

            Return DirectCast(bitmap.Clone, System.Drawing.Image)
        Finally
            If Not graphics Is Nothing Then
                graphics.Dispose()
            End If
            If Not bitmap Is Nothing Then
                bitmap.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Get a cloned image from the image parameter passed in 
    ''' </summary>
    ''' <param name="value">Image parameter to be cloned</param>
    ''' <returns>Cloned image object if GDI+ is able to clone the image
    ''' provided, otherwise returns a copy of the cloned image using 
    ''' the alternate copy method.</returns>
    ''' <remarks>Added due to an issue with GDI+ failing to clone certain images.</remarks>
    Public Function GetClonedImage(ByVal value As System.Drawing.Image) As System.Drawing.Image
        ' value must not be Nothing. Only an ArgumentException from Clone switches to the redraw
        ' in CopyImage.
        Try
            Return DirectCast(value.Clone, System.Drawing.Image)
        Catch ex As ArgumentException
            Return CopyImage(value)
        End Try
    End Function
#End Region

#Region "Image cropping"
    ''' <summary>
    ''' This trims only blank columns at the left and right and keeps the full height. For example,
    ''' content in columns 10 to 89 gives startX 10, endX 89 and a width of 80.
    ''' </summary>
    Public Function CropImageWhiteSpace(ByVal sourceImage As System.Drawing.Image) As System.Drawing.Image
        Dim cleanImage As Image = Nothing
        Dim croppedImage As Image = Nothing
        Dim bitmap As Bitmap = Nothing
        Dim startX As Integer
        Dim endX As Integer
        Dim cropWidth As Integer

        Try
            ' Copying into a new Bitmap lets GetPixel run whatever the type of sourceImage.
            bitmap = New Bitmap(sourceImage)
            startX = GetStartX(bitmap.Height, bitmap.Width, bitmap)
            endX = GetEndX(bitmap.Height, bitmap.Width, bitmap)
            cropWidth = endX - startX + 1
            croppedImage = CropImage(bitmap, startX, cropWidth)
            cleanImage = CopyImage(croppedImage)
            Return cleanImage
        Finally
            If Not bitmap Is Nothing Then
                bitmap.Dispose()
            End If

            If Not croppedImage Is Nothing Then
                croppedImage.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' If every pixel is blank the loops end without a Return, and the function yields 0, the
    ''' Integer default. GetEndX does the same, so the crop is then one column wide.
    ''' </summary>
    Public Function GetStartX(ByVal height As Integer, ByVal width As Integer, ByVal img As Bitmap) As Integer
        Dim dragColor As System.Drawing.Color
        Dim rgbX As Integer
        Dim rgbY As Integer

        For rgbX = 0 To width - 1
            For rgbY = 0 To height - 1
                dragColor = img.GetPixel(rgbX, rgbY)
                ' Only opaque pure white counts as blank. Any other colour or alpha ends the scan
                ' at this column.
                If dragColor.Name <> "ffffffff" Then
                    Return rgbX
                End If
            Next rgbY
        Next rgbX
    End Function

    ''' <summary>
    ''' Scans columns from the right, with the same blank rule and the same 0 result when nothing is
    ''' found.
    ''' </summary>
    Public Function GetEndX(ByVal height As Integer, ByVal width As Integer, ByVal img As Bitmap) As Integer
        Dim dragColor As System.Drawing.Color
        Dim rgbX As Integer
        Dim rgbY As Integer

        For rgbX = width - 1 To 0 Step (-1)
            For rgbY = 0 To height - 1
                dragColor = img.GetPixel(rgbX, rgbY)
                If dragColor.Name <> "ffffffff" Then
                    Return rgbX
                End If
            Next
        Next
    End Function

    Private Function CropImage(ByRef sourceBitmap As Bitmap, ByVal cropX As Integer, ByVal cropWidth As Integer) As System.Drawing.Image
        Dim croppedBitmap As Bitmap = Nothing
        Dim croppedImage As Image = Nothing

        Try
            Dim cropRect As New Rectangle(cropX, 0, cropWidth, sourceBitmap.Height)
            ' cropRect must lie inside the bitmap, or Clone throws.
            croppedBitmap = sourceBitmap.Clone(cropRect, sourceBitmap.PixelFormat)
            croppedImage = CopyImage(croppedBitmap)
            Return croppedImage

        Finally
            If Not croppedBitmap Is Nothing Then
                croppedBitmap.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "Image thumbnails"
    ''' <summary>
    ''' Only the size of sourceImage is used. The result is white with a 2-pixel dim grey frame.
    ''' </summary>
    Public Function GetBlankImageWithBorder(ByVal sourceImage As System.Drawing.Image) As System.Drawing.Image
        Dim blankImage As Bitmap = Nothing
        Dim resultImage As Image = Nothing
        Dim drawingGraphic As Graphics = Nothing
        Dim rectanglePen As Pen = Nothing

        Try
            rectanglePen = New Pen(Color.DimGray, 2)
            blankImage = New Bitmap(sourceImage.Width, sourceImage.Height)
            drawingGraphic = Graphics.FromImage(blankImage)
            drawingGraphic.Clear(Color.White)
            ' The rectangle stops 2 pixels short so the right and bottom lines of the 2-pixel pen
            ' stay inside the bitmap.
            drawingGraphic.DrawRectangle(rectanglePen, 0, 0, sourceImage.Width - 2, sourceImage.Height - 2)
            resultImage = CopyImage(blankImage)

            Return resultImage

        Finally
            If Not drawingGraphic Is Nothing Then
                drawingGraphic.Dispose()
            End If

            If Not rectanglePen Is Nothing Then
                rectanglePen.Dispose()
            End If

            If Not blankImage Is Nothing Then
                blankImage.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' The bitmap is the same size as the source and is left with a new bitmap's default contents,
    ''' so it is transparent.
    ''' </summary>
    Public Function GetBlankImageNoBorder(ByVal sourceImage As System.Drawing.Image) As System.Drawing.Image
        Dim blankImage As Bitmap = Nothing

        Try
            blankImage = New Bitmap(sourceImage.Width, sourceImage.Height)
            Return blankImage

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Portrait images are scaled to targetWidth and all others to targetHeight, so the other side
    ''' may exceed its target: 300x600 into 100x100 gives 100x200.
    ''' </summary>
    Public Function GetProportionalThumbnailImage(ByVal originalImage As Image,
                                                  ByVal targetWidth As Integer, ByVal targetHeight As Integer) As Image
        Dim scale As Double

        If originalImage.Width < originalImage.Height Then
            scale = targetWidth / originalImage.Width
        Else
            scale = targetHeight / originalImage.Height
        End If

        Dim newWidth As Integer = originalImage.Width * scale

        Dim newHeight As Integer = originalImage.Height * scale

        Dim cb As Image.GetThumbnailImageAbort = AddressOf ThumbnailCallback
        Return originalImage.GetThumbnailImage(newWidth, newHeight, cb, System.IntPtr.Zero)
    End Function

    ''' <summary>
    ''' GetThumbnailImage needs an abort delegate, and returning False never asks it to stop.
    ''' </summary>
    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function
#End Region

#Region "Image Manipulations"

    ''' <summary>
    ''' This method returns a bitmap with its light grey colors darkened.
    ''' It is used as an alternative to grayscale effects, in cases where images 
    ''' must be of small size.
    ''' </summary>
    ''' <param name="image">The Image to be Darkened.</param>
    Public Function DarkenImage(ByVal image As Image) As Bitmap
        ' The cast means image must be a Bitmap. Its pixels are changed in place and the same
        ' object is returned.
        Dim result As Bitmap = DirectCast(image, Bitmap)
        Dim x As Integer
        Dim y As Integer
        Dim brightness As Single
        Dim tempColor As Drawing.Color

        For x = 0 To result.Width - 1
            For y = 0 To result.Height - 1
                tempColor = result.GetPixel(x, y)
                brightness = tempColor.GetBrightness()
                ' Select Case takes the first match, so a brightness of exactly 0.8 becomes
                ' DarkGray. Pixels above 0.99 keep their colour.
                Select Case brightness
                    Case 0 To 0.8F
                        result.SetPixel(x, y, Color.DarkGray)
                    Case 0.8F To 0.9F
                        result.SetPixel(x, y, Color.Silver)
                    Case 0.9F To 0.95F
                        result.SetPixel(x, y, Color.LightGray)
                    Case 0.95F To 0.98F
                        result.SetPixel(x, y, Color.LightGray)
                    Case 0.98F To 0.99F
                        result.SetPixel(x, y, Color.Gainsboro)
                End Select
            Next y
        Next x
        Return result
    End Function

    ''' <summary>
    ''' Adds modify to each of R, G and B, clamps below at 0, and keeps alpha. For example, R=100
    ''' with modify -30 gives 70, and with -120 gives 0.
    ''' </summary>
    Friend Function ChangeColorBrightness(ByVal color As Color, ByVal modify As Integer) As Color
        Dim alpha As Integer = color.A
        Dim red As Integer = CInt(color.R) + modify
        Dim green As Integer = CInt(color.G) + modify
        Dim blue As Integer = CInt(color.B) + modify

        If red < 0 Then
            red = 0
        End If
        If green < 0 Then
            green = 0
        End If
        If blue < 0 Then
            blue = 0
        End If

        Dim result As Color = color.FromArgb(alpha, red, green, blue)

        Return result
    End Function

    ''' <summary>
    ''' This changes transparency only. Alpha 255 with modify 55 gives 200, alpha stops at 0, and
    ''' RGB stay the same.
    ''' </summary>
    Friend Function LightenColor(ByVal color As Color, ByVal modify As Integer) As Color
        Dim alpha As Integer = CInt(color.A) - modify
        If alpha < 0 Then
            alpha = 0
        End If
        Dim result As Color = color.FromArgb(alpha, CInt(color.R), CInt(color.G), CInt(color.B))

        Return result
    End Function

    ''' <summary>
    ''' Draws the segment at documentZoom onto white, fits it into targetWidth x targetHeight
    ''' keeping its ratio, and returns a new image of exactly the target size.
    ''' </summary>
    Public Function GetDesignGroupThumbnail(ByVal sectionSegment As PageSectionSegment,
                                            ByVal documentZoom As Decimal, ByVal targetWidth As Integer,
                                            ByVal targetHeight As Integer) As Image
        Dim destinationTopOffset As Integer
        Dim bitmap As Bitmap = Nothing
        Dim graphic As Graphics = Nothing
        Dim scaledImage As Image = Nothing
        Dim resultImage As Image = Nothing
        Dim stringFormat As StringFormat = Nothing

        Try
            'Create width of bitmap based on sectionSegment width and document 
            'zoom level
            Dim width As Integer = sectionSegment.Width * documentZoom

            ' Multiplying by a Decimal zoom and storing into Integer converts implicitly, which
            ' rounds to the nearest whole pixel.
            Dim height As Integer = sectionSegment.Height * documentZoom

            Try
                ' A zero or negative size after zooming makes the Bitmap constructor throw, and
                ' the caller then gets Nothing instead of a thumbnail.
                bitmap = New Bitmap(width, height)
            Catch ex As ArgumentException
                Return Nothing
            End Try

            graphic = Graphics.FromImage(bitmap)
            graphic.Clear(Color.White)

            stringFormat = StringFormat.GenericDefault
            stringFormat.FormatFlags = StringFormatFlags.NoClip
            graphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            graphic.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim destinationLeftOffset As Integer = sectionSegment.Left * documentZoom
            destinationTopOffset = sectionSegment.Top * documentZoom
            sectionSegment.Draw(graphic, destinationLeftOffset, destinationTopOffset, documentZoom, stringFormat, False, False)

            Dim callBack As New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)

            'Scale the thumbnail drawing to the maximum height of the thumbnail
            'picture box.
            Dim scale As Double
            With bitmap
                ' Taking the smaller of the two factors makes the whole drawing fit both target
                ' sides. For example, an 800x400 drawing into a 200x200 target uses 0.25 and
                ' becomes 200x100.
                scale = Math.Min((targetWidth) / CDbl(.Width),
                                 (targetHeight) / CDbl(.Height))

                'Note: I fix a bug related to the scaling of the bitmap object.
                'The scale is actually computed as the minimum resizing factor to fit
                'as much as we can in the available thumbnail workspace.
                'However, the ratio of the thumbnail isn't likely to match. This means
                'that we are technically scaling BOTH the x (width) and y (height) axis'
                'in the call to GetThumbnailImage. What's happening in this bug is that
                'the number of pixels for each of the height/width parameters are scaled 
                'to closest rounded integer value. Since we are technically scaling each
                'by a different ratio, the value of each isn't strictly the same. This is
                'problematic if we want to add a PictureBox to draw the entire bitmap into
                'unless each PictureBox also had to be resized so that the height and width
                'maintained the aspect ratio of the original thumbnail drawing.
                'My workaround for this situation is to explicitly maintain the aspect
                'ratio of the original image. 
                Dim scaledWidth As Integer = CInt((scale * CDbl(.Width)))
                Dim scaledHeight As Integer = CInt((scale * CDbl(.Height)))
                'End fix
                Try
                    ' A failure inside GDI+ can surface as AccessViolationException. The caller
                    ' then gets a bordered blank of the target size instead of an exception.
                    scaledImage = .GetThumbnailImage(scaledWidth, scaledHeight, callBack, IntPtr.Zero)

                Catch ex As AccessViolationException
                    ' Access violation error getting thumbnail from image
                    Return GetBlankThumbnail(targetWidth, targetHeight, True)

                End Try

            End With

            'Return result
            resultImage = New Bitmap(targetWidth, targetHeight)
            graphic.Dispose()
            graphic = Graphics.FromImage(resultImage)
            graphic.Clear(Color.White)

            Dim top As Integer
            ' Only vertical centring is done here, so the picture always sits at the left edge. A
            ' 100-high picture in a 200-high target gets top = (200 - 100) \ 2 = 50.
            If scaledImage.Height < targetHeight Then
                'Push down
                top = CInt((targetHeight - scaledImage.Height)) \ 2
            End If
            graphic.DrawImage(scaledImage, 0, top, scaledImage.Width, scaledImage.Height)

            Return resultImage
        Finally
            If Not graphic Is Nothing Then
                graphic.Dispose()
            End If
            If Not stringFormat Is Nothing Then
                stringFormat.Dispose()
            End If
            If Not bitmap Is Nothing Then
                bitmap.Dispose()
            End If
            If Not scaledImage Is Nothing Then
                scaledImage.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Draws the whole page at zoom 1, fits and centres it both ways in the target, and frames it.
    ''' A Nothing page throws ArgumentNullException.
    ''' </summary>
    Public Function GetDocumentThumbnail(ByVal documentPage As Page,
                                         ByVal targetWidth As Integer,
                                         ByVal targetHeight As Integer) As Image
        If documentPage Is Nothing Then
            Throw New ArgumentNullException("documentPage")
        End If

        Dim bitmap As Bitmap = Nothing
        Dim graphic As Graphics = Nothing
        Dim scaledImage As Image = Nothing
        Dim resultImage As Image = Nothing
        Dim rectanglePen As Pen = Nothing
        Dim stringFormat As StringFormat = Nothing

        Try
            'Create width of bitmap based on pageWidth and document zoom level
            Dim pageWidth As Integer = documentPage.Width

            Dim pageHeight As Integer = documentPage.Height

            ' A zero or negative page size makes this constructor throw ArgumentException, which
            ' is not caught here.
            bitmap = New Bitmap(pageWidth, pageHeight)
            graphic = Graphics.FromImage(bitmap)
            graphic.Clear(Color.White)

            Dim destinationTopOffset As Integer
            Dim destinationLeftOffset As Integer

            stringFormat = StringFormat.GenericDefault
            stringFormat.FormatFlags = StringFormatFlags.NoClip
            graphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            graphic.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            destinationTopOffset = 0
            destinationLeftOffset = 0
            ' The page is drawn at zoom 1.0, which is why the bitmap above is sized straight from
            ' the page Width and Height.
            documentPage.Draw(graphic, destinationLeftOffset, destinationTopOffset, 1.0, False, False)

            Dim callBack As New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)

            'Scale the thumbnail drawing to the maximum height of the thumbnail
            'picture box.
            Dim scale As Double
            With bitmap
                ' For example, an 850x1100 page into 170x170 gives factors 0.2 and about 0.155.
                ' The smaller wins, giving 131x170, then left = (170 - 131) \ 2 = 19 and top = 0.
                scale = Math.Min((targetWidth) / CDbl(.Width), (targetHeight) / CDbl(.Height))
                Dim scaledWidth As Integer = CInt((scale * CDbl(.Width)))
                Dim scaledHeight As Integer = CInt((scale * CDbl(.Height)))

                Try
                    ' Same fallback as for design groups: a bordered blank of the target size.
                    scaledImage = .GetThumbnailImage(scaledWidth, scaledHeight, callBack, IntPtr.Zero)

                Catch ex As AccessViolationException
                    ' Access violation error getting thumbnail from image
                    Return GetBlankThumbnail(targetWidth, targetHeight, True)

                End Try

            End With

            'Return result
            resultImage = New Bitmap(targetWidth, targetHeight)
            graphic.Dispose()
            graphic = Graphics.FromImage(resultImage)
            graphic.Clear(Color.White)

            Dim top As Integer
            Dim left As Integer
            If scaledImage.Height < targetHeight Then
                'Push down
                top = CInt((targetHeight - scaledImage.Height)) \ 2
            End If
            If scaledImage.Width < targetWidth Then
                'Push right
                left = CInt((targetWidth - scaledImage.Width)) \ 2
            End If
            graphic.DrawImage(scaledImage, left, top, scaledImage.Width, scaledImage.Height)

            rectanglePen = New Pen(Color.DarkGray, 1.0)
            ' The frame follows the scaled picture rather than the target, and the -1 keeps its
            ' right and bottom lines inside the drawn pixels.
            graphic.DrawRectangle(rectanglePen, left, top, scaledImage.Width - 1, scaledImage.Height - 1)

            Return resultImage
        Finally
            If Not rectanglePen Is Nothing Then
                rectanglePen.Dispose()
            End If
            If Not graphic Is Nothing Then
                graphic.Dispose()
            End If
            If Not stringFormat Is Nothing Then
                stringFormat.Dispose()
            End If
            If Not bitmap Is Nothing Then
                bitmap.Dispose()
            End If
            If Not scaledImage Is Nothing Then
                scaledImage.Dispose()
            End If
        End Try
    End Function

    Public Function GetThumbnailFromFile(ByVal filePath As String,
                                         ByVal targetWidth As Integer,
                                         ByVal targetHeight As Integer) As Image
        Dim xmlDoc As New XmlDocument
        Dim resultImage As Image = Nothing
        Dim xmlStream As FileStream

        'Do not resolve external entities or DTDs
        xmlDoc.XmlResolver = Nothing

        Try
            ' FileShare.None opens the file exclusively. If another process has it open, this
            ' throws IOException and the function returns Nothing.
            xmlStream = IO.File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)

        Catch ex As ArgumentNullException
            'path is null.
            Return Nothing

        Catch ex As System.ArgumentOutOfRangeException
            'access parameter is not a valid FileAccess value.
            ' -or-
            'access parameter is not a valid FileShare value.
            Return Nothing

        Catch ex As ArgumentException
            'path parameter is a zero-length string, contains only white space, 
            'or contains one or more invalid characters.
            ' -or-
            'mode parameter is Append and access is not FileAccess.Write.
            Return Nothing

        Catch ex As UnauthorizedAccessException
            'Access to the file is denied (varies because of security permissions).
            Return Nothing

        Catch ex As NotSupportedException
            'Path parameter is in an invalid format.
            Return Nothing

        Catch ex As System.IO.DirectoryNotFoundException
            'The specified path is invalid (for example, it is on an 
            'unmapped drive).
            Return Nothing

        Catch ex As System.IO.PathTooLongException
            'The specified path, file name, or both exceed the system-defined 
            'maximum length.
            Return Nothing

        Catch ex As System.IO.FileNotFoundException
            'The file cannot be found.
            Return Nothing

        Catch ex As System.IO.IOException
            'An I/O error occurred while opening the file.
            Return Nothing

        End Try

        Try
            xmlDoc.Load(xmlStream)

        Catch ex As XmlException
            'There is a load or parse error in the XML.
            xmlStream.Dispose()
            Return Nothing

        Catch ex As System.IO.IOException
            'An I/O error occurs.
            xmlStream.Dispose()
            Return Nothing

        End Try

        Try
            'Create node reader to search for the xml specific to this application.
            Dim nav As XPathNavigator = xmlDoc.CreateNavigator()
            ' Only the first Thumbnail element in this namespace is used. The text of its first
            ' child element is read as Base64 image data.
            Dim thumbs As XPathNodeIterator = nav.SelectDescendants("Thumbnail", "http://www.zallalor.com", True)
            thumbs.MoveNext()

            'Look for the child elements of the Thumbnail
            thumbs = thumbs.Current.SelectChildren(XPathNodeType.Element)

            'Did we find any?
            If thumbs.Count > 0 Then
                thumbs.MoveNext()
                ' Images wider than targetWidth are shrunk to that width, with height in
                ' proportion. Height is never limited, and narrower images come back at full size.
                resultImage = ImageFromBase64String(thumbs.Current.Value)

                'Did conversion from Base64String fail?
                If resultImage Is Nothing Then Return Nothing

                'Do we need to scale the image?
                If resultImage.Width > targetWidth Then
                    'Scale the image
                    Dim originalImage As Image = resultImage
                    resultImage = ScaleImageToWidth(originalImage, targetWidth)
                    originalImage.Dispose()
                End If
            End If

        Catch ex As ArgumentNullException
            'xpath is null. -or- nsManager is null, but the XPath expression contains a prefix.

        Catch ex As ArgumentException
            'The XPath expression is not valid. 
            'The XPathNavigator did not understand the XPath expression.

        Finally
            ' This runs on every path once the file is open. The decoded image is a redrawn copy,
            ' so it does not need the stream.
            xmlStream.Close()
            xmlStream.Dispose()

        End Try

        ' This is Nothing when the Thumbnail element has no child elements or when decoding fails.
        Return resultImage
    End Function

    ''' <summary>
    ''' Fills the target size with white. With border False the pen is white, so the frame cannot be
    ''' seen.
    ''' </summary>
    Public Function GetBlankThumbnail(ByVal targetWidth As Integer,
                                      ByVal targetHeight As Integer,
                                      ByVal border As Boolean) As Image
        Dim graphic As Graphics = Nothing
        Dim resultImage As Image = Nothing
        Dim rectanglePen As Pen = Nothing

        Try
            resultImage = New Bitmap(targetWidth, targetHeight)
            graphic = Graphics.FromImage(resultImage)
            graphic.Clear(Color.White)

            If border Then
                rectanglePen = New Pen(Color.DarkGray, 1.0)
            Else
                rectanglePen = New Pen(Color.White, 0.0)
            End If

            ' The -1 keeps the right and bottom lines inside the bitmap.
            graphic.DrawRectangle(rectanglePen, 0, 0, targetWidth - 1, targetHeight - 1)
            Return resultImage

        Finally
            If Not rectanglePen Is Nothing Then
                rectanglePen.Dispose()
            End If
            If Not graphic Is Nothing Then
                graphic.Dispose()
            End If
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Only OutOfMemoryException, which Image.FromFile raises for an unrecognised format, counts as
    ''' not an image. Other load errors reach the caller.
    ''' </summary>
    Public Function IsAnImageFile(ByVal fileName As String) As Boolean
        'Ensure the file exists
        If Not IO.File.Exists(fileName) Then
            Return False
        End If

        Try
            'Attempt to load the file to an image. 
            Dim imageToCheck As Image = Image.FromFile(fileName)
            imageToCheck.Dispose()
        Catch ex As OutOfMemoryException
            'If the file specified does not have a recognized image file format
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The source is stretched to width by height with no regard for its ratio.
    ''' </summary>
    Public Function BitmapFromImage(ByVal source As System.Drawing.Image,
                                    ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim result As Bitmap = Nothing

        result = New Bitmap(source, width, height)
        Return result
    End Function
End Module
