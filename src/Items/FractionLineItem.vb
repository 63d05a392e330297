Namespace Items
    ''' <summary>
    ''' A number line counting in whole units from StartPoint, with each unit divided into
    ''' Fraction equal parts by smaller ticks.
    ''' </summary>
    Public Class FractionLineItem
        Inherits NumberLineItem

        Public Sub New(ByVal numberColor As Color, ByVal lineColor As Color, ByVal width As Integer, ByVal lineWidth As Integer)
            MyBase.New(numberColor, lineColor, width, lineWidth)
        End Sub

        ''' <summary>
        ''' fraction is the number of parts in each unit (the denominator of the unit fraction).
        ''' </summary>
        Public Overrides Sub Setup(ByVal left As Integer, ByVal top As Integer, ByVal units As Integer, ByVal startPoint As Integer, ByVal fraction As Integer, ByVal showUnitNumbers As Boolean, ByVal font As Font)
            MyBase.Setup(left, top, units, startPoint, 1, showUnitNumbers, font)
            Me.Subdivisions = Math.Max(fraction, 1)
        End Sub

    End Class
End Namespace
