Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>Outlook folder services the programs share: the folder picker.</summary>
Public Class CExtendedMAPIProperties

    ''' <summary>
    ''' Shows a dialog over Outlook's folder tree (every store and its folders) with helpText above
    ''' it: one folder is chosen, or several (check boxes) when multiSelect. The folders already in
    ''' the dictionary come selected. OK refills that same dictionary, keyed "EntryId:StoreId", and
    ''' returns True; Cancel returns False and leaves it as it was. extra, when not empty, is the
    ''' dialog's title.
    ''' </summary>
    Public Function PickOutlookFolders(ByVal app As Outlook.Application, ByVal multiSelect As Boolean,
                                       ByRef folders As Dictionary(Of String, CFolder), ByVal helpText As String,
                                       ByVal extra As String) As Boolean
        If folders Is Nothing Then folders = New Dictionary(Of String, CFolder)
        Dim chosen As List(Of CFolder)
        Using picker As New frmPickOutlookFolders(app.GetNamespace("MAPI"), multiSelect, folders.Keys, helpText & "")
            If extra <> "" Then picker.Text = extra
            If picker.ShowDialog() <> DialogResult.OK Then Return False
            chosen = picker.ChosenFolders
        End Using
        folders.Clear()
        For Each folder As CFolder In chosen
            folders(folder.EntryId & ":" & folder.StoreId) = folder
        Next
        Return True
    End Function
End Class

''' <summary>
''' The folder picker: the help text, the folder tree (tvwFolders, each node's Tag a CFolder) and
''' the buttons cmdOK and cmdCancel.
''' </summary>
Public Class frmPickOutlookFolders
    Inherits Form

    Friend WithEvents tvwFolders As New TreeView
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button
    Private ReadOnly lblHelp As New Label
    Private ReadOnly m_multiSelect As Boolean

    Public Sub New(ByVal session As Outlook.NameSpace, ByVal multiSelect As Boolean, ByVal markedKeys As IEnumerable(Of String), ByVal helpText As String)
        m_multiSelect = multiSelect
        Text = If(multiSelect, "Choose Outlook folders", "Choose an Outlook folder")
        Name = "frmPickOutlookFolders"
        ClientSize = New Size(420, 460)
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False

        lblHelp.Name = "lblHelp"
        lblHelp.Text = helpText
        lblHelp.Dock = DockStyle.Top
        lblHelp.Height = 60
        lblHelp.Padding = New Padding(6)

        tvwFolders.Name = "tvwFolders"
        tvwFolders.Dock = DockStyle.Fill
        tvwFolders.CheckBoxes = multiSelect
        tvwFolders.HideSelection = False

        Dim buttons As New FlowLayoutPanel
        buttons.Dock = DockStyle.Bottom
        buttons.FlowDirection = FlowDirection.RightToLeft
        buttons.Height = 40
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdOK.Name = "cmdOK"
        cmdOK.Text = "OK"
        buttons.Controls.Add(cmdCancel)
        buttons.Controls.Add(cmdOK)

        Controls.Add(tvwFolders)
        Controls.Add(buttons)
        Controls.Add(lblHelp)
        AcceptButton = cmdOK
        CancelButton = cmdCancel

        For Each store As Outlook.MAPIFolder In session.Folders
            Dim storeNode As TreeNode = MakeNode(store)
            tvwFolders.Nodes.Add(storeNode)
            storeNode.Expand()
        Next
        MarkNodes(tvwFolders.Nodes, New HashSet(Of String)(markedKeys))
        cmdOK.Enabled = multiSelect OrElse tvwFolders.SelectedNode IsNot Nothing
    End Sub

    Private Shared Function MakeNode(ByVal folder As Outlook.MAPIFolder) As TreeNode
        Dim node As New TreeNode(folder.Name)
        node.Name = folder.FolderPath
        node.Tag = New CFolder With {.Name = folder.Name, .EntryId = folder.EntryID, .StoreId = folder.StoreID}
        For Each child As Outlook.MAPIFolder In folder.Folders
            node.Nodes.Add(MakeNode(child))
        Next
        Return node
    End Function

    ''' <summary>Checks the folders already chosen (or, choosing one, selects the first) and opens the tree down to them.</summary>
    Private Sub MarkNodes(ByVal nodes As TreeNodeCollection, ByVal marked As HashSet(Of String))
        For Each node As TreeNode In nodes
            Dim folder As CFolder = CType(node.Tag, CFolder)
            If marked.Contains(folder.EntryId & ":" & folder.StoreId) Then
                If m_multiSelect Then
                    node.Checked = True
                ElseIf tvwFolders.SelectedNode Is Nothing Then
                    tvwFolders.SelectedNode = node
                End If
                node.EnsureVisible()
            End If
            MarkNodes(node.Nodes, marked)
        Next
    End Sub

    ''' <summary>The checked folders (multiSelect) or the selected one, as they were when OK was clicked.</summary>
    Public ReadOnly Property ChosenFolders As New List(Of CFolder)

    Private Shared Sub CollectChecked(ByVal nodes As TreeNodeCollection, ByVal chosen As List(Of CFolder))
        For Each node As TreeNode In nodes
            If node.Checked Then chosen.Add(CType(node.Tag, CFolder))
            CollectChecked(node.Nodes, chosen)
        Next
    End Sub

    Private Sub tvwFolders_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwFolders.AfterSelect
        If Not m_multiSelect Then cmdOK.Enabled = True
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If Not m_multiSelect AndAlso tvwFolders.SelectedNode Is Nothing Then Exit Sub
        ChosenFolders.Clear()
        If m_multiSelect Then
            CollectChecked(tvwFolders.Nodes, ChosenFolders)
        Else
            ChosenFolders.Add(CType(tvwFolders.SelectedNode.Tag, CFolder))
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
