' Shows a boxed table of prices, with one label per ShoppingItem that reads its singular name and
' its unit price in the current currency, laid out in one or two columns. The calls must run in
' order. CreateStructure builds the labels. RefreshStructureFormat styles them and picks the
' column split from the widest label. CalculateDimensions sizes the box from that split, and
' SetLocationLeft and SetLocationTop place each label. Those steps share m_labels and
' m_columnSplit. The Adjust methods shift the box and its labels together, and Draw paints the
' outline and then the labels at a zoom.
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace Money
''' <summary>
''' A reference table of fixed unit prices that might appear in one
''' or more ShoppingProblems.
''' </summary>
Public Class ShoppingPricelist
    Inherits ZallaLor.MathResourceStudio5.Items.ReferenceList

    Private m_labels As New ZallaLor.MathResourceStudio5.Components.XLabelCollection

    ''' <summary>
    ''' The constructor replaces this with its argument, so the pricelist shares its item collection
    ''' with the caller until it is cloned.
    ''' </summary>
    Private m_shoppingItems As New ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of ShoppingItem)

    ''' <summary>
    ''' Count of labels in the left column; the rest go in the right column. It stays 0 until
    ''' RefreshStructureFormat runs, and with 0 the layout loops put nothing in the left column.
    ''' </summary>
    Private m_columnSplit As Integer

    ''' <summary>
    ''' Gap in pixels between the box edge and the labels, used at the left of the first column and
    ''' above and below the labels.
    ''' </summary>
    Private m_padding As Integer = 6

    Public Sub New(ByVal shoppingItems As ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of ShoppingItem))
        m_shoppingItems = shoppingItems
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first lets the labels be rebuilt after the items change without leaving stale
        ' or duplicate labels.
        m_labels.Clear()

        Dim count As Integer

        For Each item As ShoppingItem In m_shoppingItems
            Dim newLabel As New Components.XLabel
            newLabel.Alignment = StringAlignment.Near
            newLabel.Text = item.Singular & " = " & MyMath.Utilities.NumberToCurrentCurrency(item.UnitPrice)
            m_labels.Add(newLabel, count)
            count += 1
        Next
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal width As Integer)
        If font Is Nothing Then
            ' With no font given, a 12-point sans-serif font is used.
            font = FontUtilities.GetFullStyleSansSerifFont(12.0!)
        End If

        Me.Color = color

        'Set label font and color
        'Also, find widest label
        Dim widestLabel As Integer

        For Each label As Components.XLabel In m_labels
            label.Font = font
            ' Widths must be recalculated after the font is set, or the widest-label test would
            ' use stale sizes.
            label.CalculateDimensions()
            If label.Width > widestLabel Then
                widestLabel = label.Width
            End If
            label.Color = color
        Next


        'Set column split
        If widestLabel * 2 > width Then
            ' Two columns need room for two widest labels side by side; otherwise every label
            ' stays in the left column. For example, with 5 labels and width 200, a widest label
            ' of 120 gives 240 > 200, so the split is 5; a widest label of 80 gives 160, and since
            ' 5 is odd the split is 5 \ 2 + 1 = 3, three labels left and two right.
            m_columnSplit = m_labels.Count
        ElseIf MyMath.Utilities.IsEven(m_labels.Count) Then
            m_columnSplit = m_labels.Count \ 2
        Else
            m_columnSplit = m_labels.Count \ 2 + 1
        End If
    End Sub

    Public Shadows Sub CalculateDimensions()
        Dim totalHeight As Integer

        'Add up the 2-column method labels
        For i As Integer = 0 To m_columnSplit - 1
            ' Only the left column is summed, because it holds as many labels as the right column
            ' or one more.
            totalHeight += m_labels(i).Height
        Next

        ' Padding is added once above the labels and once below them.
        totalHeight += m_padding * 2

        Me.Height = totalHeight
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'Set to left-hand column.
        For i As Integer = 0 To m_columnSplit - 1
            m_labels(i).Left = left + m_padding
        Next

        'Set to right-hand column
        For i As Integer = m_columnSplit To m_labels.Count - 1
            ' The right column starts at the middle of columnWidth, with no padding added.
            m_labels(i).Left = left + columnWidth \ 2
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'Set to left-hand column.
        Dim currentLocation As Integer = top + m_padding
        For i As Integer = 0 To m_columnSplit - 1
            m_labels(i).Top = currentLocation
            currentLocation += m_labels(i).Height
        Next

        'Set to right-hand column
        currentLocation = top + m_padding
        ' The position restarts at the top so both columns begin on the same row.
        For i As Integer = m_columnSplit To m_labels.Count - 1
            m_labels(i).Top = currentLocation
            currentLocation += m_labels(i).Height
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MyMath.Utilities.GetMessageBoxOptions())
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each label As Components.XLabel In m_labels
            label.Color = newColor
        Next
    End Sub

    'Adjustment methods for when shoppingPricelist is moved by itself
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As Components.XLabel In m_labels
            ' Labels keep absolute positions, so moving the box must move each label by the same
            ' amount.
            label.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As Components.XLabel In m_labels
            label.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the reference fields. They are replaced below so that laying out
        ' or editing the clone leaves the original's labels and items alone.
        Dim newPricelist As ShoppingPricelist = DirectCast(Me.MemberwiseClone(), ShoppingPricelist)

        'Fix reference fields
        newPricelist.m_labels = DirectCast(Me.m_labels.Clone(), Components.XLabelCollection)
        Dim newShoppingItems As New ZallaLor.MathResourceStudio5.MyCollections.TCollection(Of ShoppingItem)
        For Each item As ShoppingItem In Me.m_shoppingItems
            newShoppingItems.Add(DirectCast(item.Clone(), ShoppingItem))
        Next
        newPricelist.m_shoppingItems = newShoppingItems

        Return newPricelist
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' The pen width scales with zoom. Offsets are subtracted after scaling, so they are in
        ' zoomed units.
        Dim thisPen As New Pen(Me.Color, 1.0! * zoom)
        Dim x As Single = (Me.Left * zoom) - offsetLeft
        Dim y As Single = (Me.Top * zoom) - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom

        graphics.DrawRectangle(thisPen, x, y, width, height)

        'Then draw the labels:
        For Each label As Components.XLabel In m_labels
            ' Each label applies the zoom and offsets itself.
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        thisPen.Dispose()
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
