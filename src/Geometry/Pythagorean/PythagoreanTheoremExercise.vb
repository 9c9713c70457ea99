' Lays out and draws one right-triangle exercise in which a side is missing, with the answer
' label, the answer fraction and an answer line underneath. The value set chooses the shape
' subclass, and the shape supplies the answer fraction. Callers set fonts with
' RefreshStructureFormat and then call CalculateDimensions before SetLocationLeft and
' SetLocationTop, because placement reads the measured sizes. Draw then renders the exercise
' number, the shape, the key (when requested) and the answer line at those stored coordinates.
Namespace Geometry.Pythagorean
    Public Class PythagoreanTheoremExercise
        Inherits Items.Exercise

        Private m_valueSet As New PythagoreanTheoremValueSet

        Private m_shape As Shape
        Private m_fractionAnswer As New Components.XFractionLabel
        Private m_labelAnswer As New Components.XLabel
        Private m_lineAnswer As New Components.XLine

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Builds a ready exercise from a value set: the shape type decides the subclass, and the
        ''' shape computes the answer.
        ''' </summary>
        Public Sub New(valueSet As PythagoreanTheoremValueSet)
            m_valueSet = valueSet
            Select Case m_valueSet.ShapeType
                Case PythagoreanTheoremValueSet.PythagoreanShapeTypes.RightTriangle
                    m_shape = New ShapeTriangleRight
                Case PythagoreanTheoremValueSet.PythagoreanShapeTypes.RightTriangleFlip
                    m_shape = New ShapeTriangleRightFlip
            End Select
            ' The shape must receive its values before it can produce the missing side.
            m_shape.SetValues(m_valueSet)
            ' Replaces the default fraction label with the shape's result, so the displayed answer
            ' always matches the shape's values.
            m_fractionAnswer = m_shape.AcquireValueForMissingSide
        End Sub

        ''' <summary>
        ''' add any components which need not be recreated if the document master fonts are changed
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_labelAnswer.Alignment = StringAlignment.Center
        End Sub

        Public Overloads Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
            m_shape.RefreshStructureFormat(font, reducedFont, color, keyColor, lineColor)
            m_shape.SetMeasurementUnit(m_valueSet.MeasurementUnit)
            ' The answer fraction is coloured with keyColor, so it reads as key content and is
            ' recoloured by ApplyKeyColorChange.
            m_fractionAnswer.Update(font, reducedFont, keyColor, keyColor)
            m_fractionAnswer.Unit.Text = m_valueSet.MeasurementUnit
            m_labelAnswer.Text = My.Resources.Resources.LabelSide
            m_labelAnswer.Font = font
            m_labelAnswer.Color = keyColor
            ' SetAnswerLineOptions can later override this colour.
            m_lineAnswer.Color = color
        End Sub

        ''' <summary>
        ''' Components and locations can change with every calculation iteration
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            ' Create shapes and calculate dimensions
            m_shape.CalculateDimensions()
            ' The shape and the answer must be measured first, because the inner size calculations
            ' read their Width and Height.
            m_fractionAnswer.CalculateDimensions()
            m_labelAnswer.CalculateDimensions()
            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub
        Private Sub CalculateInnerWidth()
            Dim myContentWidth As Integer = m_shape.Width
            ' The content is as wide as the shape alone, and the numbering area is added only to
            ' the outer width.
            InnerWidth = myContentWidth
            OuterWidth = myContentWidth + ExerciseNumberingAreaWidth
        End Sub
        Private Sub CalculateInnerHeight()
            ' Stacks the shape, a 4 px gap, the answer row, a 4 px gap and the answer line thickness. For
            ' example, 150 + 4 + 20 + 4 + 1 = 179.
            InnerHeight = m_shape.Height + 4 + m_fractionAnswer.Height + 4 + m_lineAnswer.Width
        End Sub

        ''' <summary>
        ''' Content starts to the right of the numbering area, and the answer fraction sits 2 px
        ''' after the label's exact width. For example, left 10, numbering width 30 and label width
        ''' 40 place the fraction at 82.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim myContentXcoordinate As Integer = left + ExerciseNumberingAreaWidth
            m_shape.SetLocationLeft(myContentXcoordinate)
            m_labelAnswer.Left = myContentXcoordinate
            m_fractionAnswer.SetHorizontalLeft(myContentXcoordinate + m_labelAnswer.ExactWidth + 2)
            ' set line coordinates
            m_lineAnswer.X1 = left + ExerciseNumberingAreaWidth
            ' The answer line runs from the content start to the right edge of the column, so its
            ' length depends on columnWidth rather than on the shape.
            m_lineAnswer.X2 = left + columnWidth
        End Sub
        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            m_shape.SetLocationTop(top)
            ' The answer row starts 4 px below the shape, matching the gap used in
            ' CalculateInnerHeight.
            m_fractionAnswer.SetLocationTop(top + m_shape.Height + 4)
            ' Aligns the label with the fraction's whole-number part so both read on one baseline.
            m_labelAnswer.Top = m_fractionAnswer.CardinalNumber.Top
            m_lineAnswer.Y1 = m_labelAnswer.Top + m_labelAnswer.Height + 4
            ' Equal Y values keep the answer line horizontal, 4 px below the label.
            m_lineAnswer.Y2 = m_lineAnswer.Y1
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            m_fractionAnswer.SetColor(keyColor)
            m_labelAnswer.Color = keyColor
        End Sub

