Public Class FormSplash

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim DefaultFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the message-box font's family and style but fixes the size at 9 points.
        Me.Font = New Font(DefaultFont.Name, 9, DefaultFont.Style)

    End Sub

    Private Sub FSplash_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Set the ApplicationName label.
        Me.LabelApplicationName.Font = FontUtilities.GetSafeFont("Segoe UI", 22.0F, FontStyle.Regular)
        Me.LabelVersion.Font = FontUtilities.GetSafeFont("Segoe UI", 10.5F, FontStyle.Regular)
        Me.LabelCopyright.Font = FontUtilities.GetSafeFont("Segoe UI", 8.25F, FontStyle.Regular)
        Me.LabelCopyright.ForeColor = Color.Gray

        ' Select Case True runs only the first case whose flag is True, so earlier flags win; with
        ' BasicFacts and Professional both True, the label shows Basic Facts.
        Select Case True
            Case MyGlobalVariables.BasicFacts
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbNewLine & " Basic Facts"
            Case MyGlobalVariables.Professional
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbNewLine & " Professional"
            Case MyGlobalVariables.Basic
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbNewLine & " Basic"
            Case MyGlobalVariables.Starter
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbNewLine & " Starter"
            Case MyGlobalVariables.DebugBuild
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbNewLine & " Debug"
            ' With no flag set, the text falls back to the same Basic Facts suffix as the first
            ' case.
            Case Else
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbNewLine & " Basic Facts"
        End Select

        'Set the version text.
        Me.LabelVersion.Text = [String].Format(System.Globalization.CultureInfo.CurrentCulture, "Version {0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

        'Set the Copyright label.
        Me.LabelCopyright.Text = My.Application.Info.Copyright

    End Sub

End Class
