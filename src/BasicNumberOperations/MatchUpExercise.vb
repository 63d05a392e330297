' Lays out and draws a match-up exercise. It is a bordered box with one question row per operation
' on the left and one answer per operation on the right, where the answers are moved to other rows
' so they must be matched. MatchUpValueSet holds the OperationValues items, gives each a scrambled
' letter and a scrambled row (MatchIndex), fills in their solutions, and reads or writes them as
' XML. MatchUpExercise turns each item into a MatchQuestion and a MatchAnswer at the same list
' index, and that shared index is what joins a question to its answer when key lines are drawn.
' Layout depends on call order: CreateStructure, RefreshStructureFormat, CalculateDimensions, then
' SetLocationLeft and SetLocationTop, because each step reads values stored by the earlier ones.
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.MyMath.Utilities
Imports System.Windows.Forms

Namespace BasicNumberOperations
Public Class MatchUpExercise
    Inherits Exercise

    ''' <summary>
    ''' Questions and answers are built in the value set's item order, so index n in both lists
    ''' refers to the same operation; SetLocationTop and DrawLines rely on this pairing.
    ''' </summary>
    Private _valueSet As New MatchUpValueSet, _matchQuestions As New TCollection(Of MatchQuestion), _matchAnswers As New TCollection(Of MatchAnswer)
    ''' <summary>
    ''' _border is the outer frame in unzoomed units and _padding is the gap between it and the
    ''' rows; _matchUpWidth and _matchingOptions are set only by RefreshStructureFormat.
    ''' </summary>
    Private _matchUpWidth As Integer, _matchingOptions As MatchingEnumeration, _border As Rectangle, _padding As Integer = 4

    Public Sub New(ByVal valueSet As MatchUpValueSet)
        _valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Both lists are cleared and rebuilt, one question and one answer per item, so repeated calls
    ''' never duplicate rows.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Dim matchQuestion As MatchQuestion

        _matchQuestions.Clear()
        For Each v As OperationValues In _valueSet.OperationValuesCollection
            matchQuestion = New MatchQuestion(v)
            matchQuestion.CreateStructure()
            _matchQuestions.Add(matchQuestion)
        Next

        Dim matchAnswer As MatchAnswer

        _matchAnswers.Clear()
        For Each v As OperationValues In _valueSet.OperationValuesCollection
            matchAnswer = New MatchAnswer(v)
            matchAnswer.CreateStructure()
            _matchAnswers.Add(matchAnswer)
        Next
    End Sub

    ''' <summary>
    ''' Stores the width and matching mode that later layout and drawing read; answers receive font
    ''' and color here, while only questions receive the key color.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal matchUpWidth As Integer, ByVal matchingOptions As MatchingEnumeration)
        Me.KeyColor = keyColor : _matchUpWidth = matchUpWidth : _matchingOptions = matchingOptions
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.MatchingOptions = matchingOptions
            matchQuestion.RefreshStructureFormat(font, color, keyColor)
        Next
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.MatchingOptions = matchingOptions
            matchAnswer.RefreshStructureFormat(font, color)
        Next
    End Sub

    ''' <summary>
    ''' Children are measured first because the height sum here and the widest-item searches in
    ''' SetLocationLeft read their Height and Width.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.CalculateDimensions()
        Next

        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.CalculateDimensions()
        Next
        CalculateInnerWidthHorizontal() : CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        InnerWidth = _matchUpWidth : OuterWidth = _matchUpWidth
        ' The border starts ExerciseNumberingAreaWidth + 4 right of the exercise's left edge, so
        ' this width puts its right edge exactly at left + _matchUpWidth; width 300 with a
        ' numbering area of 30 gives a border 266 wide.
        _border.Width = _matchUpWidth - (ExerciseNumberingAreaWidth + 4)
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer
        For Each matchQuestion As MatchQuestion In _matchQuestions
            ' Each row adds 8 units of spacing, the same step SetLocationTop uses; three rows 20
            ' high give 84.
            height += matchQuestion.Height + 8
        Next
        ' Padding is added only to the border, so InnerHeight excludes it; 84 becomes a border 92
        ' high with padding 4.
        _border.Height = height + (_padding * 2)
        InnerHeight = height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        _border.X = left + ExerciseNumberingAreaWidth + 4

        ' Questions are left-aligned just inside the border; with left 0, numbering area 30 and
        ' padding 4 they start at 38.
        Dim newLeft As Integer = left + ExerciseNumberingAreaWidth + 4 + _padding, maxQuestionWidth As Integer, maxAnswerWidth As Integer
        For Each matchQuestion As MatchQuestion In _matchQuestions
            If matchQuestion.Width > maxQuestionWidth Then maxQuestionWidth = matchQuestion.Width
        Next
        ' All questions share one connection x just right of the widest question, so key lines
        ' start from a straight column; a widest question of 100 at 38 puts it at 138.
        Dim connectionOffset As Integer = newLeft + maxQuestionWidth
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.SetLocationLeft(newLeft, connectionOffset)
        Next

        For Each matchAnswer As MatchAnswer In _matchAnswers
            If matchAnswer.Width > maxAnswerWidth Then maxAnswerWidth = matchAnswer.Width
        Next
        ' Answers are right-aligned as a block so the widest one ends _padding inside the border's
        ' right edge; width 300 and a widest answer of 50 put every answer at 246.
        newLeft = left + _matchUpWidth - maxAnswerWidth - _padding : connectionOffset = left + _matchUpWidth - _padding
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.SetLocationLeft(newLeft)
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _border.Y = top

        Dim newTop As Integer = top + _padding
        For Each matchQuestion As MatchQuestion In _matchQuestions
            ' Question rows stack downward from the padded top, each advanced by its height plus
            ' 8.
            matchQuestion.SetLocationTop(newTop)
            newTop += matchQuestion.Height + 8
        Next

        newTop = top + _padding
        For n As Integer = 0 To _matchAnswers.Count - 1
            ' Answer n is placed on the row of question MatchIndex rather than row n, which
            ' scrambles answers vertically; MatchIndex must lie between 0 and Count - 1, and
            ' questions must already be placed by the loop above. MatchIndex values 2, 0, 1 put
            ' the first answer beside the third question.
            Dim matchQuestionIndex As Integer = _valueSet.OperationValuesCollection(n).MatchIndex
            _matchAnswers(n).SetLocationTop(_matchQuestions(matchQuestionIndex).Top)
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.KeyColor = keyColor
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.RefreshKeyColor(keyColor)
        Next
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.RefreshKeyColor(keyColor)
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Shows the no-editor information box instead of opening an editor; nothing assigns the
        ' result, so the function returns False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.ApplyFontColorChange(newColor)
        Next
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.ApplyFontColorChange(newColor)
        Next
    End Sub

    ''' <summary>
    ''' Every child and the border move by the same amount, keeping the layout from SetLocationLeft
    ''' without recomputing it.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.AdjustLocationLeft(leftAdjustment)
        Next
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.AdjustLocationLeft(leftAdjustment)
        Next
        _border.X += leftAdjustment
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, shifting children and border together.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.AdjustLocationTop(topAdjustment)
        Next
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.AdjustLocationTop(topAdjustment)
        Next
        _border.Y += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave the copy sharing the value set, both child lists and the
    ''' number label, so each is replaced with its own clone; _border is a Rectangle structure and
    ''' is copied by value.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim matchUpExercise As MatchUpExercise = DirectCast(MemberwiseClone(), MatchUpExercise)
        matchUpExercise._valueSet = DirectCast(_valueSet.Clone(), MatchUpValueSet)
        Dim matchQuestions As New TCollection(Of MatchQuestion)
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestions.Add(DirectCast(matchQuestion.Clone(), MatchQuestion))
        Next
        matchUpExercise._matchQuestions = matchQuestions
        Dim matchAnswers As New TCollection(Of MatchAnswer)
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswers.Add(DirectCast(matchAnswer.Clone(), MatchAnswer))
        Next
        matchUpExercise._matchAnswers = matchAnswers
        matchUpExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
        Return matchUpExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        For Each matchQuestion As MatchQuestion In _matchQuestions
            matchQuestion.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        For Each matchAnswer As MatchAnswer In _matchAnswers
            matchAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next
        ' Key lines are drawn only when the key is shown and the matching mode is not Letters; the
        ' border is drawn in every case.
        If drawKey And _matchingOptions <> MatchingEnumeration.Letters Then DrawLines(graphics, offsetLeft, offsetTop, zoom)
        DrawBorder(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Private Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Dim myPen As New Pen(Color.Black, 1.0F * zoom)
        ' Coordinates are scaled by zoom first and the offsets subtracted after, so offsets are in
        ' zoomed pixels; the pen width also grows with zoom.
        Dim rectangle As New Rectangle(CInt(_border.X * zoom - offsetLeft), CInt(_border.Y * zoom - offsetTop), CInt(_border.Width * zoom), CInt(_border.Height * zoom))
        graphics.DrawRectangle(myPen, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
        myPen.Dispose()
    End Sub

    Private Sub DrawLines(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Dim myPen As New Pen(KeyColor, 1.0F * zoom)
        Dim startX As Integer, endX As Integer, startY As Integer, endY As Integer
        ' Question n is joined to answer n; because answers sit on scrambled rows, each line
        ' slants from a question's connection point to wherever its answer was placed.
        For n As Integer = 0 To _matchQuestions.Count - 1
            startX = CInt(_matchQuestions(n).ConnectionPoint.X * zoom) - offsetLeft
            startY = CInt(_matchQuestions(n).ConnectionPoint.Y * zoom) - offsetTop
            endX = CInt(_matchAnswers(n).ConnectionPoint.X * zoom) - offsetLeft
            endY = CInt(_matchAnswers(n).ConnectionPoint.Y * zoom) - offsetTop
            graphics.DrawLine(myPen, startX, startY, endX, endY)
        Next
        myPen.Dispose()
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class

''' <summary>
''' Owns the OperationValues items behind one match-up exercise and prepares their letters, rows,
''' solutions and XML form.
''' </summary>
Public Class MatchUpValueSet
    Implements ICloneable

    Private _operationValuesCollection As New TCollection(Of OperationValues)

    Public ReadOnly Property OperationValuesCollection() As TCollection(Of OperationValues)
        Get
            Return _operationValuesCollection
        End Get
    End Property

    ''' <summary>
    ''' Replaces the current collection with the one passed in instead of adding its items.
    ''' </summary>
    Public Sub AddOperationValuesCollection(ByVal collection As TCollection(Of OperationValues))
        _operationValuesCollection = collection
    End Sub

    Public Sub SetMatchingIndexes()
        ' Two separately scrambled lists are taken so the letter an item shows and the row its
        ' answer lands on do not follow each other; item n takes entry n of each list.
        Dim collectionIntegers As TCollection(Of Integer) = GetScrambledIntegers(OperationValuesCollection.Count)
        Dim n As Integer, matchIndexes As TCollection(Of Integer) = GetScrambledIntegers(OperationValuesCollection.Count)

        For Each item As OperationValues In OperationValuesCollection
            ' The list value is raised by one before GetLetterForNumber, and the letter is
            ' upper-cased using the current culture.
            item.MatchLetter = (GetLetterForNumber(collectionIntegers(n) + 1)).ToUpper(System.Globalization.CultureInfo.CurrentCulture)
            item.MatchIndex = matchIndexes(n)
            n += 1
        Next
    End Sub

    Public Sub CalculateSolution()
        Dim x As Integer = 1
        For Each item As OperationValues In OperationValuesCollection
            item.CalculateSolution()
            ' Index is 1-based in collection order, so the first item gets 1 and the third gets 3.
            item.Index = x
            x += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes a valueSet element holding an operationValuesCollection element with one child per
    ''' item; a Nothing writer is returned unchanged and nothing is written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")

            writer.WriteStartElement("operationValuesCollection")
            For Each item As OperationValues In OperationValuesCollection
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement() 'operationValuesCollection

            writer.WriteEndElement() 'valueSet
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Items read here are appended to the current collection, which is not cleared first, so
        ' reading twice doubles the items.
        If iterator Is Nothing = False Then
            ' Move to the "matchUp" element...
            iterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            ' Move to the first child of "valueSet"...
            iterator.MoveNext()

            Dim operationValues As OperationValues, childIterator As System.Xml.XPath.XPathNodeIterator

            ' Move to the child iterators with the operation values...
            childIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            ' Iterate through the child nodes (a collection of operation values) to get the data...
            If childIterator.Count > 0 Then
                Dim valuesIterator As System.Xml.XPath.XPathNodeIterator
                ' Each child element becomes one new OperationValues, filled from that element's
                ' own child iterator.
                Do While childIterator.MoveNext()
                    operationValues = New OperationValues()
                    valuesIterator = childIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    operationValues.ReadXml(valuesIterator)
                    OperationValuesCollection.Add(operationValues)
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' The item collection is replaced with its clone so adding or removing items on the copy does
    ''' not change this set's collection.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim matchUpValueSet As MatchUpValueSet = DirectCast(MemberwiseClone(), MatchUpValueSet)
        matchUpValueSet._operationValuesCollection = DirectCast(_operationValuesCollection.Clone(), TCollection(Of OperationValues))
        Return matchUpValueSet
    End Function

End Class

''' <summary>
''' One arithmetic item: two operands, an operation, its computed solution, its display Index and
''' the letter and row used for matching.
''' </summary>
Public Class OperationValues
    Implements ICloneable

    Private _index As Integer, _operation As OperationEnumeration, _value1 As Integer, _value2 As Integer, _solution As Integer, _matchLetter As String, _matchIndex As Integer

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property Operation() As OperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As OperationEnumeration)
            _operation = value
        End Set
    End Property

    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property

    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
        End Set
    End Property

    Public Property Solution() As Integer
        Get
            Return _solution
        End Get
        Set(ByVal value As Integer)
            _solution = value
        End Set
    End Property

    Public Property MatchLetter() As String
        Get
            Return _matchLetter
        End Get
        Set(ByVal value As String)
            _matchLetter = value
        End Set
    End Property

    Public Property MatchIndex() As Integer
        Get
            Return _matchIndex
        End Get
        Set(ByVal value As Integer)
            _matchIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Division is integer division, which truncates, so 7 and 2 give 3; a zero on either side
    ''' gives 0, which also avoids dividing by zero. Any other Operation value leaves Solution
    ''' unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case Operation
            Case OperationEnumeration.Addition
                Solution = Value1 + Value2
            Case OperationEnumeration.Subtraction
                Solution = Value1 - Value2
            Case OperationEnumeration.Multiplication
                Solution = Value1 * Value2
            Case OperationEnumeration.Division
                If Value1 = 0 Or Value2 = 0 Then
                    Solution = 0
                Else
                    Solution = Value1 \ Value2
                End If
        End Select
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' Attributes are written in a fixed order that ReadXml depends on, numbers in invariant
    ''' culture and the operation as its integer value.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("operationValues")
            writer.WriteAttributeString("index", _index.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("matchIndex", _matchIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("matchLetter", _matchLetter)
            writer.WriteAttributeString("operation", CStr(CInt(_operation)))
            writer.WriteAttributeString("solution", _solution.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value1", _value1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", _value2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, not by name, in exactly the order WriteXml writes them;
    ''' attributes in a different order would land in the wrong fields.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            iterator.Current.MoveToFirstAttribute()
            _index = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _matchIndex = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _matchLetter = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            ' The stored integer is turned back into the enumeration; CInt throws if the attribute
            ' text is not numeric.
            _operation = CType(CInt(iterator.Current.Value), OperationEnumeration)
            iterator.Current.MoveToNextAttribute()
            _solution = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _value1 = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _value2 = IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

End Class
End Namespace
