''' <summary>
''' Base for exercises built from keyed labels and lines, where the label keyed "answer" holds the
''' result. Subclasses fill Labels and Lines; this class reports the answer label's width, styles
''' the answer lines, shifts every part after layout, draws them, and clones them into a
''' caller-supplied instance. The answer label appears only when the key is drawn, and lines only
''' while visible.
''' </summary>
Public MustInherit Class GeneralExercise
    Inherits Items.Exercise

#Region "Members"

    Private _lines As New Components.XLineCollection
    Private _labels As New Components.XLabelCollection

#End Region

#Region "Properties"

#Region "Superclass Properties"

    Public ReadOnly Property Lines() As Components.XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As Components.XLabelCollection
        Get
            Return _labels
        End Get
    End Property

#End Region

#End Region

#Region "Methods"

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' Requires a label keyed "answer" to exist in Labels.
        Return Me.Labels("answer").Width
    End Function

    ''' <summary>
    ''' Styles only lines keyed "answerLine", "answerLine1" or "answerLine2"; any other lines keep
    ''' their settings.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each myLine As Components.XLine In Me.Lines
            Select Case myLine.Key
                Case "answerLine", "answerLine1", "answerLine2"
                    myLine.Visible = answerLineOptions.MyAnswerLineVisibility
                    myLine.Color = answerLineOptions.MyAnswerLineColor
                    myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                    myLine.Width = answerLineOptions.MyAnswerLineWidth
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Shifts all labels and both X endpoints of every line by the same delta, so each part keeps
    ''' its size.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each lbl As Components.XLabel In Me.Labels
            lbl.Left += leftAdjustment
        Next

        For Each myLine As Components.XLine In Me.Lines
            myLine.X1 += leftAdjustment
            myLine.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart: every label top and both Y endpoints of each line move together.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each lbl As Components.XLabel In Me.Labels
            lbl.Top += topAdjustment
        Next

        For Each myLine As Components.XLine In Me.Lines
            myLine.Y1 += topAdjustment
            myLine.Y2 += topAdjustment
        Next
    End Sub

    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'EXERCISE NUMBER (IF DRAW EXERCISE NUMBER IS TRUE)
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'DRAW LABELS 
        For Each lcc As Components.XLabel In Me.Labels
            ' Every label except "answer" is drawn regardless of drawKey.
            If lcc.Key = "answer" Then
                'DRAW ANSWER LABEL DEPENDING ON DRAWKEY
                If drawKey Then lcc.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                lcc.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        'LINES
        For Each myLine As Components.XLine In Me.Lines
            ' Hidden lines are skipped, so the visibility set by SetAnswerLineOptions takes effect
            ' here.
            If myLine.Visible Then myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    ''' <summary>
    ''' Replaces labels, lines and exercise number on the given instance with clones and returns it;
    ''' throws ArgumentNullException when it is Nothing.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As GeneralExercise) As GeneralExercise
        Dim retValExercise As GeneralExercise = clonedExercise
        If retValExercise Is Nothing Then Throw New ArgumentNullException("clonedExercise")
        retValExercise._labels = CType(Me._labels.Clone, Components.XLabelCollection)
        retValExercise._lines = CType(Me._lines.Clone, Components.XLineCollection)
        retValExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
        Return retValExercise
    End Function

#End Region

End Class
