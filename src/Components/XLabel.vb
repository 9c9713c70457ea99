Imports System.Drawing.Drawing2D

Namespace Components

    ''' <summary>
    ''' One piece of text on a page, placed in page units at Left and Top inside a box Width by
    ''' Height. Set Text and Font, call CalculateDimensions (or one of the other measuring methods),
    ''' then place it. Draw scales the box and the font by zoom and subtracts the offsets, which are
    ''' in zoomed units.
    ''' </summary>
    Public Class XLabel
        Implements ICloneable, IDisposable

#Region "Properties"

        ''' <summary>
        ''' The name the label is found by in an XLabelCollection.
        ''' </summary>
        Public Property Key As String = String.Empty
        Public Property Text As String = String.Empty
        Public Property Font As Font
        Public Property Color As Color = Color.Black
        Public Property KeyColor As Color = Color.Red
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property LineAlignment As StringAlignment = StringAlignment.Near
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        ''' <summary>
        ''' The width of the text alone, without the padding that Width carries.
        ''' </summary>
        Public Property ExactWidth As Integer
        Public Property Visible As Boolean = True
        Public Property Tag1 As String
        Public Property Tag2 As Integer
        Public Property IsAnswer As Boolean
        ''' <summary>
        ''' True draws the text inside the Width by Height box with Alignment; False draws it from the
        ''' top left corner.
        ''' </summary>
        Public Property DrawInRectangle As Boolean = True
        ''' <summary>
        ''' Draws a circle around the text (exercise numbers in circles).
        ''' </summary>
        Public Property DrawInCircle As Boolean
        ''' <summary>
        ''' On the answer key, rings the label in KeyColor.
        ''' </summary>
        Public Property DrawAnswerCircle As Boolean
        ''' <summary>
        ''' 2 marks a horizontal answer whose underline runs from HiddenValueX1 to HiddenValueX2
        ''' instead of along the label's own width.
        ''' </summary>
        Public Property HiddenValue As Integer
        Public Property HiddenValueX1 As Integer
        Public Property HiddenValueX2 As Integer
        ''' <summary>
        ''' Colour, width, dash style and visibility of the answer line drawn under a hidden value.
        ''' Nothing draws a plain line of width 1.
        ''' </summary>
        Public Property AnswerLineOptions As Properties.Common.AnswerLineProperties

#End Region

#Region "Constructors"

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color)
            Me.Text = text
            Me.Font = font
            Me.Color = color
        End Sub

#End Region

#Region "Measuring"

        ''' <summary>
        ''' Width gets the padded single-line width, Height the single-line height and ExactWidth the
        ''' unpadded width.
        ''' </summary>
        Public Sub CalculateDimensions()
            Me.Width = CInt(StringUtilities.GetBufferedStringWidth(Me.Text, Me.Font))
            Me.Height = StringUtilities.GetSingleLineStringHeight(Me.Text, Me.Font)
            Me.ExactWidth = CInt(StringUtilities.GetNonBufferedStringWidthAsSingle(Me.Text, Me.Font))
        End Sub

        ''' <summary>
        ''' Like CalculateDimensions, but spaces at the end of the text count toward the width.
        ''' </summary>
        Public Sub CalculateDimensionsIncludingSpaces()
            Me.CalculateDimensions()
            If Me.Font Is Nothing OrElse String.IsNullOrEmpty(Me.Text) Then Exit Sub
            Using myFormat As New StringFormat(StringFormat.GenericDefault)
                myFormat.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.MeasureTrailingSpaces
                Using myBitmap As New Bitmap(1, 1), myGraphics As Graphics = Graphics.FromImage(myBitmap)
                    myGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                    Dim mySize As SizeF = myGraphics.MeasureString(Me.Text, Me.Font, 0, myFormat)
                    ' The same 3.2% padding as GetBufferedStringWidth.
                    Me.Width = CInt(mySize.Width * 1.032F)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Width gets the padded single-line width, which is also returned.
        ''' </summary>
        Public Function CalculateWidth() As Integer
            Me.Width = CInt(StringUtilities.GetBufferedStringWidth(Me.Text, Me.Font))
            Return Me.Width
        End Function

        ''' <summary>
        ''' The height of the text wrapped at the current Width, so set Width first. Height gets it
        ''' too.
        ''' </summary>
        Public Function CalculateHeight() As Integer
            If Me.Font Is Nothing Then
                Me.Height = 0
            Else
                Me.Height = StringUtilities.GetStringHeight(Me.Text, Me.Font, Me.Width)
            End If
            Return Me.Height
        End Function

        ''' <summary>
        ''' Width and ExactWidth both get the unpadded width of the text.
        ''' </summary>
        Public Sub CalculateExactWidth()
            Me.ExactWidth = CInt(StringUtilities.GetNonBufferedStringWidthAsSingle(Me.Text, Me.Font))
            Me.Width = Me.ExactWidth
        End Sub

        ''' <summary>
        ''' Sets the font and colour; measure again afterwards.
        ''' </summary>
        Public Sub RefreshFormat(ByVal font As Font, ByVal color As Color)
            Me.Font = font
            Me.Color = color
        End Sub

        Public Sub ChangeFontToUnderlineStyle()
            If Me.Font IsNot Nothing Then
                Me.Font = New Font(Me.Font, Me.Font.Style Or FontStyle.Underline)
            End If
        End Sub

