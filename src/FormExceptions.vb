''' <summary>
''' Shows an unexpected error to the user: the application and version, the error title and the
''' report (exception type and stack), which can be copied for a problem report.
''' </summary>
Public Class FormExceptions

    Public Property ErrorApp As String
        Get
            Return LabelErrorApp.Text
        End Get
        Set(ByVal value As String)
            LabelErrorApp.Text = value
        End Set
    End Property

    Public Property ErrorTitle As String
        Get
            Return LabelErrorTitle.Text
        End Get
        Set(ByVal value As String)
            LabelErrorTitle.Text = value
        End Set
    End Property

    Public Property ErrorReport As String
        Get
            Return TextBoxErrorReport.Text
        End Get
        Set(ByVal value As String)
            TextBoxErrorReport.Text = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
    End Sub

    Private Sub ButtonCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCopy.Click
        Clipboard.SetText(ErrorApp & Environment.NewLine & ErrorTitle & Environment.NewLine & ErrorReport)
    End Sub

End Class
