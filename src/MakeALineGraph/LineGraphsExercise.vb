' An exercise item that shows a line graph and a companion table side by side, both built from one
' shared value set. CreateStructure fills both parts from ValueSet, and RefreshStructureFormat
' then applies fonts, colours, size and titles. CalculateDimensions and the location methods lay
' the parts out in a row: the numbering area first, then the graph, then the table. Drawing,
' moving and cloning are passed on to the exercise number label, the graph and the table. The
' exercise has no editor, and its XML writer and formatted solution both return Nothing.
Namespace MakeALineGraph
Public Class LineGraphsExercise
    Inherits Items.Exercise

    Dim _graph As New LineGraph
    Dim _table As New LineGraphTable
    ''' <summary>
    ''' Has no default value; the constructor assigns it.
    ''' </summary>
    Dim _valueSet As LineGraphsValueSet

    Public Property Graph() As LineGraph
        Get
            Return Me._graph
        End Get
        Set(ByVal value As LineGraph)
            Me._graph = value
        End Set
    End Property

    Public Property Table() As LineGraphTable
        Get
            Return Me._table
        End Get
        Set(ByVal value As LineGraphTable)
            Me._table = value
        End Set
    End Property

    Public Property ValueSet() As LineGraphsValueSet
        Get
            Return Me._valueSet
        End Get
        Set(ByVal value As LineGraphsValueSet)
            Me._valueSet = value
        End Set
    End Property

    Public Sub New(valueset As LineGraphsValueSet)
        Me.ValueSet = valueset
    End Sub

    ''' <summary>
    ''' The graph and the table each build themselves from the same ValueSet, so a later change to
    ''' ValueSet needs another call here to reach both parts.
    ''' </summary>
    Public Sub CreateStructure()
        Me.Graph.Build(ValueSet)
        Me.Table.Build(ValueSet)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color,
                                        ByVal graphWidth As Integer, ByVal graphHeight As Integer,
                                        ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String,
                                        ByVal graphBackgroundColor As Color, ByVal graphLineColor As Color)
        ' A missing font falls back to a 12-point sans-serif font, so both parts always get a
        ' font.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End If
        Me.Graph.Refresh(font, color, keyColor, graphWidth, graphHeight, graphTitle, yAxisTitle, xAxisTitle, graphBackgroundColor, graphLineColor)
        ' The table gets a fixed width argument of 300, along with the graph's background colour,
        ' line colour and titles.
        Me.Table.Refresh(font, color, 300, graphBackgroundColor, graphTitle, yAxisTitle, xAxisTitle, graphLineColor)
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' For example, a graph width of 400 and a table width of 300 give an inner width of 710
        ' (including the 10 gap). With a numbering area of 30, the outer width is 744; the 4
        ' matches the gap that SetLocationLeft uses.
        Me.InnerWidth = Me.Graph.Width + Me.Table.Width + 10
        Me.OuterWidth = Me.InnerWidth + 4 + Me.ExerciseNumberingAreaWidth
        ' The inner height is the taller of the two parts; when they are equal, the table's height
        ' is used, which has the same value.
        If Me.Graph.Height > Me.Table.Height Then
            Me.InnerHeight = Me.Graph.Height
        Else
            Me.InnerHeight = Me.Table.Height
        End If
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The graph must be placed before the table, because the table's left edge is the graph's
        ' right edge plus the same 10 gap used in CalculateDimensions.
        Me.Graph.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + 4)
        Me.Table.SetLocationLeft(Me.Graph.Left + Me.Graph.Width + 10)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        Me.Graph.SetLocationTop(top)
        ' The table sits one row above the graph's grid; for example, a GridTop of 60 and a
        ' RowHeight of 20 put the table at 40. This needs the graph's top to be set first.
        Me.Table.SetLocationTop(Me.Graph.GridTop - Me.Table.RowHeight)
    End Sub

    ''' <summary>
    ''' Only the graph takes the key colour; the table is left as it is.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Me.Graph.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Function Edit() As Boolean
        ' The result is always False, after the no-editor message has been shown.
        Dim response As Boolean = True

        Utilities.ShowNoEditorMessage()
        response = False

        Return response
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.Graph.AdjustLocationLeft(leftAdjustment)
        Me.Table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.Graph.AdjustLocationTop(topAdjustment)
        Me.Table.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so the number label, graph and table are replaced
        ' with their own clones. ValueSet stays shared with the original.
        Dim exercise As LineGraphsExercise = DirectCast(Me.MemberwiseClone(), LineGraphsExercise)

        exercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), Components.XLabel)
        exercise.Graph = DirectCast(Me.Graph.Clone, LineGraph)
        exercise.Table = DirectCast(Me.Table.Clone, LineGraphTable)
        Return exercise
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
