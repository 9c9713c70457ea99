' Builds and draws a horizontal number line that is split into whole units, with each unit split
' into equal fraction ticks and optional numbers under the unit ticks. Setup turns a position, a
' unit count, a start number and a subdivision count into three collections: unit ticks, fraction
' ticks and labels. Draw renders the main line with arrowheads at both ends, then the ticks and
' labels, all scaled by zoom and shifted by the offsets. The Adjust methods move everything
' together, and Clone duplicates the collections. Width must be set, as the constructor does,
' before Setup runs, because all the spacing comes from it.
Imports ZallaLor.MathResourceStudio6.Utilities
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.NumberLines
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.Components

Namespace Items
	Public Class FractionLineItem
		Inherits Item
		''' <summary>
		''' Setup clears and refills all three collections on every call. The move methods, Clone
		''' and Draw each walk the same three collections, so any new kind of mark needs handling in
		''' every one of them.
		''' </summary>
		Private UnitLabels As New XLabelCollection
		Private UnitLines As New XLineCollection
		Private FractionLines As New XLineCollection

		''' <summary>
		''' These are the endpoints of the main arrowed line in unzoomed page units. Setup sets
		''' them, the Adjust methods shift them, and Draw scales them by zoom.
		''' </summary>
		Public Property X1() As Single
		Public Property X2() As Single
		Public Property Y1() As Single
		Public Property Y2() As Single
		Public Property Color() As Color = System.Drawing.Color.Black
		Public Property LineColor() As Color = System.Drawing.Color.Black
		Public Property LineWidth() As Integer = 1
		Public Sub New()
			MyBase.ItemType = ItemTypeEnumeration.NumberLine
		End Sub

		''' <summary>
		''' Width fixes the horizontal span that Setup divides into units. The Height set here is
		''' replaced when Setup runs.
		''' </summary>
		Public Sub New(ByVal numberColor As Color, ByVal lineColor As Color, ByVal width As Integer, ByVal lineWidth As Integer)
			MyBase.ItemType = ItemTypeEnumeration.NumberLine
			Me.Color = numberColor
			Me.LineColor = lineColor
			Me.Width = width
			Me.LineWidth = lineWidth
			Me.Height = lineWidth
		End Sub

		Public Sub Setup(ByVal left As Integer, ByVal top As Integer, ByVal units As Integer, ByVal startPoint As Integer, ByVal fraction As Integer, ByVal showUnitNumbers As Boolean, ByVal font As System.Drawing.Font)
			' h is the half-height of a unit tick: unit ticks run from top to top + 20, and the
			' labels sit just below them.
			Dim h As Integer = 10
			Dim myLine As XLine
			Dim fh As Integer = 6 ' fraction tick height
			Dim endNumber As String = (startPoint + (units * fraction)).ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
			' The string for startPoint + units * fraction is measured and 30 is added. That width
			' is kept off the usable span, half at each end. For example, Width 400, a margin of
			' 50 and units 5 give unitIncrement 70 and a first tick at left + 25.
			Dim endNumberWidth As Integer = (GetStringWidth(endNumber, font) + 30)
			Dim endNumberHeight As Integer = GetSingleLineStringHeight(endNumber, font)
			Me.Height = (h * 2) + endNumberHeight
			Me.Left = left
			Me.X1 = Me.Left + 2
			Me.X2 = Me.Left + Me.Width - 2
			Me.Top = top
			Me.Y1 = (Me.Top + h) - (Me.LineWidth / 2)
			Me.Y2 = (Me.Top + h) - (Me.LineWidth / 2)
			Dim unitIncrement As Single = (Me.Width - endNumberWidth) / units
			Dim tickX As Single = left + endNumberWidth / 2
			Dim myToLine As XLine
			' With fraction 2 and unitIncrement 70, this is 35.
			Dim fractionIncrement As Single = unitIncrement / fraction
			Dim nextFractionX As Single
			UnitLines.Clear()
			FractionLines.Clear()
			' The loop runs units + 1 times so that both ends get a unit tick. nextFractionX is
			' taken before tickX advances, so the fraction ticks start one step past the current
			' unit tick.
			For u As Integer = 0 To units
				myLine = New XLine
				' Each tick is rounded to a whole pixel, so gaps may differ by a pixel, while the
				' Single accumulator keeps that rounding from building up.
				myLine.X1 = CInt(tickX)
				myLine.X2 = CInt(tickX)
				nextFractionX = tickX + fractionIncrement
				tickX += unitIncrement
				myLine.Y1 = top
				myLine.Y2 = top + h * 2
				myLine.Color = Me.LineColor
				myLine.Width = Me.LineWidth
				UnitLines.Add(myLine)
				' The last unit tick has no interval after it. Each interval gets fraction ticks,
				' and the last one falls on the next unit tick: from x 25 with spacing 35, ticks
				' land at 60 and 95, and 95 is also the next unit tick.
				If u < units Then
					For f As Integer = 0 To fraction - 1
						myToLine = New XLine
						myToLine.X1 = CInt(nextFractionX)
						myToLine.X2 = CInt(nextFractionX)
						nextFractionX = nextFractionX + fractionIncrement
						' Fraction ticks are shorter and inset, running from top + 4 to top + 16,
						' inside the unit tick's range of top to top + 20.
						myToLine.Y1 = top + 4
						myToLine.Y2 = top + 4 + fh * 2 ' fraction tick height of 6 * 2 up and down
						myToLine.Color = Me.LineColor
						myToLine.Width = Me.LineWidth
						FractionLines.Add(myToLine)
					Next
				End If
			Next
			Dim startNumber As Integer = startPoint
			Dim numberString As String = String.Empty
			Dim tickNumberX As Single = left + endNumberWidth / 2
			Dim myLabel As XLabel
			UnitLabels.Clear()
			' Labels count up by one per unit tick, starting at startPoint. Each is centred on its
			' tick by subtracting half the label width. When showUnitNumbers is False, the
			' collection stays empty.
			If showUnitNumbers Then
				For u As Integer = 0 To units
					numberString = startNumber.ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
					myLabel = New XLabel(numberString, font, Me.Color)
					myLabel.Alignment = StringAlignment.Center
					startNumber += 1
					myLabel.Left = CInt(tickNumberX - myLabel.Width / 2)
					myLabel.Top = top + h * 2
					tickNumberX += unitIncrement
					myLabel.Color = Me.Color
					UnitLabels.Add(myLabel)
				Next
			End If
		End Sub

		''' <summary>
		''' Shifts the line, every tick and every label by the same amount so the drawing keeps its
		''' shape. AdjustLocationTop does the same vertically.
		''' </summary>
		Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			Me.Left = Me.Left + leftAdjustment
			X1 += leftAdjustment
			X2 += leftAdjustment
			For Each myLine As XLine In UnitLines
				myLine.AdjustLocationLeft(leftAdjustment)
			Next
			For Each myLine As XLine In FractionLines
				myLine.AdjustLocationLeft(leftAdjustment)
			Next
			For Each label As XLabel In UnitLabels
				label.Left = label.Left + leftAdjustment
			Next
		End Sub

		Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			Me.Top = Me.Top + topAdjustment
			Y1 += topAdjustment
			Y2 += topAdjustment
			For Each myLine As XLine In UnitLines
				myLine.AdjustLocationTop(topAdjustment)
			Next
			For Each myLine As XLine In FractionLines
				myLine.AdjustLocationTop(topAdjustment)
			Next
			For Each label As XLabel In UnitLabels
				label.Top = label.Top + topAdjustment
			Next
		End Sub

		Public Overrides Function Clone() As Object
			' MemberwiseClone copies field references, so the tick and label collections are cloned
			' for the clone to move apart from this item.
			Dim myLine As FractionLineItem = CType(Me.MemberwiseClone, FractionLineItem)
			myLine.UnitLabels = CType(UnitLabels.Clone(), XLabelCollection)
			myLine.UnitLines = CType(UnitLines.Clone(), XLineCollection)
			myLine.FractionLines = CType(FractionLines.Clone(), XLineCollection)
			Return myLine
		End Function

		Public Overrides Sub Draw(ByVal myGraphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
			If myGraphics Is Nothing Then
				Throw New ArgumentNullException("graphics")
			ElseIf myStringFormat Is Nothing Then
				Throw New ArgumentNullException("stringFormat")
			End If
			Dim arrowCap As AdjustableArrowCap = Nothing
			Dim myX1, myX2, myY1, myY2 As Single
			Dim penWidth As Single = LineWidth * zoom
			' CInt rounds half to even, so LineWidth 1 gives 0 and LineWidth 3 gives 2. This is
			' taken off on top of the half-width that Setup already subtracted from Y1 and Y2.
			Dim deltaOffset As Integer = CInt(LineWidth / 2)
			myX1 = (X1 * zoom) - offsetLeft
			myX2 = (X2 * zoom) - offsetLeft
			myY1 = ((Y1 - deltaOffset) * zoom) - offsetTop
			myY2 = ((Y2 - deltaOffset) * zoom) - offsetTop
			Using myPen As New Pen(LineColor, penWidth)
				' One cap object serves both ends, which puts an arrow at each end. It is disposed
				' once, after the pen is released.
				arrowCap = NumberLineUtilities.GetAdjustableArrowHeadCap(LineWidth, toPrinter, zoom)
				myPen.CustomEndCap = arrowCap
				myPen.CustomStartCap = arrowCap
				' Only the main line is anti-aliased. Ticks and labels draw with smoothing off,
				' and the mode is left at None afterwards.
				myGraphics.SmoothingMode = SmoothingMode.AntiAlias
				myGraphics.DrawLine(myPen, myX1, myY1, myX2, myY2)
				myGraphics.SmoothingMode = SmoothingMode.None
				For Each myLine As XLine In UnitLines
					myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
				Next
				For Each myLine As XLine In FractionLines
					myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
				Next
				For Each numberLabel As XLabel In UnitLabels
					numberLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
				Next
			End Using
			arrowCap.Dispose()
		End Sub

		Public Overrides Function Edit() As Boolean
			Return False
		End Function

		Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
			Return writer
		End Function

		Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		End Sub

		Public Overrides Sub SetLocationTop(ByVal top As Integer)
		End Sub

	End Class
End Namespace