#End Region

#Region "Drawing"

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If Not Me.Visible Then Exit Sub
            Me.DrawText(graphics, offsetLeft, offsetTop, zoom, myStringFormat, Me.Color, Me.DrawInRectangle)
            Dim myBounds As RectangleF = Me.GetZoomedBounds(offsetLeft, offsetTop, zoom)
            If Me.DrawInCircle Then
                Using myPen As New Pen(Me.Color, zoom)
                    graphics.DrawEllipse(myPen, GetCircle(myBounds))
                End Using
            End If
            If drawKey AndAlso Me.DrawAnswerCircle Then
                ' An oval just around the box, so it stays clear of the labels above and below.
                Using myPen As New Pen(Me.KeyColor, zoom)
                    myBounds.Inflate(2 * zoom, zoom)
                    graphics.DrawEllipse(myPen, myBounds)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Draws the text from its top left corner, without the layout box.
        ''' </summary>
        Public Sub DrawSansRectangle(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If Not Me.Visible Then Exit Sub
            Me.DrawText(graphics, offsetLeft, offsetTop, zoom, myStringFormat, Me.Color, False)
        End Sub

        ''' <summary>
        ''' Draws the text turned by angle degrees (clockwise) about the centre of its box.
        ''' </summary>
        Public Sub DrawRotated(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal angle As Single, ByVal toPrinter As Boolean)
            If Not Me.Visible OrElse Me.Font Is Nothing Then Exit Sub
            Dim myBounds As RectangleF = Me.GetZoomedBounds(offsetLeft, offsetTop, zoom)
            Dim myState As GraphicsState = graphics.Save()
            graphics.TranslateTransform(myBounds.X + myBounds.Width / 2, myBounds.Y + myBounds.Height / 2)
            graphics.RotateTransform(angle)
            Using myFont As New Font(Me.Font.FontFamily, Me.Font.Size * zoom, Me.Font.Style, Me.Font.Unit),
                  myBrush As New SolidBrush(Me.Color),
                  myFormat As StringFormat = GetFormat(myStringFormat, StringAlignment.Center, StringAlignment.Center)
                graphics.DrawString(Me.Text, myFont, myBrush, New RectangleF(-myBounds.Width / 2, -myBounds.Height / 2, myBounds.Width, myBounds.Height), myFormat)
            End Using
            graphics.Restore(myState)
        End Sub

        ''' <summary>
        ''' Draws a value the student has to fill in. style: 0 blank, 1 box, 2 underline. The text
        ''' itself shows only on the answer key, in KeyColor; the box or line shows on both.
        ''' </summary>
        Public Sub DrawHiddenValue(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal style As Integer, ByVal drawKey As Boolean, ByVal lineColor As Color, ByVal toPrinter As Boolean)
            If Not Me.Visible Then Exit Sub
            If drawKey Then
                Me.DrawText(graphics, offsetLeft, offsetTop, zoom, myStringFormat, Me.KeyColor, Me.DrawInRectangle)
            End If
            Select Case style
                Case 1
                    Using myPen As New Pen(lineColor, zoom)
                        Dim myBounds As RectangleF = Me.GetZoomedBounds(offsetLeft, offsetTop, zoom)
                        graphics.DrawRectangle(myPen, myBounds.X, myBounds.Y, myBounds.Width, myBounds.Height)
                    End Using
                Case 2
                    Dim x1 As Integer = Me.Left
                    Dim x2 As Integer = Me.Left + Me.Width
                    If Me.HiddenValue = 2 AndAlso Me.HiddenValueX2 > Me.HiddenValueX1 Then
                        x1 = Me.HiddenValueX1
                        x2 = Me.HiddenValueX2
                    End If
                    Dim myColor As Color = lineColor
                    Dim myWidth As Integer = 1
                    Dim myDashStyle As DashStyle = DashStyle.Solid
                    If Me.AnswerLineOptions IsNot Nothing Then
                        If Not Me.AnswerLineOptions.MyAnswerLineVisibility Then Exit Sub
                        myColor = Me.AnswerLineOptions.MyAnswerLineColor
                        myWidth = Me.AnswerLineOptions.MyAnswerLineWidth
                        myDashStyle = Me.AnswerLineOptions.MyAnswerLineDashStyle
                    End If
                    Using myPen As New Pen(myColor, myWidth * zoom)
                        myPen.DashStyle = myDashStyle
                        Dim y As Single = (Me.Top + Me.Height) * zoom - offsetTop
                        graphics.DrawLine(myPen, x1 * zoom - offsetLeft, y, x2 * zoom - offsetLeft, y)
                    End Using
            End Select
        End Sub

        Private Sub DrawText(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal textColor As Color, ByVal inRectangle As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If Me.Font Is Nothing OrElse String.IsNullOrEmpty(Me.Text) Then Exit Sub
            Dim myBounds As RectangleF = Me.GetZoomedBounds(offsetLeft, offsetTop, zoom)
            Using myFont As New Font(Me.Font.FontFamily, Me.Font.Size * zoom, Me.Font.Style, Me.Font.Unit),
                  myBrush As New SolidBrush(textColor)
                If inRectangle Then
                    Using myFormat As StringFormat = GetFormat(myStringFormat, Me.Alignment, Me.LineAlignment)
                        ' The box is measured at full size; a zoomed font can come out a little wider,
                        ' and wrapping would then push the last character ("1." or a date's last digit) out of sight.
                        ' Text measured over several lines (word problems) still wraps.
                        If Me.Height <= StringUtilities.GetSingleLineStringHeight(Me.Text, Me.Font) Then myFormat.FormatFlags = myFormat.FormatFlags Or StringFormatFlags.NoWrap
                        graphics.DrawString(Me.Text, myFont, myBrush, myBounds, myFormat)
                    End Using
                Else
                    Using myFormat As StringFormat = GetFormat(myStringFormat, StringAlignment.Near, StringAlignment.Near)
                        graphics.DrawString(Me.Text, myFont, myBrush, myBounds.Location, myFormat)
                    End Using
                End If
            End Using
        End Sub

        Private Function GetZoomedBounds(ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single) As RectangleF
            Return New RectangleF(Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)
        End Function

        ''' <summary>
        ''' The caller's format is copied, so the label's alignment does not change it.
        ''' </summary>
        Private Shared Function GetFormat(ByVal myStringFormat As StringFormat, ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment) As StringFormat
            Dim myFormat As StringFormat
            If myStringFormat Is Nothing Then
                myFormat = New StringFormat(StringFormat.GenericDefault)
            Else
                myFormat = CType(myStringFormat.Clone(), StringFormat)
            End If
            myFormat.Alignment = alignment
            myFormat.LineAlignment = lineAlignment
            Return myFormat
        End Function

        ''' <summary>
        ''' A circle around the centre of the box, as wide as the box's longer side.
        ''' </summary>
        Private Shared Function GetCircle(ByVal bounds As RectangleF) As RectangleF
            Dim diameter As Single = Math.Max(bounds.Width, bounds.Height)
            Return New RectangleF(bounds.X + (bounds.Width - diameter) / 2, bounds.Y + (bounds.Height - diameter) / 2, diameter, diameter)
        End Function

#End Region

#Region "Object Overrides"

        ''' <summary>
        ''' The Font is shared with the copy; fonts are not changed in place.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' The Font belongs to the caller that set it and is not disposed here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Font = Nothing
            Me.AnswerLineOptions = Nothing
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function

#End Region

    End Class

End Namespace
