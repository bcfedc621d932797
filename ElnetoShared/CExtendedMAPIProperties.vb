Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>Outlook folder services the programs share: the folder picker.</summary>
Public Class CExtendedMAPIProperties

    ''' <summary>
    ''' Shows the dialog frmPickOutlookFolders over Outlook's folder tree (tvwFolders: every store
    ''' and its folders, each node's Tag a CFolder) with helpText above it (lblHelp): one folder is
    ''' chosen, or several (check boxes) when multiSelect. The folders already in the dictionary
    ''' come selected. OK (cmdOK) refills that same dictionary, keyed "EntryId:StoreId", and returns
    ''' True; Cancel (cmdCancel) returns False and leaves it as it was. extra (always "") is not used.
    ''' </summary>
    Public Function PickOutlookFolders(ByVal app As Outlook.Application, ByVal multiSelect As Boolean,
                                       ByRef folders As Dictionary(Of String, CFolder), ByVal helpText As String,
                                       ByVal extra As String) As Boolean
        Dim tvwFolders As New TreeView With {.Name = "tvwFolders", .Dock = DockStyle.Fill, .CheckBoxes = multiSelect, .HideSelection = False}
        Dim cmdOK As New Button With {.Name = "cmdOK", .Text = "OK", .DialogResult = DialogResult.OK}
        Dim cmdCancel As New Button With {.Name = "cmdCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 40}
        buttons.Controls.Add(cmdCancel)
        buttons.Controls.Add(cmdOK)
        Using picker As New Form With {.Name = "frmPickOutlookFolders", .Text = If(multiSelect, "Choose Outlook folders", "Choose an Outlook folder"),
                                       .ClientSize = New Size(420, 460), .StartPosition = FormStartPosition.CenterScreen,
                                       .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .AcceptButton = cmdOK, .CancelButton = cmdCancel}
            picker.Controls.Add(tvwFolders)
            picker.Controls.Add(buttons)
            picker.Controls.Add(New Label With {.Name = "lblHelp", .Text = helpText, .Dock = DockStyle.Top, .Height = 60, .Padding = New Padding(6)})

            For Each store As Outlook.MAPIFolder In app.GetNamespace("MAPI").Folders
                Dim storeNode As TreeNode = MakeNode(store)
                tvwFolders.Nodes.Add(storeNode)
                storeNode.Expand()
            Next
            ' Checks the folders already chosen (or, choosing one, selects the first) and opens the tree down to them.
            For Each node As TreeNode In AllNodes(tvwFolders.Nodes)
                If folders.ContainsKey(Key(node)) Then
                    If multiSelect Then
                        node.Checked = True
                    ElseIf tvwFolders.SelectedNode Is Nothing Then
                        tvwFolders.SelectedNode = node
                    End If
                    node.EnsureVisible()
                End If
            Next
            ' Choosing one folder, OK waits for a selection.
            cmdOK.Enabled = multiSelect OrElse tvwFolders.SelectedNode IsNot Nothing
            AddHandler tvwFolders.AfterSelect, Sub() cmdOK.Enabled = True
            ' The choice is read on the click, while the tree is still shown.
            Dim chosen As New List(Of TreeNode)
            AddHandler cmdOK.Click, Sub() chosen.AddRange(If(multiSelect, AllNodes(tvwFolders.Nodes).Where(Function(n) n.Checked), {tvwFolders.SelectedNode}))

            If picker.ShowDialog() <> DialogResult.OK Then Return False
            folders.Clear()
            For Each node As TreeNode In chosen
                folders(Key(node)) = CType(node.Tag, CFolder)
            Next
        End Using
        Return True
    End Function

    ''' <summary>The dictionary key of the node's folder.</summary>
    Private Shared Function Key(ByVal node As TreeNode) As String
        Dim folder As CFolder = CType(node.Tag, CFolder)
        Return folder.EntryId & ":" & folder.StoreId
    End Function

    ''' <summary>The folder's node (named by its FolderPath) and those of the folders within it.</summary>
    Private Shared Function MakeNode(ByVal folder As Outlook.MAPIFolder) As TreeNode
        Dim node As New TreeNode(folder.Name)
        node.Name = folder.FolderPath
        node.Tag = New CFolder With {.Name = folder.Name, .EntryId = folder.EntryID, .StoreId = folder.StoreID}
        For Each child As Outlook.MAPIFolder In folder.Folders
            node.Nodes.Add(MakeNode(child))
        Next
        Return node
    End Function

    ''' <summary>The nodes and all within them, each before those within it.</summary>
    Private Shared Iterator Function AllNodes(ByVal nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        For Each node As TreeNode In nodes
            Yield node
            For Each inner As TreeNode In AllNodes(node.Nodes)
                Yield inner
            Next
        Next
    End Function
End Class
