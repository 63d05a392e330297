Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties.Common

''' <summary>
''' The part of one display element that lies in one page column. An element that does not fit
''' continues in a new segment in the next column or on the next page. Items are the data model's
''' own items, moved to page coordinates.
''' </summary>
Public Class PageElementSegment

    Private Const BannerText As String = "Evaluation Edition"

    Public Property DataElementIndex As Integer
    Public Property DataSectionIndex As Integer
    Public Property PageNumber As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public ReadOnly Property Items As New TCollection(Of Item)
    Public Property BackgroundColor As Color
    Public Property Border As BorderProperties
    Public Property Padding As PaddingProperties
    Public Property AnswerBankBackgroundColor As Color
    Public Property AnswerBankBorder As BorderProperties
    Public Property AnswerBankPadding As PaddingProperties
    ''' <summary>
    ''' False puts the evaluation banner across the segment when it is printed in the Evaluation
    ''' edition.
    ''' </summary>
    Public Property OkToPrintForLimited As Boolean
    Friend Property IsFirstSegment As Boolean
    Friend Property IsLastSegment As Boolean

    ' The answer-bank box on this segment, in page coordinates; empty when no bank row is here.
    Private _answerBankTop As Integer = Integer.MaxValue
    Private _answerBankBottom As Integer

    Friend Sub New(ByVal element As DisplayElement, ByVal left As Integer, ByVal top As Integer,
                   ByVal pageNumber As Integer, ByVal isFirstSegment As Boolean,
                   ByVal okToPrintForLimited As Boolean)
        Me.DataElementIndex = element.DataElementIndex
        Me.DataSectionIndex = element.DataSectionIndex
        Me.PageNumber = pageNumber
        Me.Left = left
        Me.Top = top
        Me.Width = element.Width
        Me.BackgroundColor = element.BackgroundColor
        Me.Border = element.Border
        Me.Padding = element.Padding
        Me.AnswerBankBackgroundColor = element.AnswerBankBackgroundColor
        Me.AnswerBankBorder = element.AnswerBankBorder
        Me.AnswerBankPadding = element.AnswerBankPadding
        Me.OkToPrintForLimited = okToPrintForLimited
        Me.IsFirstSegment = isFirstSegment
    End Sub

    ''' <summary>
    ''' Moves the row's items from element-relative to page coordinates (once per build) and adds
    ''' them. Returns the number of exercises in the row.
    ''' </summary>
    Friend Function AddRow(ByVal row As DisplayRow, ByVal rowTop As Integer, ByVal pageNumber As Integer) As Integer
        Dim exercises As Integer
        For Each rowItem As Item In row.MyItems
            rowItem.AdjustLocationLeft(Me.Left)
            rowItem.AdjustLocationTop(rowTop)
            rowItem.PageNumber = pageNumber
            Items.Add(rowItem)
            If rowItem.ItemType = ItemTypeEnumeration.Exercise Then exercises += 1
            If rowItem.ItemType = ItemTypeEnumeration.AnswerBank AndAlso AnswerBankBorder IsNot Nothing AndAlso AnswerBankPadding IsNot Nothing Then
                _answerBankTop = Math.Min(_answerBankTop, rowItem.Top - AnswerBankPadding.Top - AnswerBankBorder.LineWidth)
                _answerBankBottom = rowTop + row.Height
            End If
        Next
        Return exercises
    End Function

    ''' <summary>
    ''' Background, border, answer-bank box, items, then (printing in the Evaluation edition only)
    ''' the banner.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal printing As Boolean)
        PageSectionSegment.FillBackground(graphics, BackgroundColor, Left, Top, Width, Height, offsetLeft, offsetTop, zoom)
        PageSectionSegment.DrawBorder(graphics, Border, Left, Top, Width, Height, offsetLeft, offsetTop, zoom, IsFirstSegment, IsLastSegment)

        If _answerBankBottom > _answerBankTop Then
            Dim bankLeft As Integer = Left + Padding.Left
            Dim bankWidth As Integer = Width - Padding.Left - Padding.Right
            PageSectionSegment.FillBackground(graphics, AnswerBankBackgroundColor, bankLeft, _answerBankTop, bankWidth, _answerBankBottom - _answerBankTop, offsetLeft, offsetTop, zoom)
            PageSectionSegment.DrawBorder(graphics, AnswerBankBorder, bankLeft, _answerBankTop, bankWidth, _answerBankBottom - _answerBankTop, offsetLeft, offsetTop, zoom, True, True)
        End If

        For Each segmentItem As Item In Items
            segmentItem.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        If printing AndAlso MyGlobalVariables.Evaluation AndAlso Not OkToPrintForLimited Then
            DrawBanner(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    ''' <summary>
    ''' A grey band with the banner text across the middle of the segment, at most 40 units tall.
    ''' </summary>
    Private Sub DrawBanner(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        Dim bandHeight As Integer = Math.Max(Math.Min(Height, 40), 1)
        Dim band As New RectangleF(Left * zoom - offsetLeft, (Top + (Height - bandHeight) / 2.0F) * zoom - offsetTop,
                                   Width * zoom, bandHeight * zoom)
        ' Font sizes are in points; one unit is 0.72 point, and the text takes half the band.
        Using bandBrush As New SolidBrush(Color.FromArgb(170, Color.LightGray)),
              textBrush As New SolidBrush(Color.DimGray),
              bannerFont As New Font(FontFamily.GenericSansSerif, bandHeight * 0.36F * zoom, FontStyle.Bold),
              centred As New StringFormat()
            centred.Alignment = StringAlignment.Center
            centred.LineAlignment = StringAlignment.Center
            graphics.FillRectangle(bandBrush, band)
            graphics.DrawString(BannerText, bannerFont, textBrush, band, centred)
        End Using
    End Sub

End Class
