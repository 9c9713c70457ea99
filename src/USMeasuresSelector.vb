''' <summary>
''' Shows the US measures categories as a checkable tree. Between SuspendLayout and ResumeLayout,
''' the constructor adds one top-level node per MeasuresCategory with its name, checked state and
''' expansion. Under each it adds one child node per MeasuresUnit with its name and checked state.
''' The form uses the system message box font at 9 points, and the tree uses the same face at 9.75.
''' On closing with OK, FormClosing looks for a checked unit whose category is also checked,
''' stopping at the first one. If there is none, it warns and sets e.Cancel so the form stays open.
''' Other results close without the check.
''' </summary>
Public Class USMeasuresSelector

    Public Sub New(ByVal measures As MyCollections.TCollection(Of MeasuresCategory))
        InitializeComponent()

        Dim defaultFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(defaultFont.Name, 9.0!, defaultFont.Style)
        Me.TreeView1.Font = New Font(defaultFont.Name, 9.75!, defaultFont.Style)
        TreeView1.BackColor = Color.White
        TreeView1.SuspendLayout()
        Dim node As TreeNode
        Dim subnode As TreeNode
        Dim category As MeasuresCategory
        Dim unit As MeasuresUnit

        For Each category In measures
            node = New TreeNode(category.Name)
            node.Checked = category.Checked
            If (category.IsExpanded) Then
                node.Expand()
            End If

            TreeView1.Nodes.Add(node)
            For Each unit In category.Units
                subnode = New TreeNode(unit.Name)
                subnode.Checked = unit.Checked
                node.Nodes.Add(subnode)
            Next
        Next
        TreeView1.ResumeLayout()
        TreeView1.Refresh()
    End Sub

    Private Sub MeasuresSelector_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (DialogResult.OK = DialogResult()) Then
            Dim unitFound As Boolean = False
            Dim parent As TreeNode
            Dim child As TreeNode
            For ix As Integer = 0 To TreeView1.Nodes.Count - 1
                parent = TreeView1.Nodes.Item(ix)
                If (parent.Checked) Then
                    For jx As Integer = 0 To parent.Nodes.Count - 1
                        child = parent.Nodes.Item(jx)
                        If (child.Checked) Then
                            unitFound = True
                            Exit For
                        End If
                    Next
                End If
                If (unitFound) Then
                    Exit For
                End If
            Next
            If Not (unitFound) Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub

End Class
