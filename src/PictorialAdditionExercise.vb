''' <summary>
''' Lays out and draws a pictorial addition exercise on one line: a picture table for the first
''' value, a plus sign, a picture table for the second value, an equals sign and an answer box.
''' CreateStructure builds both tables from the value set and creates the labels keyed "operand",
''' "equals" and "answer", so it must run before RefreshStructureFormat, which sizes the tables and
''' fills and measures the labels. CalculateDimensions reads those sizes, and the SetLocation
''' methods place each piece left to right in the same order. Every method that looks up a label by
''' key relies on CreateStructure having run.
''' </summary>
Public Class PictorialAdditionExercise
    Inherits Items.Exercise

    Dim m_Table1 As New PictorialAdditionTable
    Dim m_Table2 As New PictorialAdditionTable
    Dim m_ValueSet As New PictorialAdditionValueSet
    Dim m_Labels As New Components.XLabelCollection
    ''' <summary>
    ''' Outline of the answer area; the answer label is placed 2 units inside it.
    ''' </summary>
    Dim m_box As New Components.XRectangle

    Public Sub New(valueSet As PictorialAdditionValueSet)
        m_ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' Both tables are rebuilt from the value set's two numbers and its single image, so both
    ''' operands show the same picture.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_Table1.Build(m_ValueSet.Value1, m_ValueSet.MyImage)
        m_Table2.Build(m_ValueSet.Value2, m_ValueSet.MyImage)

        ' Clearing first means a repeated call leaves one label per key instead of adding a second
        ' set.
        m_Labels.Clear()
        Dim lbl1 As New Components.XLabel
        lbl1.Alignment = StringAlignment.Center
        m_Labels.Add(lbl1, "operand")
        lbl1 = New Components.XLabel
        lbl1.Alignment = StringAlignment.Center
        m_Labels.Add(lbl1, "equals")
        lbl1 = New Components.XLabel
        ' The answer label is near-aligned, while the two symbols are centered.
        lbl1.Alignment = StringAlignment.Near
        m_Labels.Add(lbl1, "answer")
    End Sub

    ''' <summary>
    ''' A missing font falls back to a 12-point sans-serif font. The symbols use the normal color
    ''' and the answer uses the key color. Each label's CalculateDimensions follows its text and
    ''' font assignment because the Width and Height it produces feed CalculateDimensions and
    ''' SetLocationLeft.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, imageSize As Integer)
        If font Is Nothing Then
            font = GetFullStyleSansSerifFont(12)
        End If

        m_Table1.Refresh(imageSize)
        m_Table2.Refresh(imageSize)

        m_Labels("operand").Text = My.Resources.SymbolAddition
        m_Labels("operand").Font = font
        m_Labels("operand").Color = color
        m_Labels("operand").CalculateDimensions()

        m_Labels("equals").Text = My.Resources.SymbolEquivalent
        m_Labels("equals").Font = font
        m_Labels("equals").Color = color
        m_Labels("equals").CalculateDimensions()

        m_Labels("answer").Text = m_ValueSet.Solution
        m_Labels("answer").Font = font
        m_Labels("answer").Color = keyColor
        m_Labels("answer").CalculateDimensions()

        m_box.Color = color
        ' The box is 4 units taller than the answer text. Its width comes from measuring the text
        ' "100" in the same font, so it does not depend on the actual solution: if "100" measures
        ' 20, the box is 24 wide.
        m_box.Height = m_Labels("answer").Height + 4
        m_box.Width = Convert.ToInt32(GetBufferedStringWidth("100", font)) + 4
    End Sub

    ''' <summary>
    ''' Height is the taller of the two tables; the labels and box are not compared. Width adds the
    ''' five pieces and four 4-unit gaps: tables 60 and 40, symbols 10 each and box 24 give
    ''' 60+4+10+4+40+4+10+4+24 = 160. The outer width then adds the numbering area.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If m_Table1.Height > m_Table2.Height Then
            InnerHeight = m_Table1.Height
        Else
            InnerHeight = m_Table2.Height
        End If
        InnerWidth = m_Table1.Width + 4 + m_Labels("operand").Width + 4 + m_Table2.Width + 4 _
            + m_Labels("equals").Width + 4 + m_box.Width
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Each piece's Left is computed from the previous piece's Left and Width, so these lines must
    ''' stay in this order. Table1 ends up 4 units beyond the value passed to it, because the table
    ''' adds its own padding.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        m_Table1.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        m_Labels("operand").Left = m_Table1.Left + m_Table1.Width + 4
        m_Table2.SetLocationLeft(m_Labels("operand").Left + m_Labels("operand").Width + 4)
        m_Labels("equals").Left = m_Table2.Left + m_Table2.Width + 4
        m_box.Left = m_Labels("equals").Left + m_Labels("equals").Width + 4
        ' The 2-unit offset is half of the 4 units added to the box's width and height.
        m_Labels("answer").Left = m_box.Left + 2
    End Sub

    ''' <summary>
    ''' The tables, box and symbols all share the exercise's Top once the base class has set it;
    ''' only the answer label sits 2 units lower, inside the box.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        m_Table1.SetLocationTop(Me.Top)
        m_Table2.SetLocationTop(Me.Top)
        m_box.Top = Me.Top
        m_Labels("operand").Top = Me.Top
        m_Labels("equals").Top = Me.Top
        m_Labels("answer").Top = m_box.Top + 2
    End Sub

    ''' <summary>
    ''' Only the answer label uses the key color, so it is the only part that changes.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_Labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' Every child moves by the same amount, so the spacing set by SetLocationLeft is kept without
    ''' recomputing the layout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_Table1.AdjustLocationLeft(leftAdjustment)
        m_Table2.AdjustLocationLeft(leftAdjustment)
        m_box.Left += leftAdjustment
        For Each Lbl As Components.XLabel In m_Labels
            Lbl.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_Table1.AdjustLocationTop(topAdjustment)
        m_Table2.AdjustLocationTop(topAdjustment)
        m_box.Top += topAdjustment
        For Each Lbl As Components.XLabel In m_Labels
            Lbl.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_ValueSet.AcquireFormattedSolution()
    End Function

    ''' <summary>
    ''' MemberwiseClone copies references only, so each owned part is cloned separately; the copy
    ''' can then be moved or reformatted without changing the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim miNew As PictorialAdditionExercise = MemberwiseClone()
        miNew.m_ValueSet = m_ValueSet.Clone
        miNew.m_Table1 = m_Table1.Clone
        miNew.m_Table2 = m_Table2.Clone
        miNew.m_Labels = m_Labels.Clone
        miNew.m_box = m_box.Clone
        miNew.ExerciseNumber = ExerciseNumber.Clone
        Return miNew
    End Function

    ''' <summary>
    ''' Parts are drawn in order: number, tables, box, then labels, so the labels paint over the
    ''' box. The answer label is skipped unless drawKey is set, which leaves the box empty.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_Table1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_Table2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_box.Draw(graphics, offsetLeft, offsetTop, zoom)
        For Each Lbl As Components.XLabel In m_Labels
            If Lbl.Key = "answer" Then
                If drawKey Then
                    Lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                Lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
