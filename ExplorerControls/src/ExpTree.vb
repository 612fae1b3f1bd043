Imports System.ComponentModel
Imports System.IO

''' <summary>
''' A folder tree: the Desktop node on top, under it the home folder and the file system root;
''' a folder's subfolders are read when its node is first expanded. Selecting a node raises
''' ExpTreeNodeSelected with the folder's path and its item.
''' </summary>
Public Class ExpTree
    Inherits UserControl

    Public Enum StartDir
        Desktop
        None
    End Enum

    Public Event ExpTreeNodeSelected(ByVal SelPath As String, ByVal Item As CShItem)
    Public Event StartUpDirectoryChanged(ByVal newVal As StartDir)

    Private WithEvents m_tree As New TreeView
    Private m_root As TreeNode
    Private m_startUp As StartDir = StartDir.None

    Public Sub New()
        MyBase.New()
        m_tree.Dock = DockStyle.Fill
        m_tree.HideSelection = False
        m_tree.LabelEdit = True
        Controls.Add(m_tree)
        m_root = makeNode(New CShItem(CShItem.DesktopPath))
        m_tree.Nodes.Add(m_root)
    End Sub

    ''' <summary>
    ''' Desktop expands and selects the Desktop node (raising ExpTreeNodeSelected with "Desktop");
    ''' None leaves no node selected.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(StartDir), "None")> _
    Public Property StartUpDirectory() As StartDir
        Get
            Return m_startUp
        End Get
        Set(ByVal Value As StartDir)
            If Value = m_startUp Then Return
            m_startUp = Value
            If Value = StartDir.Desktop Then
                m_root.Expand()
                m_tree.SelectedNode = m_root
            Else
                m_tree.SelectedNode = Nothing
            End If
            RaiseEvent StartUpDirectoryChanged(Value)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowFolderRename() As Boolean
        Get
            Return m_tree.LabelEdit
        End Get
        Set(ByVal Value As Boolean)
            m_tree.LabelEdit = Value
        End Set
    End Property

    <Category("Appearance"), DefaultValue(True)> _
    Public Property ShowRootLines() As Boolean
        Get
            Return m_tree.ShowRootLines
        End Get
        Set(ByVal Value As Boolean)
            m_tree.ShowRootLines = Value
        End Set
    End Property

    ''' <summary>
    ''' A folder node starts with one empty child so that it shows as expandable; the real
    ''' children replace it on first expansion.
    ''' </summary>
    Private Function makeNode(ByVal item As CShItem) As TreeNode
        Dim node As New TreeNode(item.DisplayName)
        node.Tag = item
        node.Nodes.Add(New TreeNode())
        Return node
    End Function

    Private Sub m_tree_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles m_tree.BeforeExpand
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing Then
            e.Node.Nodes.Clear()
            For Each folder As CShItem In CType(e.Node.Tag, CShItem).getFolders(False)
                e.Node.Nodes.Add(makeNode(folder))
            Next
        End If
    End Sub

    ''' <summary>
    ''' With StartUpDirectory None the tree starts with nothing selected: the TreeView's own
    ''' selection of its first node on gaining focus (no user action) is refused.
    ''' </summary>
    Private Sub m_tree_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles m_tree.BeforeSelect
        If m_startUp = StartDir.None AndAlso m_tree.SelectedNode Is Nothing AndAlso e.Action = TreeViewAction.Unknown Then e.Cancel = True
    End Sub

    Private Sub m_tree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles m_tree.AfterSelect
        Dim item As CShItem = CType(e.Node.Tag, CShItem)
        RaiseEvent ExpTreeNodeSelected(item.Path, item)
    End Sub

    ''' <summary>
    ''' The Desktop node and the two folders under it keep their names.
    ''' </summary>
    Private Sub m_tree_BeforeLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles m_tree.BeforeLabelEdit
        If e.Node.Level < 2 Then e.CancelEdit = True
    End Sub

    ''' <summary>
    ''' Renames the folder on disk; the node then stands for the new path and reads its
    ''' subfolders again on its next expansion.
    ''' </summary>
    Private Sub m_tree_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles m_tree.AfterLabelEdit
        If e.Label Is Nothing OrElse e.Label = e.Node.Text Then Return
        Dim oldPath As String = CType(e.Node.Tag, CShItem).Path
        Dim newPath As String = Path.Combine(Path.GetDirectoryName(oldPath), e.Label)
        Try
            Directory.Move(oldPath, newPath)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
            e.CancelEdit = True
            Return
        End Try
        e.Node.Tag = New CShItem(newPath)
        e.Node.Collapse()
        e.Node.Nodes.Clear()
        e.Node.Nodes.Add(New TreeNode())
    End Sub

End Class
