' A SuperTooltip subclass that gives every tooltip built from it the same defaults: yellow color,
' a help footer link with an icon, and a hide delay of 500.
Imports DevComponents.DotNetBar

Public Class MySuperTooltip
    Inherits SuperTooltip

    Public Sub New()
        'default settings for all tooltips that use this class

        Me.DefaultTooltipSettings.Color = eTooltipColor.Yellow
        Me.DefaultTooltipSettings.FooterText = "<a href=""Header"">Click here </a>for more help."
        Me.DefaultTooltipSettings.FooterImage = My.Resources.Help16
        Me.PositionBelowControl = False
        Me.CheckTooltipPosition = False
        Me.DelayTooltipHideDuration = 500
    End Sub

End Class
