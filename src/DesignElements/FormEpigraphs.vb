Imports System.IO
Imports System.Xml.XPath

Namespace DesignElements
''' <summary>
''' Lets the user pick an epigraph from the files of the epigraphs folder or write one.
''' TextBoxSelection holds the text: it opens with the current text and is read back after OK.
''' </summary>
Public Class FormEpigraphs

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
    End Sub

    ''' <summary>
    ''' Lists the active epigraphs of every epigraph file (.vqr) in the epigraphs folder. A file
    ''' that cannot be read is skipped.
    ''' </summary>
    Private Sub FormEpigraphs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim folder As String = FileUtilities.AcquireEpigraphsFolder()
        If folder = String.Empty OrElse Not Directory.Exists(folder) Then Return
        For Each filePath As String In Directory.GetFiles(folder, "*.vqr")
            Try
                Dim doc As Xml.XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(filePath)
                If doc Is Nothing Then Continue For
                Dim iterator As XPathNodeIterator = doc.CreateNavigator().SelectDescendants("Epigraph", "http://www.zallalor.com", False)
                While iterator.MoveNext()
                    ' Epigraph.WriteXml writes the properties inside a Properties element.
                    Dim properties As XPathNodeIterator = iterator.Current.SelectChildren("Properties", "http://www.zallalor.com")
                    If Not properties.MoveNext() Then Continue While
                    Dim epigraph As New Epigraph
                    epigraph.ReadXml(properties)
                    If epigraph.Active AndAlso epigraph.Text.Trim <> String.Empty Then ListBoxEpigraphs.Items.Add(epigraph.Text)
                End While
            Catch ex As Xml.XmlException
            Catch ex As IOException
            End Try
        Next
    End Sub

    Private Sub ListBoxEpigraphs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxEpigraphs.SelectedIndexChanged
        If ListBoxEpigraphs.SelectedItem IsNot Nothing Then TextBoxSelection.Text = CStr(ListBoxEpigraphs.SelectedItem)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
