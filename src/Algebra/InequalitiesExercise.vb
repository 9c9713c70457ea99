' Builds and draws one inequality exercise: a rounded box with the question row at the top, an
' empty work area below it, and an answer row under a divider line that shows only when the key is
' drawn. RefreshStructureFormat must run first, because it turns the value set's question and
' answer elements into labels with fonts and colors and fixes the workspace width and fraction
' height that CalculateDimensions sizes the box from. SetLocationLeft and SetLocationTop then
' place each label, centering each row in the workspace and stacking a numerator over its
' denominator. The Adjust methods shift those placed labels, and Draw renders from the stored
' positions.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items

Namespace Algebra

    Public Class InequalitiesExercise
        Inherits Exercise

        ''' <summary>
        ''' Supplies the question elements, the answer elements and the solution text.
        ''' </summary>
        Private m_valueset As InequalitiesValueSet

        ''' <summary>
        ''' Each label's Key holds its element type, and SetLocationLeft fetches the fraction labels
        ''' from these collections by those type strings.
        ''' </summary>
        Private m_inequalityLabels As New XLabelCollection
        Private m_answerLabels As New XLabelCollection

        ''' <summary>
        ''' Applied on both sides of the workspace, so the box is 24 wider than the workspace.
        ''' </summary>
        Private m_borderPaddingHorizontal As Integer = 12
        Private m_borderPaddingVertical As Integer = 2

        Private m_inequalityHeight As Integer
        Private m_inequalityWidth As Integer
        Private m_answerWidth As Integer
        Private m_answerHeight As Integer
        Private m_workspaceHeight As Integer
        Private m_workspaceWidth As Integer

        ''' <summary>
        ''' Each row is two of these high, which leaves room for a numerator stacked over a
        ''' denominator.
        ''' </summary>
        Private m_fractionFontHeight As Single
        Private m_keyColor As Color
        Private m_myColor As Color

        Public Sub New(ByVal valueset As InequalitiesValueSet)
            MyBase.New()

            m_valueset = valueset
        End Sub

        Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color)
            ' With a 12-point font the workspace is 96 wide.
            m_workspaceWidth = myFont.Size * 8
            m_myColor = myColor
            m_keyColor = keyColor

            ' Fraction parts use a font 1.5 points smaller than the base font.
            Dim fractionFont As New System.Drawing.Font(myFont.FontFamily, myFont.Size - 1.5F, myFont.Style)
            m_fractionFontHeight = fractionFont.Height

            Dim variableItalicFont, variableItalicNumeratorFont As Font
            ' Variables are italic only when the font family has an italic face; otherwise they
            ' keep the base style.
            If FontUtilities.FontHasItalic(myFont.Name) Then
                variableItalicFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Italic)
                variableItalicNumeratorFont = New Font(myFont.FontFamily, myFont.Size - 1.5F, FontStyle.Italic)
            Else
                variableItalicFont = New Font(myFont.FontFamily, myFont.Size, myFont.Style)
                variableItalicNumeratorFont = New Font(myFont.FontFamily, myFont.Size - 1.5F, myFont.Style)
            End If


            m_inequalityLabels.Clear()
            Dim lbl As XLabel
            For Each x As InequalityElement In m_valueset.QuestionElements
                lbl = New XLabel
                lbl.Text = x.StringValue
                lbl.Key = x.ElementType
                ' In the question, only the variable numerator and the value denominator get the
                ' smaller fonts, and the numerator is also italic.
                Select Case x.ElementType
                    Case "variable" : lbl.Font = variableItalicFont
                    Case "variableNumerator" : lbl.Font = variableItalicNumeratorFont
                    Case "valueDenominator" : lbl.Font = fractionFont
                    Case Else : lbl.Font = myFont
                End Select
                lbl.Color = myColor
                lbl.DrawInRectangle = True
                lbl.Alignment = StringAlignment.Near
                lbl.CalculateDimensions()
                ' These elements are measured without a rectangle, and their width is cut by 2 to
                ' tighten the spacing to their neighbours.
                If x.RequiresExactWidth Then
                    lbl.DrawInRectangle = False
                    lbl.CalculateExactWidth()
                    lbl.Width -= 2
                End If
                m_inequalityLabels.Add(lbl)
            Next

            m_answerLabels.Clear()
            For Each x As InequalityElement In m_valueset.AnswerElements
                lbl = New XLabel
                lbl.Key = x.ElementType
                lbl.Text = x.StringValue
                ' In the answer, both fraction parts are values in the plain fraction font, and
                ' every answer label is drawn in the key color.
                Select Case x.ElementType
                    Case "variable" : lbl.Font = variableItalicFont
                    Case "valueNumerator", "valueDenominator" : lbl.Font = fractionFont
                    Case Else : lbl.Font = myFont
                End Select
                lbl.Color = keyColor
                lbl.DrawInRectangle = False
                lbl.Alignment = StringAlignment.Near
                lbl.CalculateDimensions()
                m_answerLabels.Add(lbl)
            Next

        End Sub

        Public Overrides Sub CalculateDimensions()


            ' The numerator is skipped because it sits above the denominator and shares its
            ' horizontal slot. For example, widths 20, 10 (numerator) and 30 give a row width of
            ' 50.
            m_inequalityWidth = 0
            For Each x As XLabel In m_inequalityLabels
                If x.Key <> "variableNumerator" Then m_inequalityWidth += x.Width
            Next

            m_answerWidth = 0
            For Each x As XLabel In m_answerLabels
                If x.Key <> "valueNumerator" Then m_answerWidth += x.Width
            Next

            ' Both rows are two fraction lines tall, and the workspace is twice the question row.
            m_inequalityHeight = m_fractionFontHeight * 2
            m_answerHeight = m_fractionFontHeight * 2

            m_workspaceHeight = m_inequalityHeight * 2


            ' InnerWidth is the box alone, and OuterWidth adds the numbering area to its left.
            Me.InnerWidth = m_workspaceWidth + m_borderPaddingHorizontal * 2
            Me.OuterWidth = m_workspaceWidth + m_borderPaddingHorizontal * 2 + ExerciseNumberingAreaWidth
            ' With a fraction height of 16: 32 + 64 + 32 + 2 × 2 = 132.
            Me.InnerHeight = m_inequalityHeight + m_workspaceHeight + m_answerHeight + m_borderPaddingVertical * 2
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Me.InnerLeft = left + ExerciseNumberingAreaWidth
            ' Centers the row in the workspace. With InnerLeft 100, a workspace of 96 and a row
            ' width of 40, the first label starts at 100 + 12 + 48 − 20 = 140.
            Dim lastInequalityX As Integer = Me.InnerLeft + m_borderPaddingHorizontal + m_workspaceWidth \ 2 - m_inequalityWidth \ 2
            Dim foundInequalityNum As Boolean
            ' The numerator takes the current x but does not advance it, so the label after it
            ' starts at the same x.
            For Each x As XLabel In m_inequalityLabels
                x.Left = lastInequalityX
                If x.Key <> "variableNumerator" Then
                    lastInequalityX += x.Width
                Else
                    foundInequalityNum = True
                End If
            Next
            ' The narrower part of the pair is recentered over the wider one, and the wider one
            ' keeps its place. A denominator 30 wide at 140 with a numerator 10 wide puts the
            ' numerator at 140 + 15 − 5 = 150.
            If foundInequalityNum Then
                If m_inequalityLabels("valueDenominator").Width > m_inequalityLabels("variableNumerator").Width Then
                    m_inequalityLabels("variableNumerator").Left = m_inequalityLabels("valueDenominator").Left + m_inequalityLabels("valueDenominator").Width \ 2 - m_inequalityLabels("variableNumerator").Width \ 2
                Else
                    m_inequalityLabels("valueDenominator").Left = m_inequalityLabels("variableNumerator").Left + m_inequalityLabels("variableNumerator").Width \ 2 - m_inequalityLabels("valueDenominator").Width \ 2
                End If
            End If

            ' Same centering and stacking as the question row, with valueNumerator as the stacked
            ' part.
            Dim lastAnswerX As Integer = Me.InnerLeft + m_borderPaddingHorizontal + m_workspaceWidth \ 2 - m_answerWidth \ 2
            Dim foundAnswerNum As Boolean
            For Each x As XLabel In m_answerLabels
                x.Left = lastAnswerX
                If x.Key <> "valueNumerator" Then
                    lastAnswerX += x.Width
                Else
                    foundAnswerNum = True
                End If
            Next
            If foundAnswerNum Then
                If m_answerLabels("valueDenominator").Width > m_answerLabels("valueNumerator").Width Then
                    m_answerLabels("valueNumerator").Left = m_answerLabels("valueDenominator").Left + m_answerLabels("valueDenominator").Width \ 2 - m_answerLabels("valueNumerator").Width \ 2
                Else
                    m_answerLabels("valueDenominator").Left = m_answerLabels("valueNumerator").Left + m_answerLabels("valueNumerator").Width \ 2 - m_answerLabels("valueDenominator").Width \ 2
                End If
            End If

        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            ' The row's middle line is half a fraction height below the top padding. The numerator
            ' is raised by half its own height less 2, the denominator is lowered by half its
            ' height plus 1, and all other labels sit on the line.
            Dim lastTop As Integer = top + m_borderPaddingVertical + CInt(m_fractionFontHeight / 2)
            For Each x As XLabel In m_inequalityLabels
                If x.Key = "variableNumerator" Then
                    x.Top = lastTop - x.Height \ 2 + 2
                ElseIf x.Key = "valueDenominator" Then
                    x.Top = lastTop + x.Height \ 2 + 1
                Else
                    x.Top = lastTop
                End If
            Next
            ' The answer row starts below the question row and the workspace.
            lastTop = top + m_borderPaddingVertical + m_inequalityHeight + m_workspaceHeight + CInt(m_fractionFontHeight / 2)
            For Each x As XLabel In m_answerLabels
                If x.Key = "valueNumerator" Then
                    x.Top = lastTop - x.Height \ 2 + 2
                ElseIf x.Key = "valueDenominator" Then
                    x.Top = lastTop + x.Height \ 2 + 1
                Else
                    x.Top = lastTop
                End If
            Next

        End Sub

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            ' InnerLeft moves together with the labels so that the border drawn from it stays
            ' around them.
            Me.InnerLeft += leftAdjustment
            For Each x As XLabel In m_inequalityLabels
                x.Left += leftAdjustment
            Next
            For Each x As XLabel In m_answerLabels
                x.Left += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            For Each x As XLabel In m_inequalityLabels
                x.Top += topAdjustment
            Next
            For Each x As XLabel In m_answerLabels
                x.Top += topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Only answer labels are recolored. The stored color is also used for the answer's
        ''' fraction bar in Draw.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
            m_keyColor = keyColor
            For Each x As XLabel In m_answerLabels
                x.Color = keyColor
            Next
        End Sub

        Public Overrides Sub Draw(myGraphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
            Me.ExerciseNumber.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' The border spans the inner area from the exercise's top, to the right of the
            ' numbering area.
            Dim drawTop As Integer = Me.Top
            Dim drawBottom As Integer = Me.Top + Me.InnerHeight
            Dim drawLeft As Integer = Me.InnerLeft
            Dim drawRight As Integer = Me.InnerLeft + Me.InnerWidth
            Dim drawWidth As Integer = Me.InnerWidth
            Dim drawHeight As Integer = Me.InnerHeight
            Dim drawTopBorder As Boolean = True
            Dim drawBottomBorder As Boolean = True
            Dim drawLeftBorder As Boolean = True
            Dim drawRightBorder As Boolean = True
            Dim borderPixels As Integer = 1
            Dim borderColor As Color = Color.Black

            Utilities.DrawBorderRounded(myGraphics, drawLeft, drawRight, drawTop, drawBottom, drawHeight, zoom, offsetLeft, offsetTop, drawTopBorder, drawBottomBorder, drawLeftBorder, drawRightBorder, borderPixels, borderColor)

            ' The divider sits just above the answer row and is drawn even when the key is hidden.
            drawTop += m_borderPaddingVertical + m_inequalityHeight + m_workspaceHeight
            Utilities.DrawHorizontalLine(myGraphics, drawLeft, drawRight, drawTop, zoom, offsetLeft, offsetTop, borderPixels, borderColor)

            For Each x As XLabel In m_inequalityLabels
                x.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                ' The fraction bar is drawn along the numerator's bottom edge, 2 pixels in from
                ' its right and bottom, in the question color.
                If x.Key = "variableNumerator" Then
                    Utilities.DrawHorizontalLine(myGraphics, x.Left, x.Left + x.Width - 2, x.Top + x.Height - 2, zoom, offsetLeft, offsetTop, borderPixels, m_myColor)
                End If
            Next

            ' Answer labels and their fraction bar appear only when the key is requested.
            If drawKey Then
                For Each x As XLabel In m_answerLabels
                    x.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    If x.Key = "valueNumerator" Then
                        Utilities.DrawHorizontalLine(myGraphics, x.Left, x.Left + x.Width - 2, x.Top + x.Height - 2, zoom, offsetLeft, offsetTop, borderPixels, m_keyColor)
                    End If
                Next

            End If
        End Sub

        ''' <summary>
        ''' Writes only an empty Exercise element, with none of the value set's data. A Nothing
        ''' writer is returned unchanged.
        ''' </summary>
        Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("Exercise")
                writer.WriteEndElement()
            End If
            Return writer

        End Function

        ''' <summary>
        ''' The solution text comes straight from the value set.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            Return m_valueset.AnswerBankSolution
        End Function

        ''' <summary>
        ''' This exercise has no editor, so it shows a message and always reports False.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares reference fields, so the number, value set and both label
            ' collections are replaced with their own Clone results.
            Dim ie As InequalitiesExercise = MyBase.MemberwiseClone
            ie.ExerciseNumber = Me.ExerciseNumber.Clone
            ie.m_valueset = Me.m_valueset.Clone
            ie.m_inequalityLabels = Me.m_inequalityLabels.Clone
            ie.m_answerLabels = Me.m_answerLabels.Clone
            Return ie
        End Function

    End Class

End Namespace
