' Lays out and draws a worksheet exercise: a rectangle with fraction labels for its width below it
' and its height to its right, plus optional perimeter and area answers stacked at its centre. The
' value set holds the dimensions, the solution fractions and the Perimeter and Area flags, and
' UpdateFraction copies its solutions into the four fraction labels. A layout pass calls
' RefreshStructureFormat first, then CalculateDimensions, then SetLocationLeft and SetLocationTop,
' because each step reads sizes set by the one before. Edit rebuilds the value set from a dialog,
' and Draw shows the answers only when the key is requested.
Imports ZallaLor.MathResourceStudio6.Components

Namespace Geometry
    Public Class MeasuringRectanglesExercise
        Inherits Items.Exercise

        ''' <summary>
        ''' Replaced by the constructor argument and deep-copied in Clone, so each exercise owns its
        ''' own value set.
        ''' </summary>
        Private mValueSet As New MeasuringRectanglesValueSet
        Private mFractionWidth As New XFractionLabel
        Private mFractionHeight As New XFractionLabel
        Private mFractionPerimeter As New XFractionLabel
        Private mFractionArea As New XFractionLabel
        Private mRectangle As New XRectangle

        Private mLabelPerimeter As New XLabel
        Private mLabelArea As New XLabel

        Public Sub New()
        End Sub

        Public Sub New(ByVal valueSet As MeasuringRectanglesValueSet)
            mValueSet = valueSet
            UpdateFraction()
        End Sub

        ''' <summary>
        ''' Copies the numerator, denominator and cardinal number of each of the four solutions into
        ''' its label; it must run after the value set recalculates, or the labels keep stale
        ''' values.
        ''' </summary>
        Private Sub UpdateFraction()
            mFractionWidth.SetValues(mValueSet.SolutionWidth.Numerator, mValueSet.SolutionWidth.Denominator,
                mValueSet.SolutionWidth.CardinalNumber)
            mFractionHeight.SetValues(mValueSet.SolutionHeight.Numerator, mValueSet.SolutionHeight.Denominator,
                mValueSet.SolutionHeight.CardinalNumber)
            mFractionPerimeter.SetValues(mValueSet.SolutionPerimeter.Numerator, mValueSet.SolutionPerimeter.Denominator,
                mValueSet.SolutionPerimeter.CardinalNumber)
            mFractionArea.SetValues(mValueSet.SolutionArea.Numerator, mValueSet.SolutionArea.Denominator,
                mValueSet.SolutionArea.CardinalNumber)
        End Sub

        ''' <summary>
        ''' Only sets alignment; text, font and colour are assigned in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            mLabelPerimeter.Alignment = StringAlignment.Center
            mLabelArea.Alignment = StringAlignment.Center
        End Sub

        ''' <summary>
        ''' The rectangle size is copied from the value set here, so the later measuring and
        ''' positioning steps, which read mRectangle.Width and Height, depend on this running first.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, keyColor As Color)
            mRectangle.Width = mValueSet.Width
            mRectangle.Height = mValueSet.Height

            mFractionWidth.Update(font, reducedFont, keyColor, keyColor)
            mFractionHeight.Update(font, reducedFont, keyColor, keyColor)
            mFractionPerimeter.Update(font, reducedFont, keyColor, keyColor)
            mFractionArea.Update(font, reducedFont, keyColor, keyColor)

            mLabelPerimeter.Text = My.Resources.LabelPerimeter
            mLabelPerimeter.Font = font
            mLabelPerimeter.Color = keyColor

            mLabelArea.Text = My.Resources.LabelArea
            mLabelArea.Font = font
            mLabelArea.Color = keyColor
        End Sub

        ''' <summary>
        ''' Children are measured before the totals because CalculateInnerWidth and
        ''' CalculateInnerHeight read their Width and Height.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            mFractionWidth.CalculateDimensions()
            mFractionHeight.CalculateDimensions()
            mFractionPerimeter.CalculateDimensions()
            mFractionArea.CalculateDimensions()

            mLabelPerimeter.CalculateDimensions()
            mLabelArea.CalculateDimensions()

            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub

        ''' <summary>
        ''' Inner width is the rectangle plus the height fraction on its right; for example a
        ''' rectangle of 120 and a fraction of 30 give 150, and the outer width adds the numbering
        ''' area.
        ''' </summary>
        Private Sub CalculateInnerWidth()
            Dim myInnerWidth As Integer = mRectangle.Width

            myInnerWidth += mFractionHeight.Width

            InnerWidth = myInnerWidth
            OuterWidth = myInnerWidth + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Inner height is the rectangle plus the width fraction beneath it; the perimeter and area
        ''' rows sit inside the rectangle, so they add nothing.
        ''' </summary>
        Private Sub CalculateInnerHeight()
            InnerHeight = (mRectangle.Height + mFractionWidth.Height)
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            ' The numbering area occupies the left edge, so content starts after it.
            Dim innerLeft As Integer = left + ExerciseNumberingAreaWidth

            mRectangle.Left = innerLeft
            mFractionHeight.SetHorizontalLeft(innerLeft + mRectangle.Width)

            ' Centres the width fraction under the rectangle: innerLeft 40, width 120 and fraction
            ' 20 give 40 + 60 - 10 = 90.
            mFractionWidth.SetHorizontalLeft(innerLeft + (mRectangle.Width \ 2) - (mFractionWidth.Width \ 2))

            ' The extra 1 is the gap between label and fraction, matching the offsets used below.
            Dim widthPerimeterResultString As Integer = mFractionPerimeter.Width + mLabelPerimeter.ExactWidth + 1
            Dim widthAreaResultString As Integer = mFractionArea.Width + mLabelArea.ExactWidth + 1

            Dim resultLabelLeft As Integer

            ' Both rows share one left edge, centred on the wider row; with a perimeter row of 50
            ' and an area row of 40, left = innerLeft + 60 - 25, so each label starts at the same
            ' x and its fraction follows the label width.
            If widthPerimeterResultString > widthAreaResultString Then
                resultLabelLeft = innerLeft + (mRectangle.Width \ 2) - (widthPerimeterResultString \ 2)
            Else
                resultLabelLeft = innerLeft + (mRectangle.Width \ 2) - (widthAreaResultString \ 2)
            End If

            mLabelPerimeter.Left = resultLabelLeft
            mFractionPerimeter.SetHorizontalLeft(resultLabelLeft + mLabelPerimeter.ExactWidth + 1)
            mLabelArea.Left = resultLabelLeft
            mFractionArea.SetHorizontalLeft(resultLabelLeft + mLabelArea.ExactWidth + 1)

        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)

            mRectangle.Top = top
            ' Vertically centres the height fraction on the rectangle's right edge, while the
            ' width fraction starts at its bottom edge.
            mFractionHeight.SetLocationTop(mRectangle.Top + (mRectangle.Height \ 2) - (mFractionHeight.Height \ 2))
            mFractionWidth.SetLocationTop(mRectangle.Top + mRectangle.Height)

            ' The perimeter fraction ends at mid-height and the area fraction starts there, so the
            ' two rows stack around the rectangle's centre.
            mFractionPerimeter.SetLocationTop(mRectangle.Top + (mRectangle.Height \ 2) - mFractionPerimeter.Height)
            mFractionArea.SetLocationTop(mRectangle.Top + (mRectangle.Height \ 2))

            ' Labels take the top of the fraction's cardinal number, so the text lines up with the
            ' whole-number part.
            mLabelPerimeter.Top = mFractionPerimeter.CardinalNumber.Top
            mLabelArea.Top = mFractionArea.CardinalNumber.Top
        End Sub

        ''' <summary>
        ''' Recolours the labels without re-measuring or repositioning them.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            mFractionHeight.SetColor(keyColor)
            mFractionWidth.SetColor(keyColor)
            mFractionPerimeter.SetColor(keyColor)
            mFractionArea.SetColor(keyColor)

            mLabelPerimeter.Color = keyColor
            mLabelArea.Color = keyColor
        End Sub

        ''' <summary>
        ''' Returns True only when the dialog is confirmed and the width box is not empty; sizes and
        ''' positions are not recomputed here.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New MeasuringRectanglesEditor()

            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.TextBox1.Text = mValueSet.BaseWidth
            editor.TextBox2.Text = mValueSet.BaseHeight

            Dim result As DialogResult = editor.ShowDialog()

            If (result = DialogResult.OK) Then
                If Not editor.TextBox1.Text = String.Empty Then
                    mValueSet.BaseWidth = editor.TextBox1.Text
                    mValueSet.BaseHeight = editor.TextBox2.Text

                    ' Dimensions must be set before perimeter and area are calculated, and
                    ' UpdateFraction then copies the new solutions into the labels.
                    mValueSet.SetDimensions()
                    mValueSet.CalculatePerimeterArea()

                    UpdateFraction()
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
            End Using
        End Function

        ''' <summary>
        ''' Produces "W=… H=…", appending P and A only when their flags are set, the same choice
        ''' Draw makes for the answer rows.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            Dim result As String = String.Empty

            result = "W=" & mValueSet.SolutionWidth.ToString() & " H=" & mValueSet.SolutionHeight.ToString()
            If mValueSet.Perimeter Then
                result &= " P=" & mValueSet.SolutionPerimeter.ToString()
            End If
            If mValueSet.Area Then
                result &= " A=" & mValueSet.SolutionArea.ToString()
            End If

            Return result
        End Function

        ''' <summary>
        ''' Every positioned child moves by the same amount, so relative placement is kept without
        ''' another layout pass.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            mFractionHeight.AdjustLocationLeft(leftAdjustment)
            mFractionWidth.AdjustLocationLeft(leftAdjustment)
            mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
            mFractionArea.AdjustLocationLeft(leftAdjustment)
            mLabelPerimeter.Left += leftAdjustment
            mLabelArea.Left += leftAdjustment
            mRectangle.Left += leftAdjustment
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, shifting each child by the same delta.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            mFractionHeight.AdjustLocationTop(topAdjustment)
            mFractionWidth.AdjustLocationTop(topAdjustment)
            mFractionPerimeter.AdjustLocationTop(topAdjustment)
            mFractionArea.AdjustLocationTop(topAdjustment)
            mLabelPerimeter.Top += topAdjustment
            mLabelArea.Top += topAdjustment
            mRectangle.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' MemberwiseClone shares references, so each child is cloned in turn; otherwise moving or
        ''' editing the copy would also change the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim exercise As MeasuringRectanglesExercise = DirectCast(MemberwiseClone(), MeasuringRectanglesExercise)
            exercise.mValueSet = DirectCast(mValueSet.Clone(), MeasuringRectanglesValueSet)
            exercise.mRectangle = DirectCast(mRectangle.Clone(), XRectangle)
            exercise.mFractionWidth = DirectCast(mFractionWidth.Clone(), XFractionLabel)
            exercise.mFractionHeight = DirectCast(mFractionHeight.Clone(), XFractionLabel)
            exercise.mFractionPerimeter = DirectCast(mFractionPerimeter.Clone(), XFractionLabel)
            exercise.mFractionArea = DirectCast(mFractionArea.Clone(), XFractionLabel)
            exercise.mLabelPerimeter = DirectCast(mLabelPerimeter.Clone(), XLabel)
            exercise.mLabelArea = DirectCast(mLabelArea.Clone(), XLabel)
            exercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
            Return exercise
        End Function

        ''' <summary>
        ''' Fractions and labels appear only when drawing the key, so the plain sheet shows an
        ''' unlabelled rectangle; the rectangle is always drawn.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            If drawKey Then
                mFractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                mFractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

                If mValueSet.Perimeter Then
                    mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
                If mValueSet.Area Then
                    mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If

            mRectangle.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return Nothing
        End Function
    End Class
End Namespace
