' Builds one worksheet exercise from a Custom1ValueSet: a question and an answer, each shown as a
' rich-text label with an optional picture. The expected call order is CreateStructure, then
' RefreshStructureFormat, then ReCalculateDimensions, then SetLocationLeft and SetLocationTop, and
' finally Draw. RefreshStructureFormat fills the labels and records the picture layout.
' ReCalculateDimensions wraps the text, shrinks the pictures and sizes the exercise. The
' positioning methods then place every item. m_pictureAlignment picks the layout in every step: 0
' stacks text above its picture, 2 stacks the picture above its text, and 1 puts the text and the
' picture side by side. The answer picture is drawn only when the key is shown.
#Region " Imports "

Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Windows
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.FontUtilities
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Items

#End Region

Namespace CustomQuestions

Public Class Custom1Exercise
    Inherits Exercise

    ''' <summary>
    ''' Holds the two labels under the keys "question" and "answer". Every later method looks them
    ''' up by key, so CreateStructure must run first.
    ''' </summary>
    Private m_labels As New XRichLabelCollection
    Private m_questionPicture As New HqPicture
    Private m_answerPicture As New HqPicture
    Private m_valueSet As New Custom1ValueSet
    Private m_answerAlignment As Integer
    ''' <summary>
    ''' Only the values 0, 1 and 2 are handled. With any other value the height stays 0 and the
    ''' positioning methods move only the base exercise.
    ''' </summary>
    Private m_pictureAlignment As Integer
    ''' <summary>
    ''' Gap between items stacked vertically, and between the question row and the answer row in the
    ''' side-by-side layout.
    ''' </summary>
    Private m_verticalItemSpacing As Integer = 10
    ''' <summary>
    ''' Gap between the text column and the picture column in the side-by-side layout. It is also
    ''' subtracted from the space available to pictures.
    ''' </summary>
    Private m_horizontalItemSpacing As Integer = 50
    ''' <summary>
    ''' Set only by ReCalculateDimensions. SetLocationLeft reads it to place pictures to the right
    ''' of the text, so the positions are stale until a recalculation has run.
    ''' </summary>
    Private m_textWidth As Integer

