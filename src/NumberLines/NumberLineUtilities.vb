Imports System.Drawing.Drawing2D

Namespace NumberLines
''' <summary>
''' Drawing helpers shared by the number lines of the activities and the number line design items.
''' </summary>
Public Module NumberLineUtilities

    ''' <summary>
    ''' A filled arrow head for both ends of a number line drawn with a pen of lineWidth * zoom. A
    ''' cap is measured in pen widths, so the head (6 + 2 * lineWidth units long and wide at zoom 1)
    ''' is divided by the pen width; it has the same size in page units on screen and on the
    ''' printer (toPrinter).
    ''' </summary>
    Public Function GetAdjustableArrowHeadCap(ByVal lineWidth As Integer, ByVal toPrinter As Boolean, ByVal zoom As Single) As AdjustableArrowCap
        Dim penWidth As Single = Math.Max(lineWidth * zoom, 0.1F)
        Dim headSize As Single = (6 + 2 * lineWidth) * zoom
        Return New AdjustableArrowCap(headSize / penWidth, headSize / penWidth, True)
    End Function

End Module
End Namespace
