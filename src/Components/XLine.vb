Imports System.Drawing.Drawing2D

Namespace Components

    ''' <summary>
    ''' A straight line from (X1, Y1) to (X2, Y2) in page units. With Style "division" it is the
    ''' long-division bracket: the bar from X1 to X2 at Y1 and an arm curving down from X1,
    ''' ArmHeight long and bulging ArmDepth to the right.
    ''' </summary>
    Public Class XLine
        Implements ICloneable, IDisposable

#Region "Properties"

        ''' <summary>
        ''' The name the line is found by in an XLineCollection.
        ''' </summary>
        Public Property Key As String = String.Empty
        Public Property X1 As Integer
        Public Property Y1 As Integer
        Public Property X2 As Integer
        Public Property Y2 As Integer
        Public Property Color As Color = Color.Black
        ''' <summary>
        ''' The pen width (line thickness) in page units.
        ''' </summary>
        Public Property Width As Integer = 1
        Public Property DashStyle As DashStyle = DashStyle.Solid
        Public Property Visible As Boolean = True
        Public Property Active As Boolean = True
        Public Property Style As String = String.Empty
        Public Property ArmHeight As Integer
        Public Property ArmDepth As Integer
        Public Property Tag1 As Integer
        Public Property Tag2 As Integer

#End Region

#Region "Methods"

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.X1 += leftAdjustment
            Me.X2 += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Y1 += topAdjustment
            Me.Y2 += topAdjustment
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            Using myPen As New Pen(Me.Color, Me.Width * zoom)
                myPen.DashStyle = Me.DashStyle
                Dim x1 As Single = Me.X1 * zoom - offsetLeft
                Dim y1 As Single = Me.Y1 * zoom - offsetTop
                If Me.Style = "division" Then
                    graphics.DrawLine(myPen, x1, y1, Me.X2 * zoom - offsetLeft, y1)
                    Dim armHeight As Single = Me.ArmHeight * zoom
                    Dim armDepth As Single = Me.ArmDepth * zoom
                    graphics.DrawBezier(myPen, x1, y1, x1 + armDepth, y1 + armHeight / 3, x1 + armDepth, y1 + armHeight * 2 / 3, x1, y1 + armHeight)
                Else
                    graphics.DrawLine(myPen, x1, y1, Me.X2 * zoom - offsetLeft, Me.Y2 * zoom - offsetTop)
                End If
            End Using
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

#End Region

    End Class

End Namespace