#Region " New "

    ''' <summary>
    ''' Only stores the value set. The labels do not exist until CreateStructure adds them.
    ''' </summary>
    Public Sub New(ByVal valueSet As Custom1ValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

#Region " Creation "

    ''' <summary>
    ''' Adds the question label before the answer label. The For Each loops that position and draw
    ''' the labels walk the collection, so this is also their order.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'QUESTION LABEL
        Dim myLabel As New XRichLabel()
        myLabel.Alignment = StringAlignment.Near
        m_labels.Add(myLabel, "question")

        'ANSWER LABEL
        myLabel = New XRichLabel()
        myLabel.Alignment = StringAlignment.Near
        m_labels.Add(myLabel, "answer")

    End Sub

    ''' <summary>
    ''' Copies the text, RTF, colours and font from the value set into the labels. It also takes the
    ''' value set's pictures as this exercise's pictures.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, _
     ByVal keyColor As Color, ByVal answerAlignment As Integer, ByVal pictureAlignment As Integer)

        ' Falls back to a 12-point sans-serif font when no font is given.
        If myFont Is Nothing Then myFont = GetFullStyleSansSerifFont(12)

        m_pictureAlignment = pictureAlignment
        m_answerAlignment = answerAlignment

        Me.Color = myColor

        'QUESTION LABEL
        m_labels("question").Text = m_valueSet.QuestionText
        m_labels("question").Rtf = m_valueSet.QuestionRtf
        m_labels("question").Color = myColor
        ' Each label gets its own Font built from the caller's name, size and style rather than
        ' the caller's Font instance.
        m_labels("question").Font = New Font(myFont.Name, myFont.Size, myFont.Style)
        m_labels("question").CalculateInitialDimensions()

        'ANSWER LABEL
        m_labels("answer").Text = m_valueSet.AnswerText
        m_labels("answer").Rtf = m_valueSet.AnswerRtf
        ' The answer label is coloured with keyColor here. ApplyKeyColorChange does nothing, so
        ' this is where the key colour is applied.
        m_labels("answer").Color = keyColor
        m_labels("answer").Font = New Font(myFont.Name, myFont.Size, myFont.Style)
        m_labels("answer").CalculateInitialDimensions()

        'Hide the label if there is no text 
        If m_valueSet.AnswerText.Trim = String.Empty Then
            m_labels("answer").Visible = False
        End If

        'PICTURES
        m_questionPicture = m_valueSet.QuestionPicture
        m_answerPicture = m_valueSet.AnswerPicture

    End Sub

    ''' <summary>
    ''' Uses whatever label width and height are current. Before ReCalculateDimensions these are the
    ''' initial dimensions from RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Example with newWidth 600 and a numbering width of 40: the content width is 560. In the
    ''' side-by-side layout, a maxPictureWidth of 300 exceeds 280 - 50 = 230, so pictures are capped
    ''' at 230 and the text column is 280. A maxPictureWidth of 200 fits, so the text column is 560
    ''' - 50 - 200 = 310. Other layouts give both text and pictures the full 560.
    ''' </summary>
    Public Overloads Sub ReCalculateDimensions(ByVal newWidth As Integer, ByVal maxPictureWidth As Integer)

        Dim maxContentWidth As Integer = newWidth - ExerciseNumberingAreaWidth

        Dim maxRenderWidth As Integer
        If m_pictureAlignment = 1 Then
            If maxPictureWidth > (maxContentWidth \ 2) - m_horizontalItemSpacing Then
                maxRenderWidth = (maxContentWidth \ 2) - m_horizontalItemSpacing
                m_textWidth = maxContentWidth \ 2
            Else
                maxRenderWidth = maxPictureWidth
                m_textWidth = maxContentWidth - m_horizontalItemSpacing - maxPictureWidth
            End If
        Else
            maxRenderWidth = maxContentWidth
            m_textWidth = maxContentWidth
        End If

        'Make certain that pictures do not exceed the maximum width
        If m_questionPicture.DisplayWidth > maxRenderWidth Then
            m_questionPicture.SetDisplayDimensionsForWidth(maxRenderWidth)
        End If
        If m_answerPicture.DisplayWidth > maxRenderWidth Then
            m_answerPicture.SetDisplayDimensionsForWidth(maxRenderWidth)
        End If

        ' Both labels are wrapped to the same width before the height is computed, because
        ' CalculateInnerHeightHorizontal reads the wrapped label heights.
        m_labels("question").Width = m_textWidth
        m_labels("answer").Width = m_textWidth
        m_labels("question").CreateRichTextLines(m_textWidth, False, False)
        m_labels("answer").CreateRichTextLines(m_textWidth, True, True)

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' InnerWidth is the question label's width, which equals m_textWidth after a recalculation.
    ''' The picture column is not added, so in the side-by-side layout InnerWidth covers only the
    ''' text column.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        'this option assumes that the textWidth is maximum width of all text items
        'therefore just use the fixed text width.
        Dim labelWidth As Integer = m_labels("question").Width

        Me.InnerWidth = labelWidth
        Me.OuterWidth = labelWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' In stacked layouts, present items are summed and three gaps are always added, however many
    ''' items exist. For example, question text 40, question picture 100 and answer text 20 with no
    ''' answer picture give 160 + 30 = 190. In the side-by-side layout, each row takes the taller of
    ''' its text and picture. For example, question text 60 beside a 120 picture, then answer text
    ''' 20 alone, gives 120 + 10 + 20 = 150.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        Dim questionTextHeightTwoColumn As Integer
        Dim questionPictureHeightTwoColumn As Integer
        Dim answerTextHeightTwoColumn As Integer
        Dim answerPictureHeightTwoColumn As Integer
        Dim questionBlockHeight As Integer
        Dim answerBlockHeight As Integer
        Dim height As Integer

        If m_pictureAlignment = 0 OrElse m_pictureAlignment = 2 Then
            If m_labels("question").Text.Trim <> String.Empty Then height += m_labels("question").Height
            If m_questionPicture.Image IsNot Nothing Then height += m_questionPicture.DisplayHeight
            If m_labels("answer").Text.Trim <> String.Empty Then height += m_labels("answer").Height
            If m_answerPicture.Image IsNot Nothing Then height += m_answerPicture.DisplayHeight
            height += m_verticalItemSpacing * 3
        ElseIf m_pictureAlignment = 1 Then
            If m_labels("question").Text.Trim <> String.Empty Then questionTextHeightTwoColumn = m_labels("question").Height
            If m_questionPicture.Image IsNot Nothing Then questionPictureHeightTwoColumn = m_questionPicture.DisplayHeight
            If m_labels("answer").Text.Trim <> String.Empty Then answerTextHeightTwoColumn = m_labels("answer").Height
            If m_answerPicture.Image IsNot Nothing Then answerPictureHeightTwoColumn = m_answerPicture.DisplayHeight

            If questionTextHeightTwoColumn > questionPictureHeightTwoColumn Then
                questionBlockHeight = questionTextHeightTwoColumn
            Else
                questionBlockHeight = questionPictureHeightTwoColumn
            End If

            If answerTextHeightTwoColumn > answerPictureHeightTwoColumn Then
                answerBlockHeight = answerTextHeightTwoColumn
            Else
                answerBlockHeight = answerPictureHeightTwoColumn
            End If

            height = questionBlockHeight + m_verticalItemSpacing + answerBlockHeight
        End If

        Me.InnerHeight = height

    End Sub

    ''' <summary>
    ''' After a recalculation this equals m_textWidth, because both labels are given the same width.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("answer").Width
    End Function

