' Draws a horizontal number line: an axis with arrow caps at both ends, evenly spaced tick marks,
' and optional numeric labels beneath them. Setup computes everything from a left and top point,
' the unit count, the start value and the increment, and fills the UnitLines and UnitLabels
' collections. Width must be set before Setup, because the tick spacing is derived from it. Later
' moves go through the Adjust methods, which shift the axis ends, ticks and labels together, and
' Draw scales all of them by zoom and offsets.
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace Items

    Public Class NumberLineItem
        Inherits Item

#Region " Member Variables "

        ''' <summary>
        ''' The tick labels are rebuilt on each Setup call and stay empty when unit numbers are
        ''' hidden.
        ''' </summary>
        Private UnitLabels As New XLabelCollection

        Private UnitLines As New XLineCollection

#End Region

#Region " Properties "

        Public Property X1 As Single

        Public Property X2 As Single

        Public Property Y1 As Single

        Public Property Y2 As Single

        Public Property NumberColor As Color = Color.Black
        Public Property LineColor As Color = Color.Black

        Public Property LineWidth As Integer = 1


#End Region

#Region " Constructor "
        Sub New()
            MyBase.ItemType = ItemTypeEnumeration.NumberLine
        End Sub
        ''' <summary>
        ''' Height starts out as the line width; Setup later replaces it with the tick height plus
        ''' the text height.
        ''' </summary>
        Sub New(ByVal numberColor As Color, ByVal lineColor As Color, ByVal width As Integer, ByVal lineWidth As Integer)
            MyBase.New()
            ItemType = ItemTypeEnumeration.NumberLine

            Me.NumberColor = numberColor
            Me.LineColor = lineColor
            Me.Width = width
            Me.LineWidth = lineWidth
            Height = lineWidth
        End Sub
#End Region

