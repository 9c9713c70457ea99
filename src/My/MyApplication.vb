Imports System.IO

Namespace My

    Partial Class MyApplication

        ''' <summary>
        ''' Startup runs before OnCreateMainForm creates FormWorkspace, so a command-line file is
        ''' only recorded here, not opened.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            'Set various application variables
            BasicFacts = True ' always do this
            'Set to "true" to have log files written to the desktop
            DoLogging = False

            'Is app logging turned on?
            If DoLogging Then
                ' CustomLocation only takes effect once Location is Custom. AutoFlush writes each
                ' entry straight away, so the log survives a crash.
                My.Application.Log.DefaultFileLogWriter.CustomLocation = My.Computer.FileSystem.SpecialDirectories.Desktop
                My.Application.Log.DefaultFileLogWriter.Location = Logging.LogFileLocation.Custom
                My.Application.Log.DefaultFileLogWriter.AutoFlush = True
                My.Application.Log.DefaultFileLogWriter.IndentSize = 40
                My.Application.Log.DefaultFileLogWriter.WriteLine(vbCrLf)
                My.Application.Log.WriteEntry(Now.ToLongDateString & "  " & Now.ToLongTimeString, TraceEventType.Information)
                My.Application.Log.WriteEntry("ApplicationStartUp", TraceEventType.Information)
            End If

            'Look at any command line arguments and, if a file is specified, open it (either in print mode or edit mode)
            Dim sBuffer As String = String.Empty
            ' Arguments are joined with single spaces, so a path split at its spaces is rebuilt.
            ' For example, {"/p", "my", "sheet.ro6"} gives " /p my sheet.ro6".
            For Each sArg As String In e.CommandLine
                sBuffer &= " " & sArg
            Next

            If sBuffer.Trim <> String.Empty Then
                ' "/p" must be the first two characters. The path starts at index 3, after one
                ' separator, so "/p my sheet.ro6" yields "my sheet.ro6".
                If sBuffer.Trim.Substring(0, 2) = "/p" Then
                    'File is shared with RIP command "/p path/filename.ro6" and should be opened and printed
                    OpenWithFilePathAndPrint = sBuffer.Trim.Substring(3).Trim
                Else
                    'File is shared/cloud; just open it in edit mode (with an edit cursor); PDF print/RIP/etc not needed.
                    OpenWithFilePath = sBuffer.Trim
                End If
            End If
        End Sub

        ''' <summary>
        ''' With IsSingleInstance, a second launch is routed here, and FormWorkspace already exists,
        ''' so the file is opened directly.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(
            ByVal sender As Object,
            ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            'Scan argument(s) here. This is not run on app startup, but only if the app detects that an instance is 
            'already running and another one needs to start for some reason.

            'Look at any command line arguments; if a file is specified, open it (either in print mode or edit mode)
            Dim sBuffer As String = String.Empty
            For Each sArg As String In e.CommandLine
                sBuffer &= " " & sArg
            Next

            If sBuffer.Trim <> String.Empty Then 'Then something was passed in at the command line
                Dim sFilePath As String = String.Empty

                If sBuffer.Trim.Substring(0, 2) = "/p" Then

                    'File is shared with RIP command "/p path/filename.ro6" and should be opened and printed
                    sFilePath = sBuffer.Trim.Substring(3).Trim
                    ' A path that does not exist is ignored silently.
                    If File.Exists(sFilePath) Then
                        FormWorkspace.OpenDocument(sFilePath)
                        FormWorkspace.PrintQuickDocument()
                    End If

                Else

                    'File is shared with cloud, just open it in edit mode
                    sFilePath = sBuffer.Trim
                    If File.Exists(sFilePath) Then
                        FormWorkspace.OpenDocument(sFilePath)
                    End If

                End If

            End If

        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
        End Sub

        ''' <summary>
        ''' Returning with ExitApplication False keeps the program running after the error has been
        ''' logged.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

            'Return the mouse to the default state
            FormWorkspace.Cursor = Cursors.Default

            'Output unhandled exception info to a file in the app data directory
            Exceptions.Handle(e.Exception)

            'Let the application continue (TRUE would exit)
            e.ExitApplication = False

        End Sub

    End Class

End Namespace