#End Region

#Region " Positioning "

    ''' <summary>
    ''' All labels start right of the numbering area. In the side-by-side layout, a picture moves
    ''' right by the text width plus the gap. If its row has no text, it takes the text's place
    ''' instead. For example, left 0, numbering 40 and text width 310 put the picture at 400.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim questionLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        Dim answerLeft As Integer = questionLeft

        If m_pictureAlignment = 0 OrElse m_pictureAlignment = 2 Then
            For Each myLabel As XRichLabel In m_labels
                myLabel.SetLocationLeft(questionLeft)
            Next
            m_questionPicture.Left = questionLeft
            m_answerPicture.Left = answerLeft
        ElseIf m_pictureAlignment = 1 Then
            'two column alignment
            For Each myLabel As XRichLabel In m_labels
                myLabel.SetLocationLeft(questionLeft)
            Next
            If m_labels("question").Text.Trim = String.Empty Then
                m_questionPicture.Left = questionLeft
            Else
                m_questionPicture.Left = questionLeft + m_textWidth + m_horizontalItemSpacing
            End If

            If m_labels("answer").Text.Trim = String.Empty Then
                m_answerPicture.Left = answerLeft
            Else
                m_answerPicture.Left = answerLeft + m_textWidth + m_horizontalItemSpacing
            End If
        End If

    End Sub

    ''' <summary>
    ''' A gap is added only after items that are present, so missing text or pictures leave no blank
    ''' space. Layout 2 uses the same sequence as layout 0 but places each picture before its text.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        Dim newTop As Integer = top

        If m_pictureAlignment = 0 Then
            'standard column alignment
            If m_labels("question").Text.Trim <> String.Empty Then
                m_labels("question").SetLocationTop(newTop)
                newTop += m_labels("question").Height + m_verticalItemSpacing
            End If
            If m_questionPicture.Image IsNot Nothing Then
                m_questionPicture.Top = newTop
                newTop += m_questionPicture.DisplayHeight + m_verticalItemSpacing
            End If
            If m_labels("answer").Text.Trim <> String.Empty Then
                m_labels("answer").SetLocationTop(newTop)
                newTop += m_labels("answer").Height + m_verticalItemSpacing
            End If
            If m_answerPicture.Image IsNot Nothing Then
                m_answerPicture.Top = newTop
            End If
        ElseIf m_pictureAlignment = 1 Then
            'two column alignment
            Dim labelHeight As Integer

            ' The row height compares the label height with the picture's display height without
            ' checking whether either item is present. Both row items then share the row's top.
            If m_labels("question").Height > m_questionPicture.DisplayHeight Then
                labelHeight = m_labels("question").Height
            Else
                labelHeight = m_questionPicture.DisplayHeight
            End If
            If m_labels("question").Text.Trim <> String.Empty Then m_labels("question").SetLocationTop(newTop)
            If m_questionPicture.Image IsNot Nothing Then
                m_questionPicture.Top = newTop
            End If

            newTop += labelHeight + m_verticalItemSpacing

            If m_labels("answer").Text.Trim <> String.Empty Then m_labels("answer").SetLocationTop(newTop)
            If m_answerPicture.Image IsNot Nothing Then
                m_answerPicture.Top = newTop
            End If
        ElseIf m_pictureAlignment = 2 Then
            If m_questionPicture.Image IsNot Nothing Then
                m_questionPicture.Top = newTop
                newTop += m_questionPicture.DisplayHeight + m_verticalItemSpacing
            End If
            If m_labels("question").Text.Trim <> String.Empty Then
                m_labels("question").SetLocationTop(newTop)
                newTop += m_labels("question").Height + m_verticalItemSpacing
            End If
            If m_answerPicture.Image IsNot Nothing Then
                m_answerPicture.Top = newTop
                newTop += m_answerPicture.DisplayHeight + m_verticalItemSpacing
            End If
            If m_labels("answer").Text.Trim <> String.Empty Then
                m_labels("answer").SetLocationTop(newTop)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shifts every label and both pictures by the same amount, so the relative layout from
    ''' SetLocationLeft is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        'adjust the location of the labels
        For Each myLabel As XRichLabel In m_labels
            myLabel.AdjustLocationLeft(leftAdjustment)
        Next
        m_questionPicture.Left += leftAdjustment
        m_answerPicture.Left += leftAdjustment

    End Sub

    ''' <summary>
    ''' Shifts every label and both pictures by the same amount, so the relative layout from
    ''' SetLocationTop is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        'adjust the location of the labels
        For Each myLabel As XRichLabel In m_labels
            myLabel.AdjustLocationTop(topAdjustment)
        Next
        m_questionPicture.Top += topAdjustment
        m_answerPicture.Top += topAdjustment

    End Sub

#End Region

#Region " Editing "

    ''' <summary>
    ''' No editor exists for this exercise type, so it shows a message and reports False without
    ''' changing anything.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' The solution is the plain answer text. The RTF version is not used.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.AnswerText
    End Function

