Namespace Money
''' <summary>
''' The amount editor of Money in Words: the same dialog as TimeConversionEditor (one non-negative
''' number).
''' </summary>
Public Class MoneyInWordsEditor
    Inherits TimeConversionEditor
End Class
End Namespace
