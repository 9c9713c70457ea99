Namespace DesignElements

''' <summary>
''' One clipart picture tracked in ImageElementUtilities.ClipartItems. Nothing reads a member of it
''' yet, so it holds none.
''' </summary>
Public Class ClipartItem
End Class

End Namespace
