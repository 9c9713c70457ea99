Imports System.ComponentModel
Imports System.Globalization
Imports DevComponents.DotNetBar

Public Class FormAbout


    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        '// Make all fonts here current OS font
        Dim fnt As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Only the system font's name and style are kept, so the size stays 9 whatever the system
        ' size is.
        Me.Font = New Font(fnt.Name, 9, fnt.Style)


    End Sub

    Private Sub FormAbout_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        LabelApplicationName.Font = FontUtilities.GetSafeFont("Segoe UI", 22, FontStyle.Regular)
        LabelVersion.Font = FontUtilities.GetSafeFont("Segoe UI", 10.5, FontStyle.Regular)
        LabelCopyright.Font = FontUtilities.GetSafeFont("Segoe UI", 8.25, FontStyle.Regular)
        LabelCopyright.ForeColor = Color.Gray

        ' Set the title of the form.
        Select Case True
            ' Select Case True takes the first flag that is True in this order, so Basic Facts
            ' wins when several are set, and no flag set also gives Basic Facts.
            Case MyGlobalVariables.BasicFacts
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Facts"
            Case MyGlobalVariables.Professional
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Professional"
            Case MyGlobalVariables.Basic
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic"
            Case MyGlobalVariables.Starter
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Starter"
            Case Else
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Facts"
        End Select

        ' Set the version information.
        LabelVersion.Text = String.Format(CultureInfo.CurrentCulture, "Version {0}.{1}.{2}.{3}", New Object() {My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision})

        ' Set copyright information.
        LabelCopyright.Text = My.Application.Info.Copyright



    End Sub

    Private Sub GenerateGUID()

    End Sub

End Class
