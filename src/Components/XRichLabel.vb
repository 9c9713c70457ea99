Imports ZallaLor.MathResourceStudio6.Items

Namespace Components

    ''' <summary>
    ''' A paragraph of rich text (Rtf, with Text as its plain form), broken into lines by
    ''' CreateRichTextLines at a given width. The lines stack from Top; Height is their sum.
    ''' </summary>
    Public Class XRichLabel
        Implements ICloneable

        ''' <summary>
        ''' Space between underlined answer lines, room for handwriting.
        ''' </summary>
        Private Const AnswerLineSpacing As Integer = 6

        ''' <summary>
        ''' The wrapped lines, replaced by a new collection on each CreateRichTextLines call. It
        ''' starts empty, so until the text is wrapped, SetLocationLeft, SetLocationTop and Draw
        ''' have no lines to work on.
        ''' </summary>
        Private _lines As New RichTextLineCollection

#Region "Properties"

        Public Property Key As String = String.Empty
        Public Property Text As String = String.Empty
        Public Property Rtf As String = String.Empty
        Public Property Font As Font
        Public Property Color As Color = Color.Black
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property Visible As Boolean = True
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property AnswerLineOptions As Properties.Common.AnswerLineProperties

#End Region

#Region "Methods"

        ''' <summary>
        ''' The size of the plain text on one line, before CreateRichTextLines wraps it.
        ''' </summary>
        Public Sub CalculateInitialDimensions()
            ' One unwrapped line measured with Font. Both values are overwritten once
            ' CreateRichTextLines sets Width to the wrap width and Height to the lines' total.
            Me.Width = CInt(StringUtilities.GetBufferedStringWidth(Me.Text, Me.Font))
            Me.Height = StringUtilities.GetSingleLineStringHeight(Me.Text, Me.Font)
        End Sub

        ''' <summary>
        ''' Wraps the text at width. Answer-key lines show their text only on the key; underlined
        ''' lines get AnswerLineSpacing between them and the answer-line options.
        ''' </summary>
        Public Sub CreateRichTextLines(ByVal width As Integer, ByVal isAnswerKey As Boolean, ByVal hasUnderline As Boolean)
            ' Underlined lines are spread 6 apart to leave room for writing on them; plain text
            ' gets no extra spacing.
            Dim lineSpacing As Integer = If(hasUnderline, AnswerLineSpacing, 0)
            ' Dark gray unless options are set. With options, ApplyAnswerLineOptions below sets
            ' the same color again, along with width, visibility and dash style.
            Dim underlineColor As Color = Color.DarkGray
            If Me.AnswerLineOptions IsNot Nothing Then underlineColor = Me.AnswerLineOptions.MyAnswerLineColor
            _lines = RichTextUtilities.CreateRichTextLines(Me.Rtf, Me.Text, width, isAnswerKey, lineSpacing, Me.Color, hasUnderline, underlineColor, 0)
            ' Has to run after _lines is replaced, because the fresh lines carry none of the
            ' options applied to the old ones.
            Me.ApplyAnswerLineOptions()
            ' Width is the width the text was wrapped to, not the width of the widest line.
            Me.Width = width
            Me.Height = _lines.Height
            ' The new lines have no position yet, so the stored Left and Top are pushed down to
            ' them again.
            Me.SetLocationLeft(Me.Left)
            Me.SetLocationTop(Me.Top)
        End Sub

        ''' <summary>
        ''' Applies the options to the current lines at once. Setting Nothing only stores it: the
        ''' lines keep the underline settings they already have.
        ''' </summary>
        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            Me.AnswerLineOptions = answerLineOptions
            Me.ApplyAnswerLineOptions()
        End Sub

        Private Sub ApplyAnswerLineOptions()
            If Me.AnswerLineOptions Is Nothing Then Exit Sub
            For Each myLine As RichTextLineItem In _lines
                myLine.UnderlineColor = Me.AnswerLineOptions.MyAnswerLineColor
                myLine.UnderlineWidth = Me.AnswerLineOptions.MyAnswerLineWidth
                myLine.UnderlineVisible = Me.AnswerLineOptions.MyAnswerLineVisibility
                myLine.UnderlineDashStyle = Me.AnswerLineOptions.MyAnswerLineDashStyle
            Next
        End Sub

        ''' <summary>
        ''' Every line shares the label's left edge.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            For Each myLine As RichTextLineItem In _lines
                myLine.Left = left
            Next
        End Sub

        ''' <summary>
        ''' Lines stack from top by their own heights: top 100 with heights 20 and 26 puts them at
        ''' 100 and 120.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            Dim lineTop As Integer = top
            For Each myLine As RichTextLineItem In _lines
                myLine.Top = lineTop
                lineTop += myLine.Height
            Next
        End Sub

        ''' <summary>
        ''' Moves the label relative to where it is; the same applies to AdjustLocationTop.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.SetLocationLeft(Me.Left + leftAdjustment)
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.SetLocationTop(Me.Top + topAdjustment)
        End Sub

        ''' <summary>
        ''' A hidden label draws nothing. Otherwise the offsets and zoom go unchanged to each line.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If Not Me.Visible Then Exit Sub
            For Each myLine As RichTextLineItem In _lines
                myLine.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
            Next
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The memberwise copy still shares Font and AnswerLineOptions with this label.
            Dim myClone As XRichLabel = CType(Me.MemberwiseClone(), XRichLabel)
            ' Gives the clone its own collection object, so repositioning the clone does not act
            ' on this label's list.
            myClone._lines = CType(_lines.Clone(), RichTextLineCollection)
            Return myClone
        End Function

#End Region

    End Class

End Namespace
