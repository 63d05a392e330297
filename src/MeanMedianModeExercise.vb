''' <summary>
''' Represents one worksheet exercise that hands all of its layout, formatting, positioning and
''' drawing to a table built from a single value set. The owning MeanMedianMode creates it with a
''' set, calls CreateStructure to build the table, and later calls RefreshStructureFormat and
''' CalculateDimensions. Horizontal positions for the table are shifted right by the numbering area,
''' so the exercise number and the table sit side by side.
''' </summary>
Public Class MeanMedianModeExercise
    Inherits ZallaLor.MathResourceStudio5.Items.Exercise

    ''' <summary>
    ''' The data this exercise shows. The constructor stores the set it is given.
    ''' </summary>
    Private m_valueSet As MeanMedianModeValueSet
    ''' <summary>
    ''' Owns the exercise's visual layout. It stays empty until CreateStructure builds it from
    ''' m_valueSet.
    ''' </summary>
    Private m_Table As New MeanMedianModeTable

    Public Sub New(ByVal valueSet As MeanMedianModeValueSet)

        '#####################################################################################################################################

        m_valueSet = valueSet

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Must run before any refresh, sizing or drawing, since the table's contents and size come
    ''' from this build.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        '#####################################################################################################################################

        m_Table.Build(m_valueSet)

        '#####################################################################################################################################

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font,
                                       ByVal color As System.Drawing.Color,
                                       ByVal keyColor As System.Drawing.Color)

        '#####################################################################################################################################

        m_Table.Refresh(font, color, keyColor)

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' The inner size is the table itself, and the outer width adds the numbering column. For
    ''' example, a table 200 wide with a 30-wide numbering area gives an OuterWidth of 230.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        '#####################################################################################################################################

        InnerHeight = m_Table.Height
        InnerWidth = m_Table.Width
        OuterWidth = m_Table.Width + ExerciseNumberingAreaWidth

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' Reports no answer label width. SetAnswerLines in MeanMedianMode therefore computes a shared
    ''' width of 0.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        '#####################################################################################################################################

        Return 0

        '#####################################################################################################################################

    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        '#####################################################################################################################################

        MyBase.SetLocationLeft(left, columnWidth)

        ' Moves the table past the numbering area. For example, left 50 with numbering width 30
        ' puts the table at 80. columnWidth is used only by the base class.
        m_Table.SetLocationLeft(left + ExerciseNumberingAreaWidth)

        '#####################################################################################################################################

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        '#####################################################################################################################################

        MyBase.SetLocationTop(top)

        ' The table shares the exercise's top, so the number and the first table row line up.
        m_Table.SetLocationTop(top)

        '#####################################################################################################################################

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        '#####################################################################################################################################

        m_Table.ApplyKeyColorChange(keyColor)

        '#####################################################################################################################################

    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        '#####################################################################################################################################

        m_Table.ApplyFontColorChange(newColor)

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' No editor exists for this exercise, so the user is told and False is returned. EditItem
    ''' therefore never changes the answer bank for it.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        '#####################################################################################################################################

        Utilities.ShowInfoMessage(My.Resources.MessageNoEditor)

        Return False

        '#####################################################################################################################################

    End Function

    Public Overrides Function AcquireFormattedSolution() As String

        '#####################################################################################################################################

        Return String.Empty

        '#####################################################################################################################################

    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)

        '#####################################################################################################################################

        m_Table.SetAnswerLineVisibility(visible)

        '#####################################################################################################################################

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        '#####################################################################################################################################

        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Moves the base item and the table by the same amount, which keeps the table's offset
        ' from the number unchanged.
        m_Table.AdjustLocationLeft(leftAdjustment)

        '#####################################################################################################################################

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        '#####################################################################################################################################

        MyBase.AdjustLocationTop(topAdjustment)
        m_Table.AdjustLocationTop(topAdjustment)

        '#####################################################################################################################################

    End Sub

    ''' <summary>
    ''' After the memberwise copy, the value set, table and exercise number are cloned, so the copy
    ''' does not share them with the original.
    ''' </summary>
    Public Overrides Function Clone() As Object

        '#####################################################################################################################################

        Dim copy As MeanMedianModeExercise
        copy = Me.MemberwiseClone

        copy.m_valueSet = m_valueSet.Clone
        copy.m_Table = m_Table.Clone
        copy.ExerciseNumber = ExerciseNumber.Clone

        Return copy

        '#####################################################################################################################################

    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics,
                               ByVal offsetLeft As Integer,
                               ByVal offsetTop As Integer,
                               ByVal zoom As Single,
                               ByVal myStringFormat As System.Drawing.StringFormat,
                               ByVal drawKey As Boolean)

        ' The number and the table are drawn with the same offsets and zoom. Their relative
        ' placement comes from the locations set earlier.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        m_Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)

    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        '#####################################################################################################################################

        Return Nothing

        '#####################################################################################################################################

    End Function

End Class