#Region "Edit"
        ''' <summary>
        ''' No editor exists for this exercise, so it reports that no change was made.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        ''' <summary>
        ''' For later copy and paste operations
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            ' The solution text is the fraction's string form prefixed with "S=".
            Return "S=" & m_fractionAnswer.ToString
        End Function
#End Region

#Region "Appearance options"
        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            m_lineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
            m_lineAnswer.Color = answerLineOptions.MyAnswerLineColor
            m_lineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            ' The line width also enters CalculateInnerHeight as the final addend, so changing it
            ' changes the exercise height after the next CalculateDimensions.
            m_lineAnswer.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

#End Region

        ''' <summary>
        ''' Every component is shifted by the same amount, which keeps the relative layout set by
        ''' SetLocationLeft.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_shape.AdjustLocationLeft(leftAdjustment)
            m_fractionAnswer.AdjustLocationLeft(leftAdjustment)
            m_labelAnswer.Left += leftAdjustment
            m_lineAnswer.X1 += leftAdjustment
            m_lineAnswer.X2 += leftAdjustment
        End Sub

        ''' <summary>
        ''' This mirrors AdjustLocationLeft vertically, and both line ends move together so the line
        ''' stays horizontal.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_shape.AdjustLocationTop(topAdjustment)
            m_fractionAnswer.AdjustLocationTop(topAdjustment)
            m_labelAnswer.Top += topAdjustment
            m_lineAnswer.Y1 += topAdjustment
            m_lineAnswer.Y2 += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies only references, so each component below is replaced by its
            ' own clone, letting the copy be moved or recoloured without affecting the original.
            Dim myClone As PythagoreanTheoremExercise = CType(MemberwiseClone(), PythagoreanTheoremExercise)
            myClone.m_valueSet = CType(m_valueSet.Clone, PythagoreanTheoremValueSet)
            myClone.m_shape = CType(m_shape.Clone, Shape)
            myClone.m_fractionAnswer = CType(m_fractionAnswer.Clone, Components.XFractionLabel)
            myClone.m_labelAnswer = CType(m_labelAnswer.Clone, Components.XLabel)
            myClone.m_lineAnswer = CType(m_lineAnswer.Clone, Components.XLine)
            myClone.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
            Return myClone
        End Function
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_shape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' The answer label and the fraction appear only in the key, while the answer line
            ' depends solely on its visibility option.
            If drawKey Then
                m_labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                m_fractionAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            If m_lineAnswer.Visible Then m_lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub


        Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return Nothing
        End Function

    End Class
End Namespace