#Region " Methods "

        ''' <summary>
        ''' Sets up the structure and style of the NumberLine
        ''' </summary>
        ''' <remarks>REVISED 7/21/08</remarks>
        Public Sub Setup(ByVal left As Integer, ByVal top As Integer, ByVal units As Integer, ByVal startPoint As Integer, ByVal increment As Integer, ByVal showUnitNumbers As Boolean, ByVal font As Font)
            Dim halfLineHeight As Integer = 10
            ' Measures the final label value as the expected widest label. With startPoint 0,
            ' units 10 and increment 5, this is 50, formatted with the current culture's "n0"
            ' grouping.
            Dim largestNumber As String = (startPoint + (units * increment)).ToString("n0", CultureInfo.CurrentCulture)
            ' Adds 30 pixels of margin. Half of textWidth is reserved at each end so that labels
            ' centered on the end ticks stay within Width.
            Dim textWidth As Integer = GetStringWidth(largestNumber, font) + 30
            Dim textHeight As Integer = GetSingleLineStringHeight(largestNumber, font)

            ' The ticks are 2 × 10 = 20 tall with the labels below them. The axis sits at top +
            ' 10, halfway down the ticks.
            Height = (halfLineHeight * 2) + textHeight
            Me.Left = left
            ' The axis is inset by 2 on each side of the item.
            X1 = Me.Left + 2
            X2 = Me.Left + Width - 2
            Me.Top = top
            Y1 = Me.Top + halfLineHeight
            Y2 = Me.Top + halfLineHeight

            Dim newUnit As XLine
            Dim newUnitNumberLabel As XLabel
            Dim incrementalLinePosition As Single

            ' Example: Width 400, textWidth 44 and units 10 give (400 - 44) / 10 = 35.6 per unit.
            ' The first tick sits at left + 22 and the last at left + 22 + 356 = left + 378, which
            ' is Width minus textWidth / 2.
            incrementalLinePosition = CSng(((Width - textWidth) / units))

            Dim currentLinePosition As Single = left + textWidth / 2

            ' Clearing first means a repeated Setup call replaces the ticks instead of appending
            ' to them.
            UnitLines.Clear()
            ' Runs units + 1 times, giving one tick for each unit boundary, including both ends.
            For i As Integer = 0 To units
                newUnit = New XLine
                newUnit.X1 = currentLinePosition
                newUnit.X2 = currentLinePosition
                currentLinePosition += incrementalLinePosition
                newUnit.Y1 = top
                newUnit.Y2 = top + (halfLineHeight * 2)
                newUnit.Color = LineColor
                newUnit.Width = LineWidth
                UnitLines.Add(newUnit)
            Next

            Dim unitNumber As Integer = startPoint
            Dim unitNumberText As String = String.Empty
            Dim currentLabelPosition As Single = left + textWidth / 2

            ' Cleared even when showUnitNumbers is False, so that labels from an earlier Setup
            ' call do not remain.
            UnitLabels.Clear()
            If showUnitNumbers Then
                For i As Integer = 0 To units
                    unitNumberText = unitNumber.ToString("n0", CultureInfo.CurrentCulture)
                    newUnitNumberLabel = New XLabel(unitNumberText, font, NumberColor)
                    newUnitNumberLabel.Alignment = StringAlignment.Center
                    unitNumber += increment
                    ' Centers each label on its tick by subtracting half of the label's measured
                    ' width.
                    newUnitNumberLabel.Left = currentLabelPosition - newUnitNumberLabel.Width / 2
                    newUnitNumberLabel.Top = top + (halfLineHeight * 2)
                    currentLabelPosition += incrementalLinePosition
                    newUnitNumberLabel.Color = NumberColor
                    UnitLabels.Add(newUnitNumberLabel)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Moves the axis ends, every tick and every label by the same delta, so their layout
        ''' relative to each other is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            X1 += leftAdjustment
            X2 += leftAdjustment
            For Each unit As XLine In UnitLines
                unit.AdjustLocationLeft(leftAdjustment)
            Next
            For Each n As XLabel In UnitLabels
                n.Left += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            Y1 += topAdjustment
            Y2 += topAdjustment
            For Each unit As XLine In UnitLines
                unit.AdjustLocationTop(topAdjustment)
            Next
            For Each n As XLabel In UnitLabels
                n.Top += topAdjustment
            Next
        End Sub

        Public Overrides Function Clone() As Object

            Dim newNumberLine As NumberLineItem
            newNumberLine = CType(MemberwiseClone(), NumberLineItem)

            newNumberLine.UnitLines = CType(UnitLines.Clone(), XLineCollection)
            newNumberLine.UnitLabels = CType(UnitLabels.Clone(), XLabelCollection)

            Return newNumberLine

        End Function

        Public Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' Both arguments are checked before any pen or cap is created.
            If myGraphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            Dim calculatedLinePen As Pen

            Dim adjustableArrowCap As Drawing2D.AdjustableArrowCap = Nothing

            Dim zoomedX1 As Single
            Dim zoomedX2 As Single
            Dim zoomedY1 As Single
            Dim zoomedY2 As Single

            Dim zoomedLineWidth As Single = LineWidth * zoom

            ' CInt rounds halves to even, so LineWidth 3 gives 2 and LineWidth 1 gives 0. The Y
            ' coordinates are raised by this amount in unzoomed units before scaling; the X
            ' coordinates are not.
            Dim halfWidth As Integer = CInt(LineWidth / 2)

            zoomedX1 = X1 * zoom - offsetLeft
            zoomedX2 = X2 * zoom - offsetLeft
            zoomedY1 = (Y1 - halfWidth) * zoom - offsetTop
            zoomedY2 = (Y2 - halfWidth) * zoom - offsetTop

            calculatedLinePen = New Pen(LineColor, zoomedLineWidth)
            ' The same cap object serves as both the start cap and the end cap, which puts
            ' arrowheads at both ends of the axis.
            adjustableArrowCap = NumberLines.NumberLineUtilities.GetAdjustableArrowHeadCap(LineWidth, toPrinter, zoom)
            calculatedLinePen.CustomEndCap = adjustableArrowCap
            calculatedLinePen.CustomStartCap = adjustableArrowCap

            ' Antialiasing applies only to the axis; it is turned off again before the ticks and
            ' labels are drawn.
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            myGraphics.DrawLine(calculatedLinePen, zoomedX1, zoomedY1, zoomedX2, zoomedY2)
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None

            For Each unit As XLine In UnitLines
                unit.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next

            For Each unitNumber As XLabel In UnitLabels
                unitNumber.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            ' The pen and the cap are created on each call and released here once drawing is done.
            calculatedLinePen.Dispose()
            adjustableArrowCap.Dispose()

        End Sub


        Public Overrides Function Edit() As Boolean
            Return False
        End Function


        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return writer
        End Function


#End Region

#Region " MustOverride Implementations "

        ''' <summary>
        ''' Both Set methods are empty: Setup places the line, and the Adjust methods move it
        ''' afterwards.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        End Sub
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
        End Sub

#End Region

    End Class

End Namespace
