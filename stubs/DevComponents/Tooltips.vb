' Stand-in for the DevComponents DotNetBar tooltips and toast notifications, which no package
' registry serves. Only the members that the program calls, written from its callers.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace DevComponents.DotNetBar

  ''' <summary>The header, body and footer of a tooltip.</summary>
  Public Class SuperTooltipInfo

    Public Sub New()
    End Sub

    Public Sub New(headerText As String, footerText As String, bodyText As String, bodyImage As Image, footerImage As Image, color As eTooltipColor, headerVisible As Boolean, footerVisible As Boolean, customSize As Size)
      Me.HeaderText = headerText
      Me.FooterText = footerText
      Me.BodyText = bodyText
      Me.BodyImage = bodyImage
      Me.FooterImage = footerImage
      Me.Color = color
      Me.HeaderVisible = headerVisible
      Me.FooterVisible = footerVisible
      Me.CustomSize = customSize
    End Sub

    Public Property BodyImage As Image
    Public Property BodyText As String = ""
    Public Property Color As eTooltipColor
    Public Property CustomSize As Size
    Public Property FooterImage As Image
    Public Property FooterText As String = ""
    Public Property FooterVisible As Boolean
    Public Property HeaderText As String = ""
    Public Property HeaderVisible As Boolean = True

  End Class

  ''' <summary>
  ''' Shows a SuperTooltipInfo when the mouse rests on a control or item: the header as the title and
  ''' the body as the text, with markup tags taken out.
  ''' </summary>
  Public Class SuperTooltip
    Inherits Component

    Private ReadOnly _toolTip As New ToolTip()
    Private ReadOnly _infos As New Dictionary(Of Control, SuperTooltipInfo)

    Public Property CheckTooltipPosition As Boolean
    Public Property DefaultFont As Font
    Public Property DefaultTooltipSettings As New SuperTooltipInfo
    Public Property DelayTooltipHideDuration As Integer
    Public Property HoverDelayMultiplier As Integer
    ''' <summary>Stored only; no licence is checked.</summary>
    Public Property LicenseKey As String
    Public Property MinimumTooltipSize As Size
    Public Property PositionBelowControl As Boolean
    Public Property ShowTooltipImmediately As Boolean
    ''' <summary>Seconds a tooltip stays shown.</summary>
    Public Property TooltipDuration As Integer = 20

    ''' <summary>Gives a control, or an item shown by a control, its tooltip; Nothing removes it.</summary>
    Public Sub SetSuperTooltip(component As Object, info As SuperTooltipInfo)
      Dim target As Control = TryCast(component, Control)
      If target Is Nothing AndAlso TypeOf component Is BaseItem Then target = DirectCast(component, BaseItem).View
      If target Is Nothing Then Return
      If info Is Nothing Then
        _infos.Remove(target)
        Return
      End If
      If Not _infos.ContainsKey(target) Then
        AddHandler target.MouseEnter, AddressOf Target_MouseEnter
        AddHandler target.MouseHover, AddressOf Target_MouseHover
        AddHandler target.MouseLeave, AddressOf Target_MouseLeave
      End If
      _infos(target) = info
    End Sub

    Private Sub Target_MouseEnter(sender As Object, e As EventArgs)
      If ShowTooltipImmediately Then ShowTip(DirectCast(sender, Control))
    End Sub

    Private Sub Target_MouseHover(sender As Object, e As EventArgs)
      If Not ShowTooltipImmediately Then ShowTip(DirectCast(sender, Control))
    End Sub

    Private Sub Target_MouseLeave(sender As Object, e As EventArgs)
      _toolTip.Hide(DirectCast(sender, Control))
    End Sub

    Private Sub ShowTip(target As Control)
      Dim info As SuperTooltipInfo = Nothing
      If Not _infos.TryGetValue(target, info) Then Return
      Dim body As String = PlainText(info.BodyText)
      If info.FooterVisible AndAlso Not String.IsNullOrEmpty(info.FooterText) Then body &= Environment.NewLine & Environment.NewLine & PlainText(info.FooterText)
      If body.Length = 0 Then body = PlainText(info.HeaderText)
      If body.Length = 0 Then Return
      _toolTip.ToolTipTitle = If(info.HeaderVisible, PlainText(info.HeaderText), "")
      _toolTip.Show(body, target, 0, target.Height + 2, Math.Max(1, TooltipDuration) * 1000)
    End Sub

    ''' <summary>Turns line-break tags into new lines and drops the other markup tags.</summary>
    Private Shared Function PlainText(markup As String) As String
      If String.IsNullOrEmpty(markup) Then Return ""
      Dim text As String = Regex.Replace(markup, "<br\s*/?>", Environment.NewLine, RegexOptions.IgnoreCase)
      Return Regex.Replace(text, "<[^>]+>", "")
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing Then _toolTip.Dispose()
      MyBase.Dispose(disposing)
    End Sub

  End Class

  ''' <summary>A short message shown in the middle of a control for a given number of milliseconds.</summary>
  Public NotInheritable Class ToastNotification

    Private Sub New()
    End Sub

    Public Shared Property DefaultToastGlowColor As eToastGlowColor
    Public Shared Property DefaultToastPosition As eToastPosition
    Public Shared Property ToastBackColor As Color = SystemColors.Info
    Public Shared Property ToastFont As Font
    Public Shared Property ToastForeColor As Color = SystemColors.InfoText

    Public Shared Sub Show(parent As Control, message As String, timeoutInterval As Integer)
      Dim toast As New Label()
      toast.AutoSize = True
      toast.Padding = New Padding(12)
      toast.BorderStyle = BorderStyle.FixedSingle
      toast.BackColor = ToastBackColor
      toast.ForeColor = ToastForeColor
      toast.Font = If(ToastFont, parent.Font)
      toast.Text = message
      parent.Controls.Add(toast)
      toast.Location = New Point(Math.Max(0, (parent.ClientSize.Width - toast.Width) \ 2), Math.Max(0, (parent.ClientSize.Height - toast.Height) \ 2))
      toast.BringToFront()
      Dim timer As New Timer()
      timer.Interval = Math.Max(1, timeoutInterval)
      AddHandler timer.Tick, Sub(sender As Object, e As EventArgs)
                               timer.Dispose()
                               parent.Controls.Remove(toast)
                               toast.Dispose()
                             End Sub
      timer.Start()
    End Sub

  End Class

End Namespace
