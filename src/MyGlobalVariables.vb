''' <summary>
''' Flags set once at start-up. The edition flags say which edition runs; only BasicFacts is set
''' (in MyApplication_Startup), the others stay False. The OpenWith paths hold a document named on
''' the command line, to be opened (or opened and printed) once the main window exists.
''' </summary>
Public Module MyGlobalVariables

    Public BasicFacts As Boolean
    Public Basic As Boolean
    Public Starter As Boolean
    Public Professional As Boolean
#If DEBUG Then
    Public DebugBuild As Boolean = True
#Else
    Public DebugBuild As Boolean
#End If
    Public DoLogging As Boolean
    Public OpenWithFilePath As String = String.Empty
    Public OpenWithFilePathAndPrint As String = String.Empty

End Module
