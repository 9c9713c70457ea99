' Holds one line of rich text with an optional underline and draws it character by character. Draw
' decides whether the text shows, since answer-key lines appear only when drawKey is set, and then
' adds the underline. DrawTextLine loads the RTF into a hidden RichTextBox, or the plain Text if
' the RTF fails to load. It reads each character's font and on-screen position from the box, works
' out a width per character, and draws each one into its own rectangle with a font scaled by zoom.
' Clone is shallow, so fonts are shared between copies, and Dispose releases none of them.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.StringUtilities
Imports System.Windows.Forms
Imports System.ComponentModel


Namespace Items
	Public Class RichTextLineItem
		Implements IDisposable, ICloneable
		Public Property Rtf() As String = String.Empty
		Public Property Text() As String = String.Empty
		Public Property Width() As Integer
		Public Property Height() As Integer
		Public Property TextHeight() As Integer
		Public Property Left() As Integer
		Public Property Top() As Integer
		''' <summary>
		''' Each instance creates its own font here, but Clone copies only the reference, so clones
		''' share it.
		''' </summary>
		Public Property MyFont() As Font = New Font(FontFamily.GenericSansSerif, 12)
		Public Property MyColor() As Color = Color.Black
		Public Property Alignment() As System.Windows.Forms.HorizontalAlignment
		Public Property HasUnderline() As Boolean = True
		Public Property UnderlineColor() As Color = Color.DarkGray
		Public Property UnderlineWidth() As Single = 1
		Public Property UnderlineVisible() As Boolean = True
		Public Property UnderlineDashStyle() As DashStyle = DashStyle.Solid
		Public Property IsAnswerKey() As Boolean
		''' <summary>
		''' Only DrawUnderline reads this. It raises the underline by this many units unless
		''' NoLineSpacing is set.
		''' </summary>
		Public Property LineSpacing() As Integer
		Public Property MyDefaultFont() As Font
		Public Property IsCRLine() As Boolean
		Public Property NoLineSpacing() As Boolean

		Public Sub New()

		End Sub

		Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, ByVal zoom As Single, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

			' Answer-key lines draw their text only when drawKey is set. The underline below is
			' drawn either way, so a hidden answer still leaves its blank line.
			If Me.IsAnswerKey Then
				If drawKey Then
					DrawTextLine(myGraphics, zoom, leftOffset, topOffset, myStringFormat, drawKey, toPrinter)
				End If
			Else
				DrawTextLine(myGraphics, zoom, leftOffset, topOffset, myStringFormat, drawKey, toPrinter)
			End If

			If Me.HasUnderline Then
				DrawUnderline(myGraphics, zoom, leftOffset, topOffset)
			End If

		End Sub

		Public Sub DrawTextLine(ByVal myGraphics As System.Drawing.Graphics, ByVal zoom As Single, ByVal leftOffset As Integer, ByVal topOffset As Integer, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
			' The format is cloned because Alignment and LineAlignment are overwritten below. The
			' caller's format is left unchanged, and the copy is disposed in Finally.
			Dim format As StringFormat = CType(myStringFormat.Clone, StringFormat)
			Dim brush As New SolidBrush(MyColor)
			Dim scaledFont As Font = Nothing
			Dim myRtb As New RichTextBox
			Try
				' With the box set to the line's width and wrapping off, all characters stay on
				' one row, and GetPositionFromCharIndex gives X values along that row.
				myRtb.Width = Me.Width
				myRtb.WordWrap = False
				myRtb.ScrollBars = RichTextBoxScrollBars.None
				myRtb.ShowSelectionMargin = False
				' Mono lays the text out, and so reports character positions, only once the box has a handle.
				myRtb.CreateControl()
				' If the RTF cannot be loaded, the plain Text is used instead, and the characters
				' then carry the box's own font rather than the stored formatting.
				Try
					myRtb.Rtf = Me.Rtf
				Catch ex As ArgumentException
					myRtb.Text = Me.Text
				Catch ex As Win32Exception
					myRtb.Text = Me.Text
				End Try
				Dim offsetLeft As Single, myTop As Single, myWidth As Single, offsetHeight As Single
				Dim myChar As RichTextCharacter
				Dim rect As New RectangleF
				Dim x As Single = Me.Left
				format.Alignment = StringAlignment.Center
				format.LineAlignment = StringAlignment.Near
				' Each character is selected in turn to read its own text and font, so mixed fonts
				' in one line each draw in their own size and style.
				For i As Integer = 0 To myRtb.TextLength - 1
					myRtb.Select((i), 1)
					myChar = New RichTextCharacter
					myChar.Text = myRtb.SelectedText
					myChar.Font = myRtb.SelectionFont
					myChar.StartPositionFromCharacterIndex = myRtb.GetPositionFromCharIndex((i)).X
					' Width is the gap to the next character's X plus 0.3. X values are whole
					' pixels, so 10 and 17 give 7.3. The extra 0.3 adds up, placing the eleventh
					' character 3 units further right than in the box.
					If i < myRtb.TextLength - 1 Then
						myChar.EndPositionFromCharacterIndex = myRtb.GetPositionFromCharIndex(i + 1).X
						myChar.Width = (myChar.EndPositionFromCharacterIndex - myChar.StartPositionFromCharacterIndex) + 0.3
					ElseIf myChar.Text.Trim = String.Empty Then
						If myChar.Text = " " Then
							myChar.Width = GetNonBufferedStringWidthAsSingle("f", myChar.Font)
						End If
					Else
						myChar.Width = GetNonBufferedStringWidthAsSingle(myChar.Text, myChar.Font)
					End If
					' Placement adds up widths starting from Me.Left rather than using the box's
					' positions, so the first character always starts at Left.
					myChar.Left = x
					x += myChar.Width
					myChar.Height = myChar.Font.Height
					offsetLeft = (myChar.Left * zoom - leftOffset)
					' Every character shares the line's top. With LineAlignment Near, characters
					' of different sizes align at their tops, not their baselines.
					myTop = (Me.Top * zoom - topOffset)
					myWidth = (myChar.Width * zoom)
					offsetHeight = (myChar.Height * zoom)
					' Only one scaled font exists at a time. For example, 12 point at zoom 1.5
					' becomes 18 point, and the last one is released in Finally.
					If scaledFont IsNot Nothing Then scaledFont.Dispose()
					scaledFont = New Font(myChar.Font.Name, myChar.Font.Size * zoom, myChar.Font.Style)
					rect = New RectangleF(offsetLeft, myTop, myWidth, offsetHeight)
					myGraphics.DrawString(myChar.Text, scaledFont, brush, rect, format)
				Next
			Finally
				If brush IsNot Nothing Then
					brush.Dispose()
				End If
				If scaledFont IsNot Nothing Then
					scaledFont.Dispose()
				End If
				If format IsNot Nothing Then
					format.Dispose()
				End If
				If myRtb IsNot Nothing Then
					myRtb.Dispose()
				End If
			End Try
		End Sub

		Private Sub DrawUnderline(ByVal myGraphics As System.Drawing.Graphics, ByVal zoom As Single, ByVal leftOffset As Integer, ByVal topOffset As Integer)
			' A line appears only when both HasUnderline, checked in Draw, and UnderlineVisible
			' are true.
			If Me.UnderlineVisible Then
				Dim underlinePen As Pen = Nothing
				Dim x1, x2, y1, y2 As Single
				Dim spacing As Integer = Me.LineSpacing
				If Me.NoLineSpacing Then spacing = 0
				Try
					Dim penWidth As Single = Me.UnderlineWidth * zoom
					x1 = ((Me.Left) * zoom) - leftOffset
					x2 = ((Me.Left + Me.Width) * zoom) - leftOffset
					' The underline sits LineSpacing above the bottom of Height. Top 100, Height
					' 30 and LineSpacing 6 put it at 124 before zoom and offset, or at 130 with
					' NoLineSpacing.
					y1 = ((Me.Top + Me.Height - spacing) * zoom) - topOffset
					y2 = ((Me.Top + Me.Height - spacing) * zoom) - topOffset
					underlinePen = New Pen(Me.UnderlineColor, penWidth)
					underlinePen.DashStyle = Me.UnderlineDashStyle
					myGraphics.DrawLine(underlinePen, x1, y1, x2, y2)
				Finally
					If underlinePen IsNot Nothing Then
						underlinePen.Dispose()
					End If
				End Try
			End If
		End Sub

		Public Function Clone() As Object Implements System.ICloneable.Clone
			' This is a shallow copy, so MyFont and MyDefaultFont are the same objects in both
			' items.
			Dim myItem As RichTextLineItem = CType(Me.MemberwiseClone, RichTextLineItem)
			Return myItem
		End Function

		Private disposedValue As Boolean ' To detect redundant calls

		' IDisposable
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			' Only the flag is set, and no font is released, so fonts shared with clones stay
			' usable.
			If Not Me.disposedValue Then
				If disposing Then
				End If
			End If
			Me.disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

	End Class
End Namespace
