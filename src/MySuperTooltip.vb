' Subclasses the DotNetBar SuperTooltip so every new instance starts with preset defaults: a
' tooltip color, a footer help link with image, placement flags and a hide delay.
Imports DevComponents.DotNetBar

Public Class MySuperTooltip
    Inherits SuperTooltip

    Sub New()
        Me.DefaultTooltipSettings.Color = CType(18, DevComponents.DotNetBar.eTooltipColor)
        Me.DefaultTooltipSettings.FooterText = "<a href=""Header"">Click here </a>for more help."
        Me.DefaultTooltipSettings.FooterImage = My.Resources.Help_3
        Me.PositionBelowControl = False
        Me.CheckTooltipPosition = False
        Me.DelayTooltipHideDuration = 500
    End Sub

End Class
