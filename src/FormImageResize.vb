' Lets the user pick a new width and height, optionally keeping the proportions of the size the
' two spin boxes hold when the form loads. Load records that size, narrows the shorter side's
' limits, then enables the change handlers. Each handler rescales the other box, and a shared flag
' stops that write from firing the opposite handler in turn.
Imports DevComponents.DotNetBar


Public Class FormImageResize

    ''' <summary>
    ''' Starts True so ValueChanged events raised before and during Load, including clamping caused
    ''' by the limit changes below, are ignored.
    ''' </summary>
    Private m_blockNumericUpDownEvents As Boolean = True
    ''' <summary>
    ''' Reference size for the ratio, read once in Load.
    ''' </summary>
    Private m_originalWidth As Integer
    Private m_originalHeight As Integer

    Private Sub FormImageResize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = FormWorkspace.Font

        m_originalWidth = System.Convert.ToInt32(NumericUpDownWidth.Value)
        m_originalHeight = System.Convert.ToInt32(NumericUpDownHeight.Value)

        ' The shorter side's limits are derived from the longer side's, e.g. original 800x600 with
        ' a width maximum of 1000 gives a height maximum of 750; equal sides change nothing.
        If (m_originalWidth > m_originalHeight) Then
            NumericUpDownHeight.Maximum = GetProportionedHeight(System.Convert.ToInt32(NumericUpDownWidth.Maximum), m_originalWidth, m_originalHeight)
            NumericUpDownWidth.Minimum = GetProportionedWidth(System.Convert.ToInt32(NumericUpDownHeight.Minimum), m_originalHeight, m_originalWidth)
        ElseIf (m_originalHeight > m_originalWidth) Then
            NumericUpDownWidth.Maximum = GetProportionedWidth(System.Convert.ToInt32(NumericUpDownHeight.Maximum), m_originalHeight, m_originalWidth)
            NumericUpDownHeight.Minimum = GetProportionedHeight(System.Convert.ToInt32(NumericUpDownWidth.Minimum), m_originalWidth, m_originalHeight)
        End If
        m_blockNumericUpDownEvents = False
    End Sub

    Private Sub NumericUpDownWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownWidth.ValueChanged
        If (m_blockNumericUpDownEvents = True) Then Exit Sub
        If (Me.CheckBoxMaintainRatio.Checked = True) Then
            ' Height equals original height times new width over original width, e.g. 800x600 with
            ' width 400 gives 300.
            Dim height As Integer = GetProportionedWidth(System.Convert.ToInt32(NumericUpDownWidth.Value), m_originalWidth, m_originalHeight)
            m_blockNumericUpDownEvents = True
            ' Clamped because assigning a Value outside Minimum..Maximum throws
            ' ArgumentOutOfRangeException.
            If (height < Me.NumericUpDownHeight.Minimum) Then
                Me.NumericUpDownHeight.Value = Me.NumericUpDownHeight.Minimum
            ElseIf (height > Me.NumericUpDownHeight.Maximum) Then
                Me.NumericUpDownHeight.Value = Me.NumericUpDownHeight.Maximum
            Else
                Me.NumericUpDownHeight.Value = height
            End If
            NumericUpDownHeight.Refresh()
            m_blockNumericUpDownEvents = False
        End If
    End Sub

    Private Sub NumericUpDownHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownHeight.ValueChanged
        If (m_blockNumericUpDownEvents = True) Then Exit Sub
        If (Me.CheckBoxMaintainRatio.Checked = True) Then
            ' Width equals original width times new height over original height.
            Dim width As Integer = GetProportionedWidth(System.Convert.ToInt32(NumericUpDownHeight.Value), m_originalHeight, m_originalWidth)
            m_blockNumericUpDownEvents = True
            If (width < Me.NumericUpDownWidth.Minimum) Then
                Me.NumericUpDownWidth.Value = Me.NumericUpDownWidth.Minimum
            ElseIf (width > Me.NumericUpDownWidth.Maximum) Then
                Me.NumericUpDownWidth.Value = Me.NumericUpDownWidth.Maximum
            Else
                Me.NumericUpDownWidth.Value = width
            End If
            NumericUpDownWidth.Refresh()
            m_blockNumericUpDownEvents = False
        End If
    End Sub

    ''' <summary>
    ''' CInt rounds half to even, so 2.5 becomes 2; a zero original size makes CInt throw
    ''' OverflowException.
    ''' </summary>
    Private Function GetProportionedWidth(ByVal newHeight As Integer, ByVal originalHeight As Integer, ByVal originalWidth As Integer) As Integer
        Dim heightPct As Single = newHeight / originalHeight
        Return CInt(originalWidth * heightPct)
    End Function

    Private Function GetProportionedHeight(ByVal newWidth As Integer, ByVal originalWidth As Integer, ByVal originalHeight As Integer) As Integer
        Dim widthPct As Single = newWidth / originalWidth
        Return CInt(originalHeight * widthPct)
    End Function

End Class
