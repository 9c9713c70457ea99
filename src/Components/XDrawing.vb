Namespace Components

    ''' <summary>
    ''' A drawing on the page: Left and Top place it, Width and Height are its size. The lines and
    ''' labels it keeps are relative to its own corner; the graphs, grids and tables that inherit
    ''' it lay them out and draw them.
    ''' </summary>
    Public MustInherit Class XDrawing
        Implements ICloneable

        Protected Lines As New List(Of XLine)
        Protected Labels As New List(Of XLabel)
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' left and top: the offsets the parts take, CInt(offset - Left (Top) * zoom).
        ''' </summary>
        Protected Sub DrawLines(ByVal graphics As Graphics, ByVal left As Integer, ByVal top As Integer, ByVal zoom As Single)
            For Each line As XLine In Lines
                line.Draw(graphics, left, top, zoom)
            Next
        End Sub

        Protected Sub DrawLabels(ByVal graphics As Graphics, ByVal left As Integer, ByVal top As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            For Each label As XLabel In Labels
                label.Draw(graphics, left, top, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End Sub

        ''' <summary>
        ''' The copy has its own lines and labels, so it moves and changes on its own.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim drawing As XDrawing = DirectCast(Me.MemberwiseClone(), XDrawing)
            drawing.Lines = Lines.Select(Function(l) DirectCast(l.Clone(), XLine)).ToList()
            drawing.Labels = Labels.Select(Function(l) DirectCast(l.Clone(), XLabel)).ToList()
            Return drawing
        End Function

    End Class

End Namespace
