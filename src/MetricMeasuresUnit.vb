''' <summary>
''' One metric unit: its name in the selector, its symbol, whether it is selected, its level (the
''' power of ten it stands for, counted from the smallest unit: mm 0, cm 1, m 3, km 6) and, in a
''' value set, the amount.
''' </summary>
Public Class MetricMeasuresUnit
    Inherits MeasuresUnitBase
End Class