#End Region

#Region " Properties "

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)

        m_labels("answer").SetAnswerLineOptions(answerLineOptions)

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        'answer labels change color regardless of showkey in other areas of the application
    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone copies the value fields, such as the alignments, gaps and text width. Each
    ''' reference member is then replaced by the result of its own Clone call, so the copy does not
    ''' hold the original's value set, labels, pictures or numbering label.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedQuestion As Custom1Exercise = CType(Me.MemberwiseClone, Custom1Exercise)
        clonedQuestion.m_valueSet = CType(m_valueSet.Clone(), Custom1ValueSet)
        clonedQuestion.m_labels = CType(Me.m_labels.Clone(), XRichLabelCollection)
        clonedQuestion.m_questionPicture = CType(Me.m_questionPicture.Clone(), HqPicture)
        clonedQuestion.m_answerPicture = CType(Me.m_answerPicture.Clone(), HqPicture)
        clonedQuestion.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return clonedQuestion
    End Function

#End Region

#Region " Drawing "

    ''' <summary>
    ''' Draws the number first, then both labels, which also receive drawKey. The question picture
    ''' is always drawn; the answer picture is drawn only when drawKey is set.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw the labels
        For Each myLabel As XRichLabel In m_labels
            myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        'draw the question picture
        m_questionPicture.Draw(graphics, zoom, offsetLeft, offsetTop)
        If drawKey Then 'draw answer image only if showing key
            m_answerPicture.Draw(graphics, zoom, offsetLeft, offsetTop)
        End If

    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class

End Namespace
