' Builds and lays out one worksheet exercise that asks for the circumference, the area or both of
' a circle whose radius or diameter is shown. CirclesExercise owns the drawn items: a circle, two
' answer labels and two answer lines. CirclesValueSet holds the numbers, computes the answer
' strings and reads and writes them as XML attributes. CreateStructure builds the items,
' RefreshStructureFormat fills and styles them, CalculateDimensions measures them, and
' SetLocationLeft and SetLocationTop place them. Each of these steps reads what the previous one
' set. Edit changes the radius through a dialog and recomputes the value set.
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.Components
Imports ZallaLor.MathResourceStudio5.Items

''' <summary>
''' Labels and lines are looked up everywhere by the keys answer1, answer2, answerLine1 and
''' answerLine2, so these must match what CreateStructure adds.
''' </summary>
Public Class CirclesExercise : Inherits Exercise

#Region "Variables"

    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    Private m_circle As Circle
    ''' <summary>
    ''' The value set is the only source of the text that the circle and labels show; the second
    ''' constructor replaces this default one.
    ''' </summary>
    Private m_valueSet As New CirclesValueSet

#End Region

#Region "Constructors"

    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As CirclesValueSet)
        m_valueSet = valueSet

    End Sub

#End Region

    Public Overrides Sub CreateStructure()

        'This top part creates the core structure for the exercise

        'Empty what already exists
        m_labels.Clear()
        ' Clearing first means a repeated call rebuilds the keyed items instead of adding to those
        ' already present.
        m_lines.Clear()

        'create the custom circle item
        m_circle = New Circle

        ' Both answer labels are near-aligned, so their text starts at the same Left where
        ' SetLocationLeft starts the answer lines.
        Dim label As XLabel
        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "answer1")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "answer2")

        Dim line As XLine
        line = New XLine
        m_lines.Add(line, "answerLine1")
        line = New XLine
        m_lines.Add(line, "answerLine2")

    End Sub

    ''' <summary>
    ''' Must run after CreateStructure, which creates the circle and the keyed items filled here. It
    ''' sets text and fonts and then measures each label, so CalculateDimensions and SetLocationTop,
    ''' which read label heights, come after it.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color, ByVal circleSize As Integer)

        ' A missing font falls back to 12-point regular Arial from the worksheet font helper.
        If font Is Nothing Then font = FontUtilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)

        'Define stuff for the custom circle
        m_circle.Height = circleSize
        m_circle.Width = circleSize

        m_circle.DisplayedValue = m_valueSet.DisplayedValue()

        ' The circle shows the text from SetDisplayValue followed by the unit; for example, radius
        ' 5 shown as a diameter in cm gives 10 cm, apart from culture formatting.
        m_circle.Value = m_valueSet.DisplayValue + " " + m_valueSet.MeasurementUnit
        m_circle.Font = font
        m_circle.Color = color

        ' Now set up the label text
        Select Case m_valueSet.Task
            ' Only the combined task uses the second label and line. For a single task the second
            ' label is blanked and its line deactivated, and Draw checks that flag.
            Case CirclesTaskEnumeration.Circumference
                m_labels("answer1").Text = m_valueSet.SolutionCircumference
                m_labels("answer2").Text = String.Empty
                m_lines("answerLine2").Active = False
            Case CirclesTaskEnumeration.Area
                m_labels("answer1").Text = m_valueSet.SolutionArea
                m_labels("answer2").Text = String.Empty
                m_lines("answerLine2").Active = False
            Case CirclesTaskEnumeration.CircumferenceAndArea
                m_labels("answer1").Text = m_valueSet.SolutionCircumference
                m_labels("answer2").Text = m_valueSet.SolutionArea
                m_lines("answerLine2").Active = True
        End Select


        ' Each label is measured after its font and text are set, because its Height and Width
        ' feed the height sum, SetLocationTop and AcquireAnswerLabelWidth.
        m_labels("answer1").Font = font
        m_labels("answer1").Color = keyColor
        m_labels("answer1").CalculateDimensions()

        m_labels("answer2").Font = font
        m_labels("answer2").Color = keyColor
        m_labels("answer2").CalculateDimensions()

        ' SET THE COLOR OF EACH LINE.
        ' HERE WE ARE NOT USING THE KEYCOLOR
        m_lines("answerLine1").Color = color
        m_lines("answerLine2").Color = color

    End Sub

    ' NOW THE ORDER OF THESE POSITIONS BECOMES IMPORTANT
    Public Overrides Sub CalculateDimensions()
        Call CalculateInnerWidthHorizontal()
        Call CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Only the circle sets the width, and w starts at zero, as Nothing gives for an Integer.
    ''' Example: a 100-pixel circle with a 30-pixel numbering area gives InnerWidth 100 and
    ''' OuterWidth 130.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim w As Integer = Nothing

        ' INNER WIDTH IS DEFINED BY THE WIDEST ELEMENT OF THE EXERCISE EXCLUDING THE NUMBERING
        'Add the width of the circle
        w += m_circle.Width

        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Stacks the parts from top to bottom just as SetLocationTop places them: circle, a 2-pixel
    ''' gap, first label, the first line's Width as spacing, then the second label and line for the
    ''' combined task. Example: circle 100, label heights 20 and line widths 1 give 144 for the
    ''' combined task and 123 otherwise.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        'DEFINE OVERALL HEIGHT INCLUDING OTHER ELEMENTS AND WHITE SPACE
        ' round area with 2 lines
        If m_valueSet.Task = CirclesTaskEnumeration.CircumferenceAndArea Then
            InnerHeight = m_circle.Height + 2 + _
                          m_labels("answer1").Height + _
                          m_lines("answerLine1").Width + _
                          m_labels("answer2").Height + _
                          m_lines("answerLine2").Width
        Else
            ' round area with 1 line
            InnerHeight = m_circle.Height + 2 + _
                          m_labels("answer1").Height + _
                          m_lines("answerLine1").Width

        End If


    End Sub

    ''' <summary>
    ''' Returns the wider answer label so answers can be lined up across exercises; when the widths
    ''' are equal, the second label's width is returned, which is the same number.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' THE ANSWER LABEL WIDTH FOR CORRELATION OF EXERCISES

        If m_labels("answer1").Width > m_labels("answer2").Width Then
            Return m_labels("answer1").Width
        Else
            Return m_labels("answer2").Width
        End If

    End Function

    ''' <summary>
    ''' Every item shifts right by the numbering area so the exercise number keeps its own column.
    ''' Each answer line starts at its label's left edge and runs for the circle's width, whatever
    ''' the length of the answer text.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' ADD THE NUMBERING AREA WITDH TO THE LEFT COORDINATE POSITION
        ' FOR THE REST OF THE EXERCISE ELEMENTS

        m_circle.Left = left + ExerciseNumberingAreaWidth

        m_labels("answer1").Left = left + ExerciseNumberingAreaWidth
        m_labels("answer2").Left = left + ExerciseNumberingAreaWidth

        m_lines("answerLine1").X1 = m_labels("answer1").Left
        m_lines("answerLine1").X2 = m_labels("answer1").Left + m_circle.Width

        m_lines("answerLine2").X1 = m_labels("answer2").Left
        m_lines("answerLine2").X2 = m_labels("answer2").Left + m_circle.Width

    End Sub

    ''' <summary>
    ''' Tops follow the same stack as CalculateInnerHeightHorizontal. Each line sits at its label's
    ''' bottom edge, so the answer text appears written on the line.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_circle.Top = top
        m_labels("answer1").Top = top + m_circle.Height + 2
        m_lines("answerLine1").Y1 = m_labels("answer1").Top + m_labels("answer1").Height
        m_lines("answerLine1").Y2 = m_labels("answer1").Top + m_labels("answer1").Height

        m_labels("answer2").Top = m_labels("answer1").Top + m_labels("answer1").Height + m_lines("answerLine1").Width
        m_lines("answerLine2").Y1 = m_labels("answer2").Top + m_labels("answer2").Height
        m_lines("answerLine2").Y2 = m_labels("answer2").Top + m_labels("answer2").Height
    End Sub

    ''' <summary>
    ''' Only the answer labels take the key colour, matching RefreshStructureFormat, where the
    ''' circle and lines use the ordinary colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels("answer1").Color = keyColor
        m_labels("answer2").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog closes with OK and the radius box is not empty. The
    ''' trimmed text is converted with CDec in the current culture, and then the answer strings and
    ''' the circle's display value are recomputed. The drawn items are not restyled here.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Dim editComplete As Boolean

        Dim form As New CirclesEditor
        form.GroupBox1.Text = ExerciseNumber.Text
        form.TextBox1.Text = m_valueSet.Radius

        Dim result As DialogResult = form.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then

            If form.TextBox1.Text <> String.Empty Then
                m_valueSet.Radius = CDec(form.TextBox1.Text.Trim)

                'Recalculate the circle and update the labels
                m_valueSet.CalculateSolution()

                'Set the "displayedValue" for the circle based on the style of exercise
                m_valueSet.SetDisplayValue()

                editComplete = True

            End If

        End If

        ' Disposed on both paths, because a form shown with ShowDialog is not disposed when it
        ' closes.
        form.Dispose()

        Return editComplete

    End Function

    ''' <summary>
    ''' The combined task joins both answers with a space; radius 5 cm with pi 3.14 gives something
    ''' like C=31.4 cm A=78.5 cm², with the number format set by the culture helper.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String

        Dim solution As String = String.Empty

        Select Case m_valueSet.Task
            Case CirclesTaskEnumeration.Circumference
                ' Solve for circumference 
                solution = m_valueSet.SolutionCircumference
            Case CirclesTaskEnumeration.Area
                ' Solve for area
                solution = m_valueSet.SolutionArea
            Case CirclesTaskEnumeration.CircumferenceAndArea
                ' Solve for circumference and area
                solution = m_valueSet.SolutionCircumference + " " + m_valueSet.SolutionArea
        End Select
        Return solution

    End Function

    ''' <summary>
    ''' Draw also requires Active, so the second line stays hidden for single tasks whatever value
    ''' this sets.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        m_lines("answerLine1").Visible = visible
        m_lines("answerLine2").Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        For Each xline As XLine In m_lines
            xline.Color = newColor
        Next

        m_circle.Color = newColor

    End Sub

    ''' <summary>
    ''' Shifts every item, and both ends of each line, by the same amount, so the layout from
    ''' SetLocationLeft is kept; AdjustLocationTop does the same vertically.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

        m_circle.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

        m_circle.Top += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references for object fields. Each such field, including the
        ' inherited ExerciseNumber, is therefore replaced with the result of its own Clone.
        Dim clonedItem As CirclesExercise = MyBase.MemberwiseClone()

        ' Make sure to clone any object variables and collections
        clonedItem.m_valueSet = m_valueSet.Clone
        clonedItem.m_circle = m_circle.Clone
        clonedItem.m_labels = m_labels.Clone
        clonedItem.m_lines = m_lines.Clone
        clonedItem.ExerciseNumber = ExerciseNumber.Clone

        Return clonedItem

    End Function

    ''' <summary>
    ''' The circle is always drawn. The answer labels appear only when drawing the answer key, any
    ''' other label is always drawn, and a line needs both Visible and Active.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

        m_circle.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)

        Dim label As XLabel
        For Each label In m_labels
            ' Should the answer labels be displayed?
            If label.Key = "answer1" Or _
               label.Key = "answer2" Then

                If drawKey Then
                    ' drawing the key, draw the exercise answers
                    label.Draw(graphics, offsetLeft, offsetTop, _
                               zoom, myStringFormat, drawKey)
                End If
            Else
                ' not the answer key, draw EVERYTHING
                label.Draw(graphics, offsetLeft, offsetTop, _
                           zoom, myStringFormat, drawKey)
            End If
        Next

        Dim line As XLine
        For Each line In m_lines
            If line.Visible = True And line.Active = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    m_circle.Dispose()

                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class


