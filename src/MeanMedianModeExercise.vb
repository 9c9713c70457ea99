''' <summary>
''' Shows a value set as a worksheet exercise whose only content is a table of computed results. The
''' constructor stores the value set and creates an empty table. CreateStructure fills the table
''' from the value set, so it has to run before CalculateDimensions reads the table's size. Layout,
''' key-color, answer-line and draw calls update the base exercise where needed and then pass the
''' same change to the table, so the exercise number and the table stay aligned. Edit only shows a
''' message, and the solution text and XML output come back empty.
''' </summary>
Public Class MeanMedianModeExercise
    Inherits Items.Exercise

#Region "Fields"
    Private m_valueSet As MeanMedianModeValueSet
    Private m_Table As MeanMedianModeTable
#End Region

#Region "Constructor"
    Public Sub New(ByVal valueSet As MeanMedianModeValueSet)
        m_Table = New MeanMedianModeTable
        m_valueSet = valueSet
    End Sub
#End Region

#Region "Methods"
    Public Overrides Sub CreateStructure()
        ' The table takes its rows from the value set's Elements, which LoadValues or ReadXml must
        ' already have filled.
        m_Table.Build(m_valueSet)
    End Sub
    ''' <summary>
    ''' Called when font or color changes in the structure. Rebuilds the rows and refreshes the cells.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        m_Table.Refresh(font, color, keyColor)
    End Sub
    Public Overrides Sub CalculateDimensions()
        InnerHeight = m_Table.Height
        InnerWidth = m_Table.Width
        ' Only the outer width includes the numbering strip on the left: a table 200 wide with a
        ' 30-wide numbering area gives InnerWidth 200 and OuterWidth 230.
        OuterWidth = m_Table.Width + ExerciseNumberingAreaWidth
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' The exercise has no answer label, so it adds no width for one.
        Return 0
    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts after the numbering area, so the exercise number and the table do not
        ' overlap.
        m_Table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' The table shares the exercise's top edge and is not offset vertically.
        m_Table.SetLocationTop(top)
    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_Table.ApplyKeyColorChange(keyColor)
    End Sub
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        ' Returning False tells the caller nothing was changed.
        Return False
    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_Table.SetAnswerLineVisibility(answerLineOptions.MyAnswerLineVisibility)
    End Sub
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_Table.AdjustLocationLeft(leftAdjustment)
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_Table.AdjustLocationTop(topAdjustment)
    End Sub
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references, so the next three lines give the copy its own
        ' value set, table and number label.
        Dim newExercise As MeanMedianModeExercise = CType(MemberwiseClone(), MeanMedianModeExercise)
        newExercise.m_valueSet = CType(m_valueSet.Clone, MeanMedianModeValueSet)
        newExercise.m_Table = CType(m_Table.Clone, MeanMedianModeTable)
        newExercise.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
        Return newExercise
    End Function
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Draw everything in exercise written area.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Draw the structure.
        m_Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Returns Nothing rather than the writer, so this exercise adds nothing to saved XML.
        Return Nothing
    End Function
#End Region

End Class
