' Builds and lays out a worksheet exercise that shows a line's equation in slope-intercept form
' above a coordinate grid, both taken from one value set. CreateStructure picks the text and
' visibility of each equation piece from the slope and intercept. RefreshStructureFormat then
' applies fonts and colours and measures every piece. CalculateDimensions, SetLocationLeft and
' SetLocationTop size and place the pieces from those measurements, so they must come after it.
' The equation sits in one row (Y, equals, slope fraction, X, intercept) with the grid 10 pixels
' below, and Draw paints them all along with the exercise number.
Imports ZallaLor.MathResourceStudio6.Fractions
Imports ZallaLor.MathResourceStudio6.Components
Namespace Coordinates
    Public Class SlopeInterceptExercise
        Inherits ZallaLor.MathResourceStudio6.Items.Exercise

#Region "Private data"
        ''' <summary>
        ''' The equation is split across separate labels so each piece can take its own font and be
        ''' hidden on its own. The Y label holds the left-hand letter, and the X label holds the
        ''' variable written after the slope.
        ''' </summary>
        Private m_slopeInterceptEquationLabelY As XLabel = New XLabel
        Private m_slopeInterceptEquationLabelX As XLabel = New XLabel
        Private m_slopeInterceptEquationLabelEquals As XLabel = New XLabel
        Private m_slopeInterceptEquationLabelIntercept As XLabel = New XLabel
        ''' <summary>
        ''' Shown only in the final branch of CreateStructure, which handles every slope other than
        ''' 10, 0, 1 and -1.
        ''' </summary>
        Private m_slopeFractionLabel As New XFractionLabel
        Private m_coordinatesGrid As SlopeInterceptGrid = New SlopeInterceptGrid
        ''' <summary>
        ''' The constructor replaces this value with its argument. The same set feeds both the grid
        ''' and the equation text.
        ''' </summary>
        Private m_valueSet As SlopeInterceptValueSet = New SlopeInterceptValueSet
#End Region 'Private data

#Region "Constructor"
        ''' <summary>
        ''' Only stores the value set. No label text or grid content exists until CreateStructure
        ''' runs.
        ''' </summary>
        Public Sub New(valueSet As SlopeInterceptValueSet)
            MyBase.New()
            m_valueSet = valueSet
        End Sub
#End Region 'Constructor

#Region "Object construction"
        ''' <summary>
        ''' Builds the grid first, then fills the equation labels. Letter and equals text are set up
        ''' front, and the slope branches below overwrite or hide pieces as needed.
        ''' </summary>
        Public Sub CreateStructure()
            m_coordinatesGrid.Build(m_valueSet)
            m_slopeInterceptEquationLabelY.Text = "y"
            m_slopeInterceptEquationLabelEquals.Text = "= "
            ' With slope 10 the left letter becomes "x" and the slope, X label and fraction are
            ' hidden. The intercept is written raw with its own sign, so an intercept of -4 reads
            ' "x = -4".
            If m_valueSet.Slope = 10 Then
                m_slopeInterceptEquationLabelY.Text = "x"
                m_slopeInterceptEquationLabelX.Visible = False
                m_slopeInterceptEquationLabelIntercept.Text = CStr(m_valueSet.Intercept)
                m_slopeFractionLabel.Visible = False
            ElseIf m_valueSet.Slope = 0 Then
                m_slopeFractionLabel.Visible = False
                m_slopeInterceptEquationLabelX.Text = String.Empty
                m_slopeInterceptEquationLabelX.Visible = False
            ElseIf m_valueSet.Slope = 1 Then
                m_slopeFractionLabel.Visible = False
                m_slopeInterceptEquationLabelX.Text = "x"
            ElseIf m_valueSet.Slope = -1 Then
                m_slopeFractionLabel.Visible = False
                m_slopeInterceptEquationLabelX.Text = "-x"
            Else
                ' Any other slope is turned into an improper fraction and reduced before it is
                ' handed to the fraction label, so the coefficient appears as a fraction followed
                ' by "x".
                Dim slopeFraction As New Fraction(CDec(m_valueSet.Slope), False)
                slopeFraction.ToImproperFraction()
                slopeFraction.ToLowestTerms()
                m_slopeFractionLabel.SetValues(slopeFraction)
                m_slopeFractionLabel.Visible = True
                m_slopeInterceptEquationLabelX.Text = "x"
            End If
            ' The sign goes in its own text, so the intercept reads "+ 3" or "- 4" and never "+
            ' -4". A zero intercept is hidden, unless the slope is also zero, when it reads "0".
            ' This is skipped for slope 10, which already set its own text.
            If m_valueSet.Slope <> 10 Then
                If m_valueSet.Intercept = 0 AndAlso m_valueSet.Slope = 0 Then
                    m_slopeInterceptEquationLabelIntercept.Text = "0"
                    m_slopeInterceptEquationLabelIntercept.Visible = True
                ElseIf m_valueSet.Intercept = 0 Then
                    m_slopeInterceptEquationLabelIntercept.Text = String.Empty
                    m_slopeInterceptEquationLabelIntercept.Visible = False
                ElseIf m_valueSet.Intercept > 0 Then
                    m_slopeInterceptEquationLabelIntercept.Text = "+ " & CStr(m_valueSet.Intercept)
                Else
                    m_slopeInterceptEquationLabelIntercept.Text = "- " & CStr(Math.Abs(m_valueSet.Intercept))
                End If
            End If
        End Sub
#End Region 'Object construction

#Region "Object formatting"
        ''' <summary>
        ''' Applies styling to every piece and measures it. The positioning methods read the widths
        ''' and heights computed here, so this must run before CalculateDimensions and the
        ''' SetLocation methods.
        ''' </summary>
        Public Sub RefreshStructureFormat( _
                myFont As Font, _
                myColor As Color, _
                keyColor As Color, _
                gridSize As Integer, _
                showAxes As Boolean, _
                pointLabelFont As Font, _
                gridLineColor As Color, _
                axesLineColor As Color, _
                gridFontColor As Color, _
                showAxesLabels As Boolean)
            ' A missing font falls back to a 12-point sans-serif font, so the size arithmetic
            ' below always has a value.
            If myFont Is Nothing Then
                myFont = FontUtilities.GetFullStyleSansSerifFont(12)
            End If
            ' The letters y and x are set in an italic serif font of the same size as the equals
            ' sign and intercept, which keep the plain font.
            Dim equationItemsFont As Font = FontUtilities.GetFullStyleSerifFont(myFont.Size, FontStyle.Italic)
            ' The grid takes the separate point-label font rather than the equation font.
            m_coordinatesGrid.Refresh(pointLabelFont, myColor, keyColor, gridSize, showAxes, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
            m_slopeInterceptEquationLabelY.Font = equationItemsFont
            m_slopeInterceptEquationLabelY.Color = myColor
            m_slopeInterceptEquationLabelY.DrawInRectangle = False
            m_slopeInterceptEquationLabelY.Alignment = StringAlignment.Near
            m_slopeInterceptEquationLabelY.CalculateDimensions()
            m_slopeInterceptEquationLabelEquals.Font = myFont
            m_slopeInterceptEquationLabelEquals.Color = myColor
            m_slopeInterceptEquationLabelEquals.DrawInRectangle = False
            m_slopeInterceptEquationLabelEquals.Alignment = StringAlignment.Near
            m_slopeInterceptEquationLabelEquals.CalculateDimensions()
            m_slopeInterceptEquationLabelX.Font = equationItemsFont
            m_slopeInterceptEquationLabelX.Color = myColor
            m_slopeInterceptEquationLabelX.DrawInRectangle = False
            m_slopeInterceptEquationLabelX.Alignment = StringAlignment.Near
            m_slopeInterceptEquationLabelX.CalculateDimensions()
            m_slopeInterceptEquationLabelIntercept.Font = myFont
            m_slopeInterceptEquationLabelIntercept.Color = myColor
            m_slopeInterceptEquationLabelIntercept.DrawInRectangle = False
            m_slopeInterceptEquationLabelIntercept.Alignment = StringAlignment.Near
            m_slopeInterceptEquationLabelIntercept.CalculateDimensions()
            ' The fraction's numbers are drawn at 70 percent of the main size; a 12-point font
            ' gives 8.4-point numerator and denominator, while the full font is also passed for
            ' the rest of the fraction.
            Dim fractionFontSize As Single = CSng(myFont.Size * 0.7)
            Dim fractionValuesFont As Font = New Font(myFont.FontFamily, fractionFontSize, myFont.Style)
            m_slopeFractionLabel.Update(myFont, fractionValuesFont, myColor, keyColor)
            m_slopeFractionLabel.CalculateDimensions()
        End Sub
#End Region 'Object formatting

#Region "Dimensions"
        ''' <summary>
        ''' The height is the Y label row plus a 10-pixel gap plus the grid, which matches the grid
        ''' offset used in SetLocationTop. The width comes from the grid alone, plus the numbering
        ''' area for the outer width.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerWidth = m_coordinatesGrid.Width
            OuterWidth = m_coordinatesGrid.Width + ExerciseNumberingAreaWidth
            InnerHeight = m_slopeInterceptEquationLabelY.Height + 10 + m_coordinatesGrid.Height
        End Sub
#End Region 'Dimensions

#Region "Positioning"
        ''' <summary>
        ''' Chains the equation pieces left to right, each starting where the previous one ends,
        ''' beginning one pixel inside the area after the exercise number.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim updatedLeft As Integer = left + ExerciseNumberingAreaWidth
            m_slopeInterceptEquationLabelY.Left = updatedLeft + 1
            m_slopeInterceptEquationLabelEquals.Left = m_slopeInterceptEquationLabelY.Left + m_slopeInterceptEquationLabelY.Width
            m_slopeFractionLabel.SetHorizontalLeft(m_slopeInterceptEquationLabelEquals.Left + m_slopeInterceptEquationLabelEquals.Width)
            ' The X label is pulled back one pixel so it sits tight against the fraction.
            m_slopeInterceptEquationLabelX.Left = m_slopeFractionLabel.Left + m_slopeFractionLabel.Width - 1
            m_slopeInterceptEquationLabelIntercept.Left = m_slopeInterceptEquationLabelX.Left + m_slopeInterceptEquationLabelX.Width
            ' The grid starts at the numbering boundary itself, without the one-pixel inset given
            ' to the labels.
            m_coordinatesGrid.SetLocationLeft(updatedLeft)
        End Sub

        ''' <summary>
        ''' Centres all equation pieces on a common middle line, then places the grid below.
        ''' </summary>
        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            Dim updatedTop As Integer = top
            ' The middle line sits half the height of the taller of the fraction and intercept
            ' below the top. For example, a fraction 40 high and an intercept 20 high give top +
            ' 20, and a Y label 18 high then gets Top = top + 20 - 9 - 1 = top + 10.
            If m_slopeFractionLabel.Height > m_slopeInterceptEquationLabelIntercept.Height Then
                updatedTop += m_slopeFractionLabel.Height \ 2
            Else
                updatedTop += m_slopeInterceptEquationLabelIntercept.Height \ 2
            End If
            ' The small -1 and +1 offsets nudge individual labels so the letters and equals sign
            ' line up visually on the middle line.
            m_slopeInterceptEquationLabelY.Top = updatedTop - m_slopeInterceptEquationLabelY.Height \ 2 - 1
            m_slopeInterceptEquationLabelEquals.Top = updatedTop - m_slopeInterceptEquationLabelEquals.Height \ 2 + 1
            m_slopeInterceptEquationLabelX.Top = updatedTop - m_slopeInterceptEquationLabelX.Height \ 2 - 1
            m_slopeInterceptEquationLabelIntercept.Top = updatedTop - m_slopeInterceptEquationLabelIntercept.Height \ 2
            m_slopeFractionLabel.SetLocationTop(updatedTop - m_slopeFractionLabel.Height \ 2)
            ' The grid is placed from the Y label's height rather than the row's centre, using the
            ' same 10-pixel gap as CalculateDimensions.
            updatedTop = top + m_slopeInterceptEquationLabelY.Height + 10
            m_coordinatesGrid.SetLocationTop(updatedTop)
            updatedTop += m_coordinatesGrid.Height
        End Sub
#End Region 'Positioning

#Region "Interface compliance"
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            'OBSOLETE
        End Sub

        ''' <summary>
        ''' There is no editor for this exercise. The user sees a message and the caller gets False.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            ' OBSOLETE
        End Sub

        ''' <summary>
        ''' Shifts every piece by the same amount, keeping the layout from SetLocationLeft without
        ''' recomputing it. The fraction and grid move through their own adjust methods.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            With m_slopeInterceptEquationLabelY
                .Left += leftAdjustment
            End With
            With m_slopeInterceptEquationLabelEquals
                .Left += leftAdjustment
            End With
            With m_slopeInterceptEquationLabelX
                .Left += leftAdjustment
            End With
            With m_slopeInterceptEquationLabelIntercept
                .Left += leftAdjustment
            End With
            m_slopeFractionLabel.AdjustLocationLeft(leftAdjustment)
            m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' The vertical counterpart of AdjustLocationLeft. Every piece moves by the same offset, so
        ''' the centring computed in SetLocationTop is preserved.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            With m_slopeInterceptEquationLabelY
                .Top += topAdjustment
            End With
            With m_slopeInterceptEquationLabelEquals
                .Top += topAdjustment
            End With
            With m_slopeInterceptEquationLabelX
                .Top += topAdjustment
            End With
            With m_slopeInterceptEquationLabelIntercept
                .Top += topAdjustment
            End With
            m_slopeFractionLabel.AdjustLocationTop(topAdjustment)
            m_coordinatesGrid.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies only references. Each label, the value set and the grid are then
        ''' replaced by their own Clone results, so the copy does not share drawing objects with the
        ''' original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim cloned As SlopeInterceptExercise = CType(MyBase.MemberwiseClone(), SlopeInterceptExercise)
            cloned.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
            cloned.m_slopeInterceptEquationLabelY = CType(m_slopeInterceptEquationLabelY.Clone, XLabel)
            cloned.m_slopeInterceptEquationLabelEquals = CType(m_slopeInterceptEquationLabelEquals.Clone, XLabel)
            cloned.m_slopeInterceptEquationLabelX = CType(m_slopeInterceptEquationLabelX.Clone, XLabel)
            cloned.m_slopeInterceptEquationLabelIntercept = CType(m_slopeInterceptEquationLabelIntercept.Clone, XLabel)
            cloned.m_slopeFractionLabel = CType(m_slopeFractionLabel.Clone, XFractionLabel)
            cloned.m_valueSet = CType(m_valueSet.Clone, SlopeInterceptValueSet)
            cloned.m_coordinatesGrid = CType(m_coordinatesGrid.Clone, SlopeInterceptGrid)
            Return cloned
        End Function

#End Region 'Interface compliance

#Region "Drawing"
        ''' <summary>
        ''' Every piece is drawn with the same offsets and zoom, since each one already holds its
        ''' absolute position from the SetLocation and Adjust methods.
        ''' </summary>
        Public Overrides Sub Draw( _
                graphics As System.Drawing.Graphics, _
                offsetLeft As Integer, _
                offsetTop As Integer, _
                zoom As Single, _
                myStringFormat As StringFormat, _
                drawKey As Boolean, _
                toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_slopeInterceptEquationLabelY.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_slopeInterceptEquationLabelEquals.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_slopeFractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_slopeInterceptEquationLabelX.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_slopeInterceptEquationLabelIntercept.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub
#End Region 'Drawing

#Region "Serialization"
        Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function
#End Region 'Serialization

    End Class
End Namespace
