''' <summary>
''' Shows the metric measures categories as a checkable tree. Between SuspendLayout and
''' ResumeLayout, the constructor adds one top-level node per category, named, checked and expanded
''' as the category says. Under each it adds one child node per unit with that unit's name and
''' checked state. When the form closes with OK, FormClosing looks for a checked unit under a
''' checked category and stops at the first one. If there is none, it shows a warning and cancels
''' the close, so the form stays open. A checked unit under an unchecked category does not count.
''' Other results skip the check.
''' </summary>
Public Class MetricMeasuresSelector

    Public Sub New(ByVal measures As MyCollections.TCollection(Of MetricMeasuresCategory))
        InitializeComponent()

        Dim defaultFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(defaultFont.Name, 9.0!, defaultFont.Style)

        TreeView1.BackColor = Color.White
        TreeView1.SuspendLayout()
        Dim node As TreeNode
        Dim subnode As TreeNode
        Dim category As MetricMeasuresCategory
        Dim unit As MetricMeasuresUnit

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
            Dim checkedUnitFound As Boolean = False
            Dim parent As TreeNode
            Dim child As TreeNode
            For ix As Integer = 0 To TreeView1.Nodes.Count - 1
                parent = TreeView1.Nodes.Item(ix)
                If (parent.Checked) Then
                    For jx As Integer = 0 To parent.Nodes.Count - 1
                        child = parent.Nodes.Item(jx)
                        If (child.Checked) Then
                            checkedUnitFound = True
                            Exit For
                        End If
                    Next
                End If
                If (checkedUnitFound) Then
                    Exit For
                End If
            Next
            If Not (checkedUnitFound) Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub
End Class
