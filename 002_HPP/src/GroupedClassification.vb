''' <summary>
''' Lets the user drag land-class entries from a list box onto named groups under one root tree
''' node, and rename or delete those groups. An entry leaves the list when it is dropped on a group.
''' It goes back into the list when its node, or its group, is deleted, placed in ascending order of
''' the integer before its first colon. A node's role is set by its Tag string: "Group" nodes accept
''' drops and renames, "LandClass" nodes are leaves, and double-clicking the node named "RootNode"
''' creates a new group.
''' </summary>
Public Class GroupedClassification
    ''' <summary>
    ''' Counter for default group names; it only grows, so a number is not reused within the form's
    ''' lifetime even after its group is deleted.
    ''' </summary>
    Private _groupId As Integer = 0

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        trvHabitatGroups.TreeViewNodeSorter = New SorterUtil.HabitatGroupNodeSorter()
        ' Sorting is switched on so nodes are placed by the custom sorter; a renamed group is
        ' re-sorted explicitly in AfterLabelEdit.
        trvHabitatGroups.Sorted = True
    End Sub

    Private Sub trvHabitatGroups_BeforeLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles trvHabitatGroups.BeforeLabelEdit
        ' Untagged nodes stay editable; any node tagged other than "Group", such as a "LandClass"
        ' leaf, is blocked.
        If Not e.Node.Tag Is Nothing AndAlso e.Node.Tag.ToString <> "Group" Then
            e.CancelEdit = True
        End If
    End Sub

    Private Sub trvHabitatGroups_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvHabitatGroups.DoubleClick
        If Not trvHabitatGroups.SelectedNode Is Nothing Then
            If trvHabitatGroups.SelectedNode.Name = "RootNode" Then
                Dim rootNode As TreeNode = trvHabitatGroups.Nodes("RootNode")
                Dim newGroupNode As New TreeNode()
                newGroupNode.Tag = "Group"

                'get a new node label
                Dim groupText As String
                ' Example: with _groupId at 0 and "New Habitat Class" already present, the first
                ' pass tries that name and finds it taken, and the second pass settles on "New
                ' Habitat Class 2".
                Do 'loop until we find a group name that's not used yet
                    _groupId += 1
                    If _groupId = 1 Then
                        groupText = "New Habitat Class"
                    Else
                        groupText = "New Habitat Class " & _groupId
                    End If
                    ' Only the root's direct children are checked, which is where groups live.
                    If findNodeByText(rootNode, groupText) Is Nothing Then
                        newGroupNode.Text = groupText
                        Exit Do
                    End If
                Loop

                rootNode.Nodes.Add(newGroupNode)
                trvHabitatGroups.ExpandAll()

                newGroupNode.BeginEdit() 'put it in edit mode so user gives it a unique name
            End If
        End If
    End Sub

    ''' <summary>
    ''' Given a defined group node (parent) and user defined node text, finds the tree node with the specified text
    ''' </summary>
    Friend Function findNodeByText(ByVal parentNode As TreeNode, ByVal nodeText As String) As TreeNode
        ' Linear scan of direct children only, not grandchildren; returns the first node whose
        ' text matches, or Nothing.
        For i As Integer = 0 To parentNode.Nodes.Count - 1
            If nodeText = parentNode.Nodes(i).Text Then
                Return parentNode.Nodes(i)
            End If
        Next
        Return Nothing
    End Function

    Private Sub trvHabitatGroups_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles trvHabitatGroups.AfterLabelEdit
        ' Label is Nothing when the user cancels the edit, so an unchanged node is left alone.
        If Not e.Label Is Nothing AndAlso e.Node.Tag.ToString = "Group" Then 'we have a name that got modified

            Dim newName As String = e.Label
            Dim nodeFound As TreeNode = findNodeByText(trvHabitatGroups.Nodes("RootNode"), newName)
            If nodeFound Is Nothing Then 'not a dupe
                ' The built-in edit is cancelled and the text set by hand, because the label is
                ' otherwise applied only after this handler returns, and Sort would then order by
                ' the old name.
                e.CancelEdit = True
                e.Node.EndEdit(True)
                e.Node.Text = newName
                trvHabitatGroups.Sort()
            Else
                ' When the label equals the node's current text, the duplicate search finds the
                ' node itself; returning lets the edit stand.
                If nodeFound.Equals(e.Node) Then Return 'the node kept its own name, which is fine

                'cancel out
                e.CancelEdit = True
                ' Cancelling keeps the old name, so group names stay unique among the root's
                ' children.
                e.Node.EndEdit(True)
                MsgBox("Habitat group name already exists: " & newName)
            End If

        End If
    End Sub

    Private Sub trvHabitatGroups_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvHabitatGroups.DragDrop
        ' The cursor position is converted to client coordinates because the drag event reports
        ' screen coordinates.
        Dim targetTreeNode As TreeNode = trvHabitatGroups.GetNodeAt(trvHabitatGroups.PointToClient(Cursor.Position))
        If Not targetTreeNode Is Nothing AndAlso targetTreeNode.Tag.ToString = "Group" Then
            Dim landClass As String = e.Data.GetData(DataFormats.Text).ToString
            Dim newLandClassNode As New TreeNode()
            With newLandClassNode
                .Tag = "LandClass"
                .Text = landClass
            End With
            targetTreeNode.Nodes.Add(newLandClassNode)
            targetTreeNode.Expand()
            ' The list item is removed by value, so the dragged text must match a list entry
            ' exactly.
            lstLandClasses.Items.Remove(e.Data.GetData(DataFormats.Text))
        End If
    End Sub

    Private Sub trvHabitatGroups_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvHabitatGroups.DragEnter
    End Sub

    Private Sub trvHabitatGroups_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvHabitatGroups.DragOver
        ' Only text data can be dropped, which is what the list box supplies.
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            Dim targetTreeNode As TreeNode = trvHabitatGroups.GetNodeAt(trvHabitatGroups.PointToClient(Cursor.Position))
            If targetTreeNode Is Nothing Then 'no node under the cursor
                e.Effect = DragDropEffects.None
                Return
            End If
            ' Hovering expands the target so the user can see its existing children.
            targetTreeNode.ExpandAll()
            Dim tag As String = TryCast(targetTreeNode.Tag, String)
            If tag = "Group" Then 'drop allowed
                ' Selecting the hovered group highlights it as the drop target.
                trvHabitatGroups.SelectedNode = targetTreeNode
                ' Copy is one of the effects the list offers; the list entry is removed manually
                ' in DragDrop.
                e.Effect = DragDropEffects.Copy
            Else 'drop not allowed
                e.Effect = DragDropEffects.None
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub trvHabitatGroups_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvHabitatGroups.KeyDown
        'delete key pressed
        If e.KeyCode = Keys.Delete AndAlso Not trvHabitatGroups.SelectedNode Is Nothing Then
            ' The menu handler ignores its arguments, so passing Nothing is enough.
            DeleteToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub trvHabitatGroups_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvHabitatGroups.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click selects the node under the pointer, so the menu acts on that node.
            Dim node As TreeNode = trvHabitatGroups.GetNodeAt(e.X, e.Y)
            If Not node Is Nothing Then trvHabitatGroups.SelectedNode = node
            ' If the click missed every node, the previously selected node drives the menu.
            Dim tag As String = trvHabitatGroups.SelectedNode.Tag.ToString
            ' Item 0 is Delete, enabled for groups and land classes.
            ContextMenuStrip1.Items(0).Enabled = tag = "Group" OrElse tag = "LandClass" 'delete enabled
            ContextMenuStrip1.Items(1).Enabled = tag = "Group" 'only enable renaming for groups
            ContextMenuStrip1.Show(trvHabitatGroups, e.X, e.Y)
        End If
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        ' The root is never deleted, so new groups can always be added by double-clicking it.
        If trvHabitatGroups.SelectedNode Is Nothing OrElse trvHabitatGroups.SelectedNode.Name = "RootNode" Then Return

        Dim tag As String = trvHabitatGroups.SelectedNode.Tag.ToString
        If tag = "LandClass" Then
            putBackLandClass(trvHabitatGroups.SelectedNode.Text)
            trvHabitatGroups.SelectedNode.Remove()
        ElseIf tag = "Group" Then
            'put back any child land classes
            For i As Integer = 0 To trvHabitatGroups.SelectedNode.Nodes.Count - 1
                ' Each child is returned to the list before the group is removed; only direct
                ' children are handled.
                putBackLandClass(trvHabitatGroups.SelectedNode.Nodes(i).Text)
            Next
            trvHabitatGroups.SelectedNode.Remove()
        End If

    End Sub

    Private Sub putBackLandClass(ByVal clsDesc As String)
        ' The key is the text before the first colon, e.g. "12:Forest" gives 12; a non-numeric
        ' prefix makes CType throw.
        Dim clsVal As Integer = CType(Split(clsDesc, ":")(0), Integer)
        Dim ItemClsVal As Integer

        For idx As Integer = 0 To lstLandClasses.Items.Count - 1
            ItemClsVal = CType(Split(lstLandClasses.Items(idx).ToString, ":")(0), Integer)
            ' The entry goes before the first larger key. Example: keys 3, 7, 15 and clsVal 12 put
            ' it at index 2, ahead of 15. Equal keys land after existing ones.
            If clsVal < ItemClsVal Then
                lstLandClasses.Items.Insert(idx, clsDesc)
                Return
            End If
        Next

        ' Reached when the list is empty or every key is smaller or equal, so the entry goes last.
        lstLandClasses.Items.Add(clsDesc)

    End Sub

    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        If trvHabitatGroups.SelectedNode Is Nothing Then Return

        If trvHabitatGroups.SelectedNode.Tag.ToString = "Group" Then
            ' LabelEdit is enabled here before BeginEdit and is left on afterwards.
            trvHabitatGroups.LabelEdit = True
            trvHabitatGroups.SelectedNode.BeginEdit()
        End If
    End Sub

    Private Sub lstLandTypes_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstLandClasses.MouseClick
        ' A tooltip is set only for text longer than 25 characters, which may not fit the list
        ' width.
        If lstLandClasses.SelectedIndex >= 0 AndAlso lstLandClasses.SelectedItem.ToString.Length > 25 Then
            ToolTip1.SetToolTip(lstLandClasses, lstLandClasses.SelectedItem.ToString())
        End If
    End Sub

    Private Sub lstLandTypes_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstLandClasses.MouseDown
        If lstLandClasses.SelectedIndex >= 0 Then
            ' DoDragDrop does not return until the drag ends, and the list item is removed only if
            ' the drop lands on a group.
            lstLandClasses.DoDragDrop(lstLandClasses.SelectedItem.ToString, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Private Sub lstLandTypes_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstLandClasses.MouseMove
        ' IndexFromPoint returns -1 when the pointer is below the last item.
        Dim idx As Integer = lstLandClasses.IndexFromPoint(e.X, e.Y)
        'show the tooltip
        If idx >= 0 Then
            ' Only the selected item gets a tooltip, and only when it is long.
            If idx = lstLandClasses.SelectedIndex AndAlso lstLandClasses.Items(idx).ToString.Length > 25 Then
                ToolTip1.SetToolTip(lstLandClasses, lstLandClasses.Items(idx).ToString)
            End If
        Else
            ' Clearing the tooltip off-item stops stale text from showing over empty space.
            ToolTip1.RemoveAll()
        End If
    End Sub

    Private Sub lstLandTypes_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstLandClasses.MouseUp
        ' Re-sets the tooltip after a click-release, matching the MouseClick handler.
        If lstLandClasses.SelectedIndex >= 0 AndAlso lstLandClasses.SelectedItem.ToString.Length > 25 Then
            ToolTip1.SetToolTip(lstLandClasses, lstLandClasses.SelectedItem.ToString())
        End If
    End Sub

End Class
