''' <summary>
''' Lays out and draws a counting exercise: a table built from the value set's count and image, then
''' an equals sign, then a box holding the answer. CreateStructure builds the table and the two
''' keyed labels. RefreshStructureFormat then sets their text, font and color and sizes the box, and
''' CalculateDimensions depends on those sizes, so those three run in that order before
''' SetLocationLeft and SetLocationTop. The Adjust methods shift parts that are already placed
''' without redoing the layout. Both the answer text and the formatted solution come from the value
''' set's count.
''' </summary>
Public Class CountHowManyExercise
    Inherits Items.Exercise

    Private m_Table As New CountHowManyTable
    Private m_ValueSet As New CountHowManyValueSet
    Private m_Labels As New Components.XLabelCollection
    Private m_box As New Components.XRectangle

    ''' <summary>
    ''' Replaces the value set made by the field initializer; the table and labels stay empty until
    ''' CreateStructure runs.
    ''' </summary>
    Sub New(ByVal valueSet As CountHowManyValueSet)
        Me.m_ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        Me.m_Table.Build(Me.m_ValueSet.CountHowManyValue, Me.m_ValueSet.MyImage)
        ' labels
        Me.m_Labels.Clear()
        Dim label As New Components.XLabel
        label.Alignment = StringAlignment.Near
        ' The labels are keyed "equals" and "answer", and formatting, layout, key coloring and
        ' Draw all look them up by these keys.
        Me.m_Labels.Add(label, "equals")
        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        Me.m_Labels.Add(label, "answer")
    End Sub

    Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, imageSize As Integer)
        ' Without a font, a 12-point sans serif is used so the labels and box can still be
        ' measured.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.m_Table.Refresh(imageSize)

        Me.m_Labels("equals").Text = My.Resources.SymbolEquivalent
        Me.m_Labels("equals").Font = font
        Me.m_Labels("equals").Color = color
        Me.m_Labels("equals").CalculateDimensions()

        Me.m_Labels("answer").Text = Me.m_ValueSet.CountHowManyValue()
        Me.m_Labels("answer").Font = font
        Me.m_Labels("answer").Color = keyColor
        Me.m_Labels("answer").CalculateDimensions()

        Me.m_box.Color = color
        ' The 4 extra gives 2 of padding above and below the answer, which SetLocationTop places 2
        ' below the box top; an answer label 20 high gives a box 24 high.
        Me.m_box.Height = Me.m_Labels("answer").Height + 4
        ' The width is measured on "100" rather than the answer, so the box has the same width
        ' whatever the count is.
        Me.m_box.Width = CInt(StringUtilities.GetBufferedStringWidth("100", font)) + 4
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' measurements
        Me.InnerHeight = Me.m_Table.Height
        ' The table sits 4 right of the content's left, and 2 separate it from the sign and the sign
        ' from the box.
        Me.InnerWidth = Me.m_Table.Width + Me.m_Labels("equals").Width + Me.m_box.Width + 8
        ' For example, a table 100 wide, a sign 10 wide and a box 30 wide give InnerWidth 148.
        Me.OuterWidth = Me.InnerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Each later part is placed right of the one before it: the sign 2 after the table, the
        ' box 2 after the sign, and the answer inset 2 inside the box.
        Me.m_Table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
        ' equals sign
        Me.m_Labels("equals").Left = Me.m_Table.Left + Me.m_Table.Width + 2
        ' box
        Me.m_box.Left = Me.m_Labels("equals").Left + Me.m_Labels("equals").Width + 2
        ' key
        Me.m_Labels("answer").Left = Me.m_box.Left + 2
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' The table, box and sign share the exercise's top edge.
        Me.m_Table.SetLocationTop(Me.Top)
        ' box
        Me.m_box.Top = Me.Top
        ' equals sign
        Me.m_Labels("equals").Top = Me.Top
        ' answer
        Me.m_Labels("answer").Top = Me.m_box.Top + 2
    End Sub


    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the color changes; size and position stay as they are.
        Me.m_Labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' used to adjust left margin vs. .... thus only moves objects
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Every part moves by the same amount, so their spacing is kept.
        Me.m_Table.AdjustLocationLeft(leftAdjustment)
        Me.m_box.Left += leftAdjustment
        For Each label In Me.m_Labels
            label.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.m_Table.AdjustLocationTop(topAdjustment)
        Me.m_box.Top += topAdjustment
        For Each label In Me.m_Labels
            label.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.m_ValueSet.CountHowManyValue()
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave the copy sharing these objects, so each one is cloned so
        ' that changes to the copy leave the original alone.
        Dim myClone As CountHowManyExercise = Me.MemberwiseClone
        myClone.m_ValueSet = CType(Me.m_ValueSet.Clone, CountHowManyValueSet)
        myClone.m_Table = CType(Me.m_Table.Clone, CountHowManyTable)
        myClone.m_Labels = CType(Me.m_Labels.Clone, Components.XLabelCollection)
        myClone.m_box = CType(Me.m_box.Clone, Components.XRectangle)
        myClone.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return myClone
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' table
        Me.m_Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' draw box
        Me.m_box.Draw(graphics, offsetLeft, offsetTop, zoom)

        ' draw symbol & key
        For Each label As Components.XLabel In Me.m_Labels
            ' The answer is drawn only with the key, so without it the box shows empty.
            If label.Key = "answer" Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
