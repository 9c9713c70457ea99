Namespace Geometry
    ''' <summary>
    ''' Dialog for the width and height, in inches, of one rectangle to measure. The exercise reads
    ''' TextBox1 and TextBox2 back after OK.
    ''' </summary>
    Public Class MeasuringRectanglesEditor

        Public Sub New()
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            'set font -- avoids font inheritance bug
            Dim oFont As Font = System.Drawing.SystemFonts.MessageBoxFont
            Me.Font = New Font(oFont.Name, 9, oFont.Style)
        End Sub

    End Class
End Namespace