''' <summary>
''' Holds the radius, task, pi choice and unit for one circle, plus the answer and display strings
''' derived from them; those strings change only when CalculateSolution or SetDisplayValue runs.
''' </summary>
Public Class CirclesValueSet : Implements ICloneable

    Private _radius As Decimal = 5.0
    Private _solutionCircumference As String = String.Empty
    Private _solutionArea As String = String.Empty
    ''' <summary>
    ''' The defaults ask for both answers, with a radius of 5 and pi taken as 3.14.
    ''' </summary>
    Private _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    ''' <summary>
    ''' Stored as text and matched exactly in CalculateSolution.
    ''' </summary>
    Private _piValue As String = "3.14"

    Private _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.RadiusAndDiameter
    Private _displayValue As String = String.Empty
    Private _measurementUnit As String = String.Empty

#Region "Properties"

    Property Radius() As Decimal
        Get
            Return _radius
        End Get
        Set(ByVal value As Decimal)
            _radius = value
        End Set
    End Property

    Property SolutionCircumference() As String
        Get
            Return _solutionCircumference
        End Get
        Set(ByVal value As String)
            _solutionCircumference = value
        End Set
    End Property

    Property SolutionArea() As String
        Get
            Return _solutionArea
        End Get
        Set(ByVal value As String)
            _solutionArea = value
        End Set
    End Property

    Property Task() As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As CirclesTaskEnumeration)
            _task = value
        End Set
    End Property

    Property PiValue() As String
        Get
            Return _piValue
        End Get
        Set(ByVal value As String)
            _piValue = value
        End Set
    End Property

    Property DisplayedValue() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValue
        End Get
        Set(ByVal value As CirclesDisplayedValuesEnumeration)
            _displayedValue = value
        End Set
    End Property

    Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal value As String)
            _displayValue = value
        End Set
    End Property

    Property MeasurementUnit() As String
        Get
            Return _measurementUnit
        End Get
        Set(ByVal value As String)
            _measurementUnit = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Picks pi from the PiValue text, falling back to 3.14 for any text not listed, then computes
    ''' both answers. Example: radius 5 with 3.1416 gives circumference 31.416 and area 78.54.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim area As Decimal
        Dim strArea As String
        Dim circumference As Decimal
        Dim strCircumference As String
        Dim pi As Decimal

        ' Set the value for Pi based on what the user selected
        Select Case PiValue
            Case "3.14"
                ' Use 2 decimal places
                pi = 3.14
            Case "3.142"
                ' Use 3 decimal places
                pi = 3.142
            Case "3.1416"
                ' Use 4 decimal places
                pi = 3.1416
            Case "3.14159"
                ' Use 5 decimal places
                pi = 3.14159
            Case Else
                ' Default to 2 decimal places: 3.14
                pi = 3.14
        End Select

        ' Formula for circle circumference is circumference = 2 * pi * radius
        circumference = pi * (Radius * 2)
        ' Radius ^ 2 is evaluated as a Double, and the product is converted back to Decimal on
        ' assignment.
        area = pi * Radius ^ 2

        ' Convert the answer to the local format, changing decimal separators if necessary
        strCircumference = MyMath.Utilities.NumberToCurrentCultureFormat(circumference)
        strArea = MyMath.Utilities.NumberToCurrentCultureFormat(area)

        'Convert answers to string with formatting
        SolutionCircumference = "C=" + strCircumference + " " + MeasurementUnit
        ' Chr(178) is the superscript two, so a unit of cm becomes cm².
        SolutionArea = "A=" + strArea + " " + MeasurementUnit + Chr(178)

    End Sub

    ''' <summary>
    ''' Chooses radius or diameter for the circle's value text; example: radius 2.5 shown as
    ''' Diameter gives 5.
    ''' </summary>
    Public Sub SetDisplayValue()
        ' Sets the 'value' for the circle to display
        Dim tempDecimal As Decimal

        Select Case _displayedValue
            Case CirclesDisplayedValuesEnumeration.Diameter
                ' Show the diameter
                tempDecimal = Radius * 2
            Case CirclesDisplayedValuesEnumeration.Radius
                ' Show the radius
                tempDecimal = Radius
        End Select

        DisplayValue = MyMath.Utilities.NumberToCurrentCultureFormat(tempDecimal)
    End Sub

    ''' <summary>
    ''' Writes one valueSet element whose attribute order ReadXml depends on. Radius uses the
    ''' invariant culture so the file reads the same under any locale, and Task and DisplayedValue
    ''' are enums converted implicitly to text.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("radius", Radius.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solutionCircumference", SolutionCircumference)
            writer.WriteAttributeString("solutionArea", SolutionArea)
            writer.WriteAttributeString("task", Task)
            writer.WriteAttributeString("piValue", PiValue)

            writer.WriteAttributeString("displayedValue", DisplayedValue)
            writer.WriteAttributeString("displayValue", DisplayValue)
            writer.WriteAttributeString("measurementUnit", MeasurementUnit)

            writer.WriteEndElement()
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, so they must come in the order WriteXml writes
    ''' them; adding or reordering one means changing both methods together.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.Radius = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.SolutionCircumference = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.SolutionArea = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Task = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.PiValue = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.DisplayedValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.DisplayValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.MeasurementUnit = iterator.Current.Value
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy is enough, since every field is a Decimal, an enum or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedItem As CirclesValueSet = MyBase.MemberwiseClone

        Return clonedItem
    End Function

End Class
