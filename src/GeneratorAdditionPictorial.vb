' Holds the settings and layout objects for a pictorial addition exercise. Two option classes
' expose integer ranges and sum limits to a SmartPropertyGrid, and each grid row they add is
' tagged ExerciseSetGenerate. PictorialAdditionTable shows a count as rows of up to five picture
' cells. Callers must run Build, then Refresh to size it, then set or adjust its location, and
' then Draw, because placement reads the sizes that Refresh writes. PictorialAdditionValueSet
' holds two addends, a solution and an image, and writes them to XML attributes and reads them
' back. Every class clones itself, and the table deep-copies its rows and cells.
Option Explicit On
Option Strict On

Public Class PictorialAdditionAddend2
    Implements ICloneable

    ''' <summary>
    ''' The defaults are 1 to 9. The setters do no checking, so the 1 to 20 bound applies only to
    ''' edits made through the grid validator, and nothing here keeps RangeLow at or below
    ''' RangeHigh.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is a full copy here, because both fields are value types.
        Return MemberwiseClone()
    End Function

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get

        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get

        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a subcategory whose two rows are bound by name to RangeHigh and RangeLow on this
    ''' instance. propGrid must not be Nothing, while categoryEnum and subcategoryName are passed on
    ''' unchecked.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subColl As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        subColl = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The bounds are formatted in the current culture for the help text, giving "1 to 20".
        ' They must be kept in step by hand with the 1 and 20 in the validator attributes.
        Dim valueRange1 As String = System.Convert.ToInt32(1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim valueRange2 As String = System.Convert.ToInt32(20).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim validValues As String = valueRange1 & " to " & valueRange2

        ' The row is bound through the string "RangeHigh", so renaming the property means updating
        ' this argument too.
        prop = propGrid.AppendProperty(subColl, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subColl, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class

Public Class PictorialAdditionLimitSums
    Implements ICloneable

    ''' <summary>
    ''' Limit starts False, so the minimum and maximum below take no part until the checkbox is
    ''' ticked.
    ''' </summary>
    Private _limit As Boolean
    ''' <summary>
    ''' The default bounds of 1 and 20 match the validator's allowed range exactly.
    ''' </summary>
    Private _sumMinimum As Integer = 1
    Private _sumMaximum As Integer = 20

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> Public Property Limit() As Boolean
        Get
            Return _limit
        End Get

        Set(ByVal Value As Boolean)
            _limit = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> Public Property MinimumSum() As Integer
        Get
            Return _sumMinimum
        End Get

        Set(ByVal Value As Integer)
            _sumMinimum = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> Public Property MaximumSum() As Integer
        Get
            Return _sumMaximum
        End Get

        Set(ByVal Value As Integer)
            _sumMaximum = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the same kind of subcategory as the addend class, with a checkbox row for Limit
    ''' followed by the two numeric sum rows. Each row is bound by property name and tagged
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subColl As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        subColl = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        prop = propGrid.AppendProperty(subColl, 2, "Apply Limits", Me, "Limit", "")
        ' The registered "checkbox" feel and a checkbox look together make the Boolean row show
        ' and edit as a tick box instead of a text value.
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Specifies whether sums are limited based on the selected minimum and maximum. May override settings for addends."

        prop = propGrid.AppendProperty(subColl, 1, "Minimum Sum", Me, "MinimumSum", "")
        prop.Property.Comment = "Limits sums to the selected minimum. May override settings for addends."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subColl, 1, "Maximum Sum", Me, "MaximumSum", "")
        prop.Property.Comment = "Limits sums to the selected maximum. May override settings for addends."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class

''' <summary>
''' Lays out a count as a grid of image cells, five to a row, and draws the images plus an outer
''' border. Positions are kept in unscaled units and are turned into device coordinates only when
''' drawing.
''' </summary>
Public Class PictorialAdditionTable
    Implements ICloneable

    Public Property Visible As Boolean = True
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property MyColor As Color

    ''' <summary>
    ''' Build replaces these rows, and Clone swaps in a deep copy so that the clones never share Row
    ''' objects.
    ''' </summary>
    Private Rows As MyCollections.TCollection(Of Row) = New MyCollections.TCollection(Of Row)

    ''' <summary>
    ''' For value 12, lastRowCellCount is 2 and numberOfRows is 3, giving rows of 5, 5 and 2 cells.
    ''' For value 10 the remainder is 0, giving two full rows, and value 0 gives no rows at all.
    ''' Sizes and positions stay zero until Refresh and the location methods run.
    ''' </summary>
    Public Sub Build(ByVal value As Integer, ByVal myImage As Image)
        ' Clear the row list of current rows.
        Rows.Clear()
        ' Determine the number rows.
        Dim lastRowCellCount As Integer = value Mod 5
        Dim numberOfRows As Integer
        If lastRowCellCount = 0 Then
            numberOfRows = value \ 5
        Else
            numberOfRows = (value \ 5) + 1
        End If
        ' Create each row.
        For i As Integer = 0 To numberOfRows - 1
            Dim myRow As Row
            ' Determine if we create regular row or last row.
            If lastRowCellCount > 0 AndAlso i = numberOfRows - 1 Then
                myRow = New Row(lastRowCellCount, myImage)
            Else
                myRow = New Row(5, myImage)
            End If
            ' Set the row index number.
            myRow.Index = i
            ' Add the row to the collection.
            Rows.Add(myRow)
        Next
    End Sub

    ''' <summary>
    ''' For imageSize 30, each row and cell is 32 units and the table is 160 wide. Three rows make
    ''' it 96 high. The width is always based on five cells, even when the last row is shorter.
    ''' </summary>
    Public Sub Refresh(ByVal imageSize As Integer)
        ' Determine the row height (includes a 1 pixel margin).
        Dim rowHeight As Integer = imageSize + 2
        ' Define the overall table dimensions.
        Width = 5 * (imageSize + 2)
        Height = Rows.Count * rowHeight
        ' Refresh the rows.
        For Each myRow As Row In Rows
            myRow.Height = rowHeight
            myRow.Width = Width
            myRow.Refresh(imageSize)
        Next
    End Sub

    ''' <summary>
    ''' Insets the table by 4 units. For left 10, the table and its rows start at 14, and after
    ''' Refresh with imageSize 30 the cells start at 14, 46, 78 and so on.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        ' Set table area
        Dim Margin As Integer = 4
        Dim rowLeft As Integer = left + Margin
        Me.Left = rowLeft
        ' Set left location of the rows.
        For Each myRow As Row In Rows
            myRow.SetLocationLeft(Me.Left)
        Next
    End Sub

    ''' <summary>
    ''' The row pitch is worked out from Height, so Refresh must run first, or every row gets the
    ''' same top. With no rows, the division by zero is caught, rowHeight stays 0 and the loop has
    ''' nothing to place.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        ' Set the table area
        Me.Top = top
        Dim rowTop As Integer = Me.Top
        ' Determine the height of each row.
        Dim rowHeight As Integer
        Try
            rowHeight = Me.Height \ Rows.Count
        Catch ex As DivideByZeroException

        End Try
        ' Set top location of the rows.
        For Each myRow As Row In Rows
            myRow.SetLocationTop(rowTop)
            rowTop += rowHeight
        Next
    End Sub

    ''' <summary>
    ''' Shifts the table and every row and cell by a relative amount. Unlike the Set methods, it
    ''' keeps the existing spacing.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Adjust the table area
        Left += leftAdjustment
        ' Adjust the location of the rows.
        For Each myRow As Row In Rows
            myRow.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Adjust the table area
        Me.Top += topAdjustment
        ' Adjust the location of the rows.
        For Each myRow As Row In Rows
            myRow.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Only the cell images are drawn here; the outer border comes from DrawLines.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ' Draw each row.
        For Each myRow As Row In Rows
            myRow.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
    End Sub

    ''' <summary>
    ''' Every unscaled coordinate is multiplied by zoom and then has the offset subtracted. For Left
    ''' 14, zoom 2 and offsetLeft 10, the left edge is drawn at x 18. The pen width grows with zoom,
    ''' and four lines make a rectangle around the table's full width and height.
    ''' </summary>
    Public Sub DrawLines(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        'Define a pen.
        Dim myPen As New Pen(Color.Black, 1.0F * zoom)
        ' Draw the table's vertical lines
        graphics.DrawLine(myPen, Left * zoom - offsetLeft, Top * zoom - offsetTop, _
                                 Left * zoom - offsetLeft, (Top + Height) * zoom - offsetTop)
        graphics.DrawLine(myPen, (Left + Width) * zoom - offsetLeft, Top * zoom - offsetTop, _
                                 (Left + Width) * zoom - offsetLeft, (Top + Height) * zoom - offsetTop)
        ' Draw the table's horizontal lines
        graphics.DrawLine(myPen, Left * zoom - offsetLeft, Top * zoom - offsetTop, _
                                 (Left + Width) * zoom - offsetLeft, Top * zoom - offsetTop)
        graphics.DrawLine(myPen, Left * zoom - offsetLeft, (Top + Height) * zoom - offsetTop, _
                                 (Left + Width) * zoom - offsetLeft, (Top + Height) * zoom - offsetTop)
        ' Dispose of the pen
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Rows and cells are copied, so moving the clone leaves the original where it is. Cell images
    ''' are still shared, because Cell.Clone is shallow.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedTable As PictorialAdditionTable = CType(MemberwiseClone(), PictorialAdditionTable)
        ' Clone row collection
        Dim copiedRowCollection As New MyCollections.TCollection(Of Row)
        For Each myRow As Row In Rows
            copiedRowCollection.Add(CType(myRow.Clone, Row))
        Next
        clonedTable.Rows = copiedRowCollection
        Return clonedTable
    End Function

    ''' <summary>
    ''' One horizontal strip of cells. The table passes each location and size change down through
    ''' the row to its cells.
    ''' </summary>
    Private Class Row
        Implements ICloneable

        Public Property Index As Integer
        Public Property Width As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Height As Integer
        Public Property Cells As MyCollections.TCollection(Of Cell) = New MyCollections.TCollection(Of Cell)

        ''' <summary>
        ''' Every cell gets a reference to the same image instance and a zero-based Index that runs
        ''' in left-to-right order.
        ''' </summary>
        Public Sub New(ByVal numberOfCells As Integer, ByVal selectedImage As Image)
            ' Create cells.
            For i As Integer = 0 To numberOfCells - 1
                Dim myCell As Cell = New Cell
                myCell.Index = i
                myCell.CellImage = selectedImage
                Cells.Add(myCell)
            Next
        End Sub

        ''' <summary>
        ''' Each cell is imageSize plus 2 on each side, which matches the row pitch the table uses.
        ''' </summary>
        Public Sub Refresh(ByVal imageSize As Integer)
            ' Refresh the cells.
            For Each myCell As Cell In Cells
                myCell.Height = imageSize + 2
                myCell.Width = imageSize + 2
                myCell.Refresh()
            Next
        End Sub

        ''' <summary>
        ''' Cells are placed one after another by their own Width. If Refresh has not run, every
        ''' width is 0 and all cells share the row's left edge.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            ' Set the left location.
            Me.Left = left
            ' Set the left location of the cells.
            Dim cellLeft As Integer = left
            For Each myCell As Cell In Cells
                myCell.SetLocationLeft(cellLeft)
                cellLeft += myCell.Width
            Next
        End Sub

        ''' <summary>
        ''' Every cell in a row gets the row's top; only the horizontal position differs between
        ''' cells.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            ' Set the top location.
            Me.Top = top
            ' Set the top location of the the cells.
            For Each Cell As Cell In Cells
                Cell.SetLocationTop(top)
            Next
        End Sub

        ''' <summary>
        ''' Moves the row and each of its cells by the same relative amount, so their spacing is
        ''' kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Adust the location of the row.
            Left += leftAdjustment
            ' Adjust the location of the cells.
            For Each myCell As Cell In Cells
                myCell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            ' Adjust the location of the row.
            Top += topAdjustment
            ' Adjust the location of the cells.
            For Each myCell As Cell In Cells
                myCell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            ' Draw the cells.
            For Each myCell As Cell In Cells
                myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
            Next
        End Sub

        ''' <summary>
        ''' Cells are copied one by one, so the cloned row owns a separate cell collection.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedRow As Row = CType(MemberwiseClone, Row)
            ' Clone the Cell collection.
            Dim copiedCellCollection As New MyCollections.TCollection(Of Cell)
            For Each myCell As Cell In Cells
                copiedCellCollection.Add(CType(myCell.Clone, Cell))
            Next
            ' Create new references for cloned object.
            clonedRow.Cells = copiedCellCollection
            ' Return the clone.
            Return clonedRow
        End Function
    End Class

    ''' <summary>
    ''' One picture slot, with a 1-unit margin on each side of the image.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        Public Property Index As Integer
        Public Property CellImage As Image
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        Public Sub Refresh()
            ' No internal structures to rebuild.
        End Sub

        ''' <summary>
        ''' Both graphics and myStringFormat must be non-null, or an exception is thrown.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
            ' Determine the cell area.
            Dim cellLeft As Single = (Left + 1) * zoom - offsetLeft
            Dim cellTop As Single = (Top + 1) * zoom - offsetTop
            Dim cellWidth As Single = (Width - 2) * zoom
            Dim cellHeight As Single = (Height - 2) * zoom
            Dim cellArea As New RectangleF(cellLeft, cellTop, cellWidth, cellHeight)
            ' Draw the cell image.
            If CellImage IsNot Nothing Then
                graphics.DrawImage(CellImage, cellArea)
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class
End Class

''' <summary>
''' One problem holding the two addends, the solution and the picture to show. It is stored in XML
''' as a single valueSet element.
''' </summary>
Public Class PictorialAdditionValueSet
    Implements ICloneable

    Public Sub New()

    End Sub

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property Solution As Integer
    Public Property MyImage As Image

    ''' <summary>
    ''' Returns the solution as plain text, and no separator formatting is applied.
    ''' </summary>
    Public Function AcquireFormattedSolution() As String
        Return CStr(Solution)
    End Function

    ''' <summary>
    ''' Writes the attributes in a fixed order: value1, value2, solution and then image. ReadXml
    ''' depends on that order. When writer is Nothing, nothing is written and Nothing is returned;
    ''' otherwise the same writer is returned so calls can be chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("value1", CStr(Value1))
            writer.WriteAttributeString("value2", CStr(Value2))
            writer.WriteAttributeString("solution", CStr(Solution))
            writer.WriteAttributeString("image", ImageUtilities.ImageToBase64String(MyImage))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' iterator.Current must be on a valueSet element. The first three attributes are read by
    ''' position, not by name, so an element written in another order would fill the wrong fields.
    ''' CInt throws if a value is not numeric.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Value1 = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value2 = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Solution = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' The fourth attribute is chosen by name, either the encoded image or an imageIndex.
            ' If it is neither, MyImage keeps its previous value.
            If iterator.Current.Name = "image" Then
                MyImage = ImageUtilities.ImageFromBase64String(CStr(iterator.Current.Value))
            ElseIf iterator.Current.Name = "imageIndex" Then
                MyImage = AcquireSelectedImage(CInt(iterator.Current.Value))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps indices 1 to 8 to the Star resources. Any other index, including 0 or a negative
    ''' number, falls back to Star1.
    ''' </summary>
    Private Function AcquireSelectedImage(ByVal selectedImageIndex As Integer) As Image
        Select Case selectedImageIndex
            Case 1
                Return My.Resources.Star1
            Case 2
                Return My.Resources.Star2
            Case 3
                Return My.Resources.Star3
            Case 4
                Return My.Resources.Star4
            Case 5
                Return My.Resources.Star5
            Case 6
                Return My.Resources.Star6
            Case 7
                Return My.Resources.Star7
            Case 8
                Return My.Resources.Star8
            Case Else
                Return My.Resources.Star1
        End Select
    End Function

    ''' <summary>
    ''' A shallow copy, so the clone and the original share the same MyImage instance.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
