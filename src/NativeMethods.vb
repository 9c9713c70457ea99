Imports System.Runtime.InteropServices

''' <summary>
''' Windows API calls the program makes directly.
''' </summary>
Friend NotInheritable Class NativeMethods

    Private Sub New()
    End Sub

    ''' <summary>Enables or disables mouse and keyboard input to the window.</summary>
    <DllImport("user32.dll")>
    Friend Shared Function EnableWindow(ByVal hWnd As IntPtr, <MarshalAs(UnmanagedType.Bool)> ByVal bEnable As Boolean) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

End Class
