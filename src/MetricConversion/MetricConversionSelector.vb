' A dialog that lets the user choose metric-to-US unit pairs for length, mass and volume, using
' six groups of checkboxes (a metric group and a US group for each category). On load it ticks
' every checkbox whose text matches a unit named by any item in the collection. When closed with
' OK, it clears that same collection and refills it with every pairing of a checked metric box and
' a checked US box within one category. The collection object handed to the constructor is the one
' edited, so the caller reads the result from it. Six "All" boxes set or clear a whole group.
Imports ZallaLor.MathResourceStudio5.MyCollections
Namespace MetricConversion
Public Class MetricConversionSelector
    ''' <summary>
    ''' Holds the reference passed to the constructor, so Clear and Add on close act on the caller's
    ''' object.
    ''' </summary>
    Private _conversion As TCollection(Of ConversionItem)
    Public Property Conversions() As TCollection(Of ConversionItem)
        Get
            Return _conversion
        End Get
        Set(ByVal value As TCollection(Of ConversionItem))
            _conversion = value
        End Set
    End Property
    Public Sub New(ByVal conversions As TCollection(Of ConversionItem))
        ' The checkboxes exist only after InitializeComponent. The stored collection is first read
        ' in the Load handler.
        Me.InitializeComponent()
        Me.Conversions = conversions
    End Sub

    Private Sub ConversionMeasuresSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Matching compares checkbox text with unit strings. Each of the three loops below scans
        ' every item against its own category's boxes. For example, an item ("m", "ft") ticks the
        ' length boxes labelled m and ft, and ticks a mass or volume box only if one carries the
        ' same text.
        Dim lscba As CheckBox() = Me.GetLengthMetricCheckBoxArray()
        Dim luscba As CheckBox() = Me.GetLengthUSCheckBoxArray()
        Dim mmcba As CheckBox() = Me.GetMassMetricCheckBoxArray()
        Dim muscba As CheckBox() = Me.GetMassUSCheckBoxArray()
        Dim vmcba As CheckBox() = Me.GetVolumeMetricCheckBoxArray()
        Dim vuscba As CheckBox() = Me.GetVolumeUSCheckBoxArray()

        Dim lci As ConversionItem
        Dim lm_i As Integer
        Dim lus_i As Integer
        ' Only which units appear is restored, not which pairs. If the collection held just m–ft
        ' and cm–in, both metric and both US boxes get ticked, and pressing OK would save all four
        ' pairs.
        For Each lci In Conversions
            For lm_i = 0 To lscba.Length - 1
                If lscba(lm_i).Text = lci.UnitMetric Then
                    lscba(lm_i).Checked = True
                End If
            Next
            For lus_i = 0 To luscba.Length - 1
                If luscba(lus_i).Text = lci.UnitUS Then
                    luscba(lus_i).Checked = True
                End If
            Next
        Next

        Dim mci As ConversionItem
        Dim mm_i As Integer
        Dim mus_i As Integer

        For Each mci In Conversions
            For mm_i = 0 To mmcba.Length - 1
                If mmcba(mm_i).Text = mci.UnitMetric Then
                    mmcba(mm_i).Checked = True
                End If
            Next
            For mus_i = 0 To muscba.Length - 1
                If muscba(mus_i).Text = mci.UnitUS Then
                    muscba(mus_i).Checked = True
                End If
            Next
        Next

        Dim vci As ConversionItem
        Dim vm_i As Integer
        Dim vus_i As Integer

        For Each vci In Conversions
            For vm_i = 0 To vmcba.Length - 1
                If vmcba(vm_i).Text = vci.UnitMetric Then
                    vmcba(vm_i).Checked = True
                End If
            Next
            For vus_i = 0 To vuscba.Length - 1
                If vuscba(vus_i).Text = vci.UnitUS Then
                    vuscba(vus_i).Checked = True
                End If
            Next
        Next

    End Sub

    Private Sub ConversionMeasuresSelector_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Any other result, such as Cancel, leaves the collection exactly as it was passed in.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim lscba As CheckBox() = Me.GetLengthMetricCheckBoxArray()
            Dim luscba As CheckBox() = Me.GetLengthUSCheckBoxArray()
            Dim mmcba As CheckBox() = Me.GetMassMetricCheckBoxArray()
            Dim muscba As CheckBox() = Me.GetMassUSCheckBoxArray()
            Dim vmcba As CheckBox() = Me.GetVolumeMetricCheckBoxArray()
            Dim vuscba As CheckBox() = Me.GetVolumeUSCheckBoxArray()

            Dim ci As ConversionItem
            Dim lm_i As Integer
            Dim lus_i As Integer
            Dim mm_i As Integer
            Dim mus_i As Integer
            Dim vm_i As Integer
            Dim vus_i As Integer

            ' Clearing first makes the saved items replace the old ones instead of being appended
            ' to them.
            Conversions.Clear()
            ' Builds the cross product of checked boxes, metric outer and US inner. With 2 metric
            ' and 3 US length boxes checked, this adds 6 items ordered m1–u1, m1–u2, m1–u3, m2–u1,
            ' and so on. If either side has nothing checked, the category adds no items.
            For lm_i = 0 To lscba.Length - 1
                If lscba(lm_i).Checked Then
                    For lus_i = 0 To luscba.Length - 1
                        If luscba(lus_i).Checked Then
                            ci = New ConversionItem()
                            ci.UnitMetric = lscba(lm_i).Text
                            ci.UnitUS = luscba(lus_i).Text
                            Conversions.Add(ci)
                        End If
                    Next
                End If
            Next

            ' Mass pairs follow the length pairs and volume pairs follow mass, so the collection
            ' is grouped by category. A unit is never paired with a unit from another category.
            For mm_i = 0 To mmcba.Length - 1
                If mmcba(mm_i).Checked Then
                    For mus_i = 0 To muscba.Length - 1
                        If muscba(mus_i).Checked Then
                            ci = New ConversionItem()
                            ci.UnitMetric = mmcba(mm_i).Text
                            ci.UnitUS = muscba(mus_i).Text
                            Conversions.Add(ci)
                        End If
                    Next
                End If
            Next
            For vm_i = 0 To vmcba.Length - 1
                If vmcba(vm_i).Checked Then
                    For vus_i = 0 To vuscba.Length - 1
                        If vuscba(vus_i).Checked Then
                            ci = New ConversionItem()
                            ci.UnitMetric = vmcba(vm_i).Text
                            ci.UnitUS = vuscba(vus_i).Text
                            Conversions.Add(ci)
                        End If
                    Next
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' The order in these arrays sets the order of saved pairs. The group sizes (7×5 length, 7×3
    ''' mass, 7×10 volume) cap the collection at 35 + 21 + 70 = 126 items.
    ''' </summary>
    Private Function GetLengthMetricCheckBoxArray() As CheckBox()
        Return New CheckBox() {Me.CheckBox1, Me.CheckBox2, Me.CheckBox3, Me.CheckBox4, Me.CheckBox5, Me.CheckBox6, Me.CheckBox7}
    End Function
    Private Function GetLengthUSCheckBoxArray() As CheckBox()
        Return New CheckBox() {Me.CheckBox8, Me.CheckBox9, Me.CheckBox10, Me.CheckBox11, Me.CheckBox12}
    End Function
    Private Function GetMassMetricCheckBoxArray() As CheckBox()
        Return New CheckBox() {Me.CheckBox13, Me.CheckBox14, Me.CheckBox15, Me.CheckBox16, Me.CheckBox17, Me.CheckBox18, Me.CheckBox19}
    End Function
    Private Function GetMassUSCheckBoxArray() As CheckBox()
        Return New CheckBox() {Me.CheckBox20, Me.CheckBox21, Me.CheckBox22}
    End Function
    Private Function GetVolumeMetricCheckBoxArray() As CheckBox()
        Return New CheckBox() {Me.CheckBox23, Me.CheckBox24, Me.CheckBox25, Me.CheckBox26, Me.CheckBox27, Me.CheckBox28, Me.CheckBox29}
    End Function
    Private Function GetVolumeUSCheckBoxArray() As CheckBox()
        Return New CheckBox() {Me.CheckBox30, Me.CheckBox31, Me.CheckBox32, Me.CheckBox33, Me.CheckBox34, Me.CheckBox35, Me.CheckBox36, Me.CheckBox37, Me.CheckBox38, Me.CheckBox39}
    End Function

    ''' <summary>
    ''' Copies the "All" state onto every box in the group. Unticking "All" therefore also clears
    ''' boxes that were ticked one by one. Load never touches the "All" boxes, so opening the dialog
    ''' does not overwrite the restored selection.
    ''' </summary>
    Private Sub CheckBoxLengthMetricAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLengthMetricAll.CheckedChanged
        Dim i As Integer
        Dim aCheckBoxArray As CheckBox() = Me.GetLengthMetricCheckBoxArray()
        For i = 0 To aCheckBoxArray.Length - 1
            aCheckBoxArray(i).Checked = Me.CheckBoxLengthMetricAll.Checked
        Next
    End Sub
    ''' <summary>
    ''' Same as the length metric handler, but for the five US length boxes.
    ''' </summary>
    Private Sub CheckBoxLengthUSAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLengthUSAll.CheckedChanged
        Dim i As Integer
        Dim aCheckBoxArray As CheckBox() = Me.GetLengthUSCheckBoxArray()
        For i = 0 To aCheckBoxArray.Length - 1
            aCheckBoxArray(i).Checked = Me.CheckBoxLengthUSAll.Checked
        Next
    End Sub
    ''' <summary>
    ''' Same pattern for the seven metric mass boxes.
    ''' </summary>
    Private Sub CheckBoxMassMetricAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMassMetricAll.CheckedChanged
        Dim i As Integer
        Dim aCheckBoxArray As CheckBox() = Me.GetMassMetricCheckBoxArray()
        For i = 0 To aCheckBoxArray.Length - 1
            aCheckBoxArray(i).Checked = Me.CheckBoxMassMetricAll.Checked
        Next
    End Sub
    ''' <summary>
    ''' Same pattern for the three US mass boxes.
    ''' </summary>
    Private Sub CheckBoxMassUSAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMassUSAll.CheckedChanged
        Dim i As Integer
        Dim aCheckBoxArray As CheckBox() = Me.GetMassUSCheckBoxArray()
        For i = 0 To aCheckBoxArray.Length - 1
            aCheckBoxArray(i).Checked = Me.CheckBoxMassUSAll.Checked
        Next
    End Sub
    ''' <summary>
    ''' Same pattern for the seven metric volume boxes.
    ''' </summary>
    Private Sub CheckBoxVolumeMetricAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVolumeMetricAll.CheckedChanged
        Dim i As Integer
        Dim aCheckBoxArray As CheckBox() = Me.GetVolumeMetricCheckBoxArray()
        For i = 0 To aCheckBoxArray.Length - 1
            aCheckBoxArray(i).Checked = Me.CheckBoxVolumeMetricAll.Checked
        Next
    End Sub
    ''' <summary>
    ''' Same pattern for the ten US volume boxes. Ticking this box together with the metric volume
    ''' "All" box would save all 70 volume pairs when OK is pressed.
    ''' </summary>
    Private Sub CheckBoxVolumeUSAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVolumeUSAll.CheckedChanged
        Dim i As Integer
        Dim aCheckBoxArray As CheckBox() = Me.GetVolumeUSCheckBoxArray()
        For i = 0 To aCheckBoxArray.Length - 1
            aCheckBoxArray(i).Checked = Me.CheckBoxVolumeUSAll.Checked
        Next
    End Sub
End Class
End Namespace
