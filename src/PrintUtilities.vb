''' <summary>Printer checks used before printing.</summary>
Friend Module PrintUtilities

    ''' <summary>True when at least one printer is installed.</summary>
    Friend Function PrinterInstalled() As Boolean
        Try
            Return Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0
        Catch ex As ComponentModel.Win32Exception
            Return False
        End Try
    End Function

    ''' <summary>True when the named printer exists and can be printed to.</summary>
    Friend Function IsValidPrinter(ByVal printerName As String) As Boolean
        If String.IsNullOrEmpty(printerName) Then Return False
        Dim settings As New Drawing.Printing.PrinterSettings
        settings.PrinterName = printerName
        Return settings.IsValid
    End Function

End Module
