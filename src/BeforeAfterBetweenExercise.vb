' Lays out one before/after/between number exercise as a row of centred number labels, with
' underlines marking the answer positions. CreateStructure uses the value set's ActivityType to
' decide which labels are shown values and which are answers. RefreshStructureFormat then fills in
' the label text, fonts, sizes and colours. CalculateDimensions and the two SetLocation methods
' use those label sizes to place the row and its underlines. Edit rewrites the three numbers as
' consecutive integers, and AcquireFormattedSolution returns the answer values for the same
' activity type.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports System.Xml


Public Class BeforeAfterBetweenExercise
    Inherits GeneralExercise

#Region "Properties - Public"
    ''' <summary>
    ''' The constructor stores the caller's value set reference; Clone gives each copy its own
    ''' instance.
    ''' </summary>
    Private _valueSet As New BeforeAfterBetweenValueSet

    Friend Property ValueSet() As BeforeAfterBetweenValueSet
        Get
            Return _valueSet
        End Get
        Set(value As BeforeAfterBetweenValueSet)
            _valueSet = value
        End Set
    End Property

#End Region
#Region "Methods - Public"

    Public Sub New(ByVal valueSet As BeforeAfterBetweenValueSet)
        MyBase.New()

        Me.ValueSet = valueSet

    End Sub
    ''' <summary>
    ''' Rebuilds labels and lines from scratch on each call. The label key gives the role ("value"
    ''' or "answer"), and Tag1 says which of Value1 to Value3 fills the label. With consecutive
    ''' numbers n, n+1 and n+2, as Edit makes them, "before" asks for n in front of n+1, "after"
    ''' asks for n+1 after n, "beforeAfter" asks for both neighbours of n+1, and "between" asks for
    ''' n+1 between n and n+2. Any other ActivityType produces no labels or lines.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Me.Labels.Clear()
        Me.Lines.Clear()

        Select Case ValueSet.ActivityType
            Case "before"
                Me.AddLabel("value1", "answer")
                Me.AddLabel("value2", "value")
                Dim l As New XLine
                Me.Lines.Add(l, "answerLine1")
            Case "after"
                Me.AddLabel("value1", "value")
                Me.AddLabel("value2", "answer")
                Dim l As New XLine
                Me.Lines.Add(l, "answerLine1")
            Case "beforeAfter"
                Me.AddLabel("value1", "answer")
                Me.AddLabel("value2", "value")
                Me.AddLabel("value3", "answer")
                Dim l As New XLine
                Me.Lines.Add(l, "answerLine1")
                ' This second underline is for the value3 answer; SetLocationLeft looks both lines
                ' up by these names.
                l = New XLine
                Me.Lines.Add(l, "answerLine2")
            Case "between"
                Me.AddLabel("value1", "value")
                Me.AddLabel("value2", "answer")
                Me.AddLabel("value3", "value")
                Dim l As New XLine
                Me.Lines.Add(l, "answerLine1")
        End Select

    End Sub
    ''' <summary>
    ''' The label is centred and tagged with the value slot it displays; the key is read back later
    ''' as l.Key to choose its colour.
    ''' </summary>
    Private Sub AddLabel(ByVal tag As String, ByVal key As String)
        Dim l As New XLabel
        l.Alignment = StringAlignment.Center
        l.Tag1 = tag
        Me.Labels.Add(l, key)
    End Sub
    ''' <summary>
    ''' Text is set first, then each label's font and CalculateDimensions, so the sizes reflect the
    ''' new text. The n0 format uses the current culture, so 1234 shows as 1,234 under an English
    ''' culture. Answer labels take keyColor; value labels and all lines take color.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        For Each l As XLabel In Me.Labels
            Select Case l.Tag1

                Case "value1"
                    l.Text = Me.ValueSet.Value1.ToString("n0", Nothing)
                Case "value2"
                    l.Text = Me.ValueSet.Value2.ToString("n0", Nothing)
                Case "value3"
                    l.Text = Me.ValueSet.Value3.ToString("n0", Nothing)
            End Select
        Next

        For Each l As XLabel In Me.Labels
            l.Font = font
            l.CalculateDimensions()

            Select Case l.Key
                Case "value"
                    l.Color = color
                Case "answer"
                    l.Color = keyColor
            End Select
        Next

        For Each l As XLine In Me.Lines
            l.Color = color
        Next
    End Sub
    Public Overrides Sub CalculateDimensions()

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub
    ''' <summary>
    ''' Each label contributes its width plus a 2-unit gap, including after the last label. Widths
    ''' of 30, 12 and 30 give 78, and OuterWidth adds the numbering area to that.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim index As Integer = 0
        Dim extra As Integer = 0

        For index = 0 To Me.Labels.Count - 1
            extra += Me.Labels.Item(index).Width
            extra += 2
        Next

        Me.InnerWidth = extra
        Me.OuterWidth = extra + ExerciseNumberingAreaWidth

    End Sub
    ''' <summary>
    ''' Height comes from the first label only, so this needs CreateStructure to have added at least
    ''' one label.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim extra As Integer = 0

        extra = Me.Labels(0).Height
        Me.InnerHeight = extra

    End Sub
    ''' <summary>
    ''' Labels are placed left to right starting after the numbering area, using the same 2-unit gap
    ''' as the width calculation. For example, left 100 and a first label 30 wide put the second
    ''' label at 132 plus the numbering width. Each answer line then spans exactly its answer label.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim l As XLabel
        Dim extra As Integer = left + ExerciseNumberingAreaWidth

        For Each l In Me.Labels
            l.Left = extra
            extra += l.Width + 2
        Next


        Select Case ValueSet.ActivityType
            Case "before"
                For Each l In Me.Labels
                    If l.Tag1 = "value1" Then
                        Me.Lines("answerLine1").X1 = l.Left
                        Me.Lines("answerLine1").X2 = l.Left + l.Width
                        Exit For
                    End If
                Next
            ' In both of these activity types, value2 is the single answer.
            Case "after", "between"
                For Each l In Me.Labels
                    If l.Tag1 = "value2" Then
                        Me.Lines("answerLine1").X1 = l.Left
                        Me.Lines("answerLine1").X2 = l.Left + l.Width
                        Exit For
                    End If
                Next
            ' There is no Exit For here because two labels must be matched.
            Case "beforeAfter"
                For Each l In Me.Labels
                    If l.Tag1 = "value1" Then
                        Me.Lines("answerLine1").X1 = l.Left
                        Me.Lines("answerLine1").X2 = l.Left + l.Width
                    End If
                    If l.Tag1 = "value3" Then
                        Me.Lines("answerLine2").X1 = l.Left
                        Me.Lines("answerLine2").X2 = l.Left + l.Width
                    End If
                Next
        End Select

    End Sub
    ''' <summary>
    ''' All labels share the exercise's Top. After the loop, l holds the last label, and its bottom
    ''' edge sets the y of every underline, so the lines are horizontal.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim l As XLabel = Nothing

        For Each l In Me.Labels
            l.Top = Me.Top
        Next

        For Each ln As XLine In Me.Lines
            ln.Y1 = l.Top + l.Height
            ln.Y2 = ln.Y1
        Next
    End Sub
    ''' <summary>
    ''' Only answer labels are recoloured; nothing is re-measured.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        For Each l As XLabel In Me.Labels
            If l.Key = "answer" Then
                l.Color = keyColor
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only Value1 is edited, through an implicit conversion of the text to Integer. Value2 and
    ''' Value3 are then rebuilt as Value1 + 1 and Value1 + 2, so 47 gives 48 and 49. Returns True
    ''' only when OK is pressed with non-empty text; ActivityType is left as it was.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim f As New BeforeAfterBetweenEditor

        f.GroupBox1.Text = Me.ExerciseNumber.Text

        f.TextBox1.Text = Me.ValueSet.Value1

        Dim r As DialogResult = f.ShowDialog
        If r = DialogResult.OK Then
            If f.TextBox1.Text <> String.Empty Then
                Me.ValueSet.Value1 = f.TextBox1.Text

                Me.ValueSet.Value2 = Me.ValueSet.Value1 + 1
                Me.ValueSet.Value3 = Me.ValueSet.Value1 + 2

                Return True
            End If
        End If

        Return False

    End Function
    ''' <summary>
    ''' Mirrors the answer labels chosen in CreateStructure. Plain ToString adds no group
    ''' separators, unlike the n0 label text. For beforeAfter the two answers are joined with two
    ''' spaces, as in "47  49".
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Select Case ValueSet.ActivityType
            Case "before"
                Return ValueSet.Value1.ToString
            Case "after", "between"
                Return ValueSet.Value2.ToString
            Case "beforeAfter"
                Return (ValueSet.Value1.ToString + "  " + ValueSet.Value3.ToString)
            Case Else
                Return String.Empty
        End Select

    End Function
    ''' <summary>
    ''' The memberwise copy would share ValueSet, so it is replaced with a clone before the base
    ''' class finishes copying; later edits on either copy then stay apart.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim be As BeforeAfterBetweenExercise = CType(Me.MemberwiseClone, BeforeAfterBetweenExercise)

        be.ValueSet = CType(Me.ValueSet.Clone, BeforeAfterBetweenValueSet)

        be = CType(MyBase.Clone(be), BeforeAfterBetweenExercise)

        Return be

    End Function

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
