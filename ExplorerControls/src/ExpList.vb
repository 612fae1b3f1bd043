Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The list's views; the values are those of System.Windows.Forms.View.
''' </summary>
Public Enum ExpListView
    ''' <summary>
    ''' Each member has the number of the View member of the same name, which lets the View property
    ''' convert with a plain CType in both directions.
    ''' </summary>
    LargeIcon = 0
    Details = 1
    SmallIcon = 2
    List = 3
    Tile = 4
End Enum

''' <summary>
''' FileDialog.Type takes these: Save changes the captions, turns off multiple selection and lets OK
''' accept a name not yet on disk.
''' </summary>
Public Enum DialogType
    Open
    Save
End Enum

''' <summary>
''' The contents of one folder: its subfolders first, then the files that match the active
''' patterns. Each column's Text names what it shows: the first column the name, a later one
''' Size, Type or Modified.
''' </summary>
Public Class ExpList
    Inherits UserControl

    ''' <summary>
    ''' The columns the context menu offers to show or hide; getDetail fills them by name,
    ''' case-insensitively, while the first column always shows the item's name.
    ''' </summary>
    Friend Shared ReadOnly KnownColumns As String() = {"Size", "Type", "Modified"}

    Private WithEvents m_list As New ListView
    Private WithEvents m_menu As New ContextMenuStrip
    ''' <summary>
    ''' fillList rebuilds the ListView's headers from this collection, so it, not m_list.Columns, is
    ''' what holds the columns.
    ''' </summary>
    Private m_columns As ExpListColumnCollection
    ''' <summary>
    ''' Nothing until showFolder is first called; fillList then builds the headers but no rows.
    ''' </summary>
    Private m_folder As CShItem
    ''' <summary>
    ''' Nothing shows every file; an empty array matches none, leaving only folders.
    ''' </summary>
    Private m_patterns As String()
    Private m_showHidden As Boolean = True
    Private m_allowColumnChanges As Boolean = True
    Private m_allowNewFolders As Boolean = True

    ''' <summary>
    ''' Raised when the selection changes and when an item is opened (double-click or Enter).
    ''' </summary>
    Friend Event SelectionChanged()
    ''' <summary>
    ''' Raised only for files; an activated folder opens in the list itself.
    ''' </summary>
    Friend Event ItemActivated(ByVal item As CShItem)

    Public Sub New()
        MyBase.New()
        m_columns = New ExpListColumnCollection(Me)
        m_list.Dock = DockStyle.Fill
        m_list.View = View.LargeIcon
        m_list.MultiSelect = False
        m_list.HideSelection = False
        m_list.LabelEdit = True
        m_list.AllowColumnReorder = True
        m_list.ContextMenuStrip = m_menu
        Controls.Add(m_list)
        ' Each Add goes through InsertItem and so through fillList, which with no folder yet
        ' builds only the headers.
        m_columns.Add(New ExpListColumn("Name", 200))
        m_columns.Add(New ExpListColumn("Size", 80))
        m_columns.Add(New ExpListColumn("Type", 90))
        m_columns.Add(New ExpListColumn("Modified", 130))
    End Sub

#Region " Columns "

    ''' <summary>
    ''' Changing Text or Width of a column already in the collection does not rebuild the list; the
    ''' change shows at the next fillList.
    ''' </summary>
    Public Class ExpListColumn
        Private m_text As String = ""
        Private m_width As Integer = 100

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal width As Integer)
            m_text = text
            m_width = width
        End Sub

        Public Property Text() As String
            Get
                Return m_text
            End Get
            Set(ByVal Value As String)
                m_text = Value
            End Set
        End Property

        <DefaultValue(100)> _
        Public Property Width() As Integer
            Get
                Return m_width
            End Get
            Set(ByVal Value As Integer)
                m_width = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Every change to the collection rebuilds the list's headers and rows.
    ''' </summary>
    Public Class ExpListColumnCollection
        Inherits Collection(Of ExpListColumn)

        Private m_owner As ExpList

        Friend Sub New(ByVal owner As ExpList)
            m_owner = owner
        End Sub

        ''' <summary>
        ''' Add ends here too; the base call comes first so that fillList sees the new column.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ExpListColumn)
            MyBase.InsertItem(index, item)
            m_owner.fillList()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ExpListColumn)
            MyBase.SetItem(index, item)
            m_owner.fillList()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            m_owner.fillList()
        End Sub

        ''' <summary>
        ''' Clear rebuilds once and each later Add again, as when FileDialog.LoadState replaces the
        ''' columns.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            m_owner.fillList()
        End Sub
    End Class

    ''' <summary>
    ''' Content makes the designer fill this read-only collection item by item instead of assigning
    ''' it.
    ''' </summary>
    <Category("Behavior"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Columns() As ExpListColumnCollection
        Get
            Return m_columns
        End Get
    End Property

#End Region

#Region " Properties "

    <Category("Appearance"), DefaultValue(GetType(ExpListView), "LargeIcon")> _
    Public Shadows Property View() As ExpListView
        Get
            Return CType(m_list.View, ExpListView)
        End Get
        Set(ByVal Value As ExpListView)
            m_list.View = CType(Value, System.Windows.Forms.View)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return m_allowColumnChanges
        End Get
        Set(ByVal Value As Boolean)
            m_allowColumnChanges = Value
        End Set
    End Property

    ''' <summary>
    ''' The same flag that newFolder_Click checks before it starts a rename.
    ''' </summary>
    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowRename() As Boolean
        Get
            Return m_list.LabelEdit
        End Get
        Set(ByVal Value As Boolean)
            m_list.LabelEdit = Value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return m_allowNewFolders
        End Get
        Set(ByVal Value As Boolean)
            m_allowNewFolders = Value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return m_list.AllowColumnReorder
        End Get
        Set(ByVal Value As Boolean)
            m_list.AllowColumnReorder = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike MultiSelect, this rebuilds the rows at once, so hidden items appear or vanish without
    ''' a new showFolder.
    ''' </summary>
    Friend Property ShowHiddenFiles() As Boolean
        Get
            Return m_showHidden
        End Get
        Set(ByVal Value As Boolean)
            m_showHidden = Value
            fillList()
        End Set
    End Property

    Friend Property MultiSelect() As Boolean
        Get
            Return m_list.MultiSelect
        End Get
        Set(ByVal Value As Boolean)
            m_list.MultiSelect = Value
        End Set
    End Property

    ''' <summary>
    ''' The file patterns shown ("*.txt" style); Nothing shows every file.
    ''' </summary>
    Friend Property Patterns() As String()
        Get
            Return m_patterns
        End Get
        Set(ByVal Value As String())
            ' FileDialog.SelectedFilterIndex sets this; the rebuild applies the new filter at
            ' once.
            m_patterns = Value
            fillList()
        End Set
    End Property

    Friend ReadOnly Property Folder() As CShItem
        Get
            Return m_folder
        End Get
    End Property

    ''' <summary>
    ''' Each row's Tag holds its CShItem, set in makeRow or replaced after a rename, so the paths
    ''' are current.
    ''' </summary>
    Friend ReadOnly Property SelectedItems() As CShItem()
        Get
            Dim items As New List(Of CShItem)
            For Each lvi As ListViewItem In m_list.SelectedItems
                items.Add(CType(lvi.Tag, CShItem))
            Next
            Return items.ToArray()
        End Get
    End Property

#End Region

#Region " Contents "

    ''' <summary>
    ''' Folder changes from the tree, the OK button, an activated folder row and LoadState all end
    ''' here.
    ''' </summary>
    Friend Sub showFolder(ByVal folder As CShItem)
        m_folder = folder
        fillList()
    End Sub

    ''' <summary>
    ''' Rebuilds headers and rows from the folder, the patterns and the hidden-files setting.
    ''' </summary>
    Friend Sub fillList()
        ' BeginUpdate holds off painting until EndUpdate. Headers are dropped and added again from
        ' m_columns, so widths dragged in the ListView give way to the stored ones.
        m_list.BeginUpdate()
        m_list.Columns.Clear()
        For Each col As ExpListColumn In m_columns
            m_list.Columns.Add(col.Text, col.Width)
        Next
        ' Clearing the rows drops the selection too, which is why SelectionChanged is raised at
        ' the end.
        m_list.Items.Clear()
        If Not m_folder Is Nothing Then
            ' Folders come first and are not checked against the patterns: with {"*.txt"}, folder
            ' "docs" and file "a.txt" show, file "b.jpg" does not.
            For Each item As CShItem In m_folder.getFolders(m_showHidden)
                m_list.Items.Add(makeRow(item))
            Next
            For Each item As CShItem In m_folder.getFiles(m_showHidden)
                If matchesPattern(item.DisplayName, m_patterns) Then m_list.Items.Add(makeRow(item))
            Next
        End If
        m_list.EndUpdate()
        ' Raised even when nothing is selected; FileDialog's handler then leaves a typed name
        ' alone.
        RaiseEvent SelectionChanged()
    End Sub

    Private Function makeRow(ByVal item As CShItem) As ListViewItem
        Dim lvi As New ListViewItem(item.DisplayName)
        lvi.Tag = item
        ' Index 0 is the row's own text, so details start at the second column, in the columns'
        ' order.
        For i As Integer = 1 To m_columns.Count - 1
            lvi.SubItems.Add(getDetail(item, m_columns(i).Text))
        Next
        Return lvi
    End Function

    Private Function getDetail(ByVal item As CShItem, ByVal column As String) As String
        ' Any other column text gets an empty cell.
        Select Case column.ToLowerInvariant()
            Case "size"
                If item.IsFolder Then Return ""
                ' Rounded up to whole KB: 1 byte gives (1 + 1023) \ 1024 = 1 KB, 1025 bytes give 2
                ' KB, an empty file 0 KB.
                Return ((New FileInfo(item.Path).Length + 1023) \ 1024).ToString() & " KB"
            Case "type"
                If item.IsFolder Then Return "Folder"
                Dim ext As String = Path.GetExtension(item.Path)
                If ext = "" Then Return "File"
                ' GetExtension keeps the dot, which Substring(1) drops: "a.jpg" gives "JPG File".
                Return ext.Substring(1).ToUpperInvariant() & " File"
            Case "modified"
                ' The Desktop has no path on disk to read a time from.
                If item.Path = CShItem.DesktopPath Then Return ""
                Return File.GetLastWriteTime(item.Path).ToString("g")
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Windows-style patterns, case-insensitive: * any run of characters, ? one character;
    ''' "*.*" and "*" take every name, also one without an extension.
    ''' </summary>
    Friend Shared Function matchesPattern(ByVal name As String, ByVal patterns As String()) As Boolean
        If patterns Is Nothing Then Return True
        For Each p As String In patterns
            ' Taken before the regex, which for "*.*" would be ^.*\..*$ and need a dot, failing a
            ' name such as "README".
            If p = "*.*" OrElse p = "*" Then Return True
            ' Escape turns * and ? into \* and \?, which are then swapped for .* and .; "*.txt"
            ' becomes ^.*\.txt$, anchored so the whole name must match, and IgnoreCase lets
            ' "A.TXT" match.
            Dim re As String = "^" & Regex.Escape(p).Replace("\*", ".*").Replace("\?", ".") & "$"
            If Regex.IsMatch(name, re, RegexOptions.IgnoreCase) Then Return True
        Next
        Return False
    End Function

#End Region

#Region " User actions "

    Private Sub m_list_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_list.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub m_list_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles m_list.ItemActivate
        If m_list.SelectedItems.Count = 0 Then Return
        ' Only the first selected row is opened, even with several selected.
        Dim item As CShItem = CType(m_list.SelectedItems(0).Tag, CShItem)
        If item.IsFolder Then
            showFolder(item)
        Else
            ' FileDialog handles this as a press of OK.
            RaiseEvent ItemActivated(item)
        End If
    End Sub

    ''' <summary>
    ''' Renames the file or folder on disk; the Desktop's own folders keep their names.
    ''' </summary>
    Private Sub m_list_AfterLabelEdit(ByVal sender As Object, ByVal e As LabelEditEventArgs) Handles m_list.AfterLabelEdit
        ' Label is Nothing when the user cancels the edit; the row keeps its text.
        If e.Label Is Nothing Then Return
        Dim item As CShItem = CType(m_list.Items(e.Item).Tag, CShItem)
        ' On the Desktop the rows are the home folder and the file system root; an unchanged name
        ' needs no move.
        If m_folder.Path = CShItem.DesktopPath OrElse e.Label = item.DisplayName Then
            e.CancelEdit = True
            Return
        End If
        Dim newPath As String = Path.Combine(m_folder.Path, e.Label)
        Try
            ' ArgumentException covers a name the file system rejects; any of these failures puts
            ' the old label back.
            If item.IsFolder Then Directory.Move(item.Path, newPath) Else File.Move(item.Path, newPath)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
            e.CancelEdit = True
            Return
        End Try
        ' The ListView keeps the new text itself; the Tag is replaced so that SelectedItems
        ' reports the new path.
        m_list.Items(e.Item).Tag = New CShItem(newPath)
    End Sub

    ''' <summary>
    ''' The context menu offers New Folder (AllowNewFolders) and, in Details view, the known
    ''' columns to show or hide (AllowColumnChanges).
    ''' </summary>
    Private Sub m_menu_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles m_menu.Opening
        ' Rebuilt at each opening so the items fit the current folder, view and columns.
        m_menu.Items.Clear()
        ' Not on the Desktop, whose Path "Desktop" is no folder on disk to create in.
        If m_allowNewFolders AndAlso Not m_folder Is Nothing AndAlso m_folder.Path <> CShItem.DesktopPath Then
            m_menu.Items.Add("New Folder", Nothing, AddressOf newFolder_Click)
        End If
        ' Columns show only in Details view, so only there are they offered.
        If m_allowColumnChanges AndAlso m_list.View = System.Windows.Forms.View.Details Then
            For Each name As String In KnownColumns
                Dim mi As New ToolStripMenuItem(name, Nothing, AddressOf column_Click)
                mi.Checked = Not findColumn(name) Is Nothing
                m_menu.Items.Add(mi)
            Next
        End If
        ' With nothing to offer the opening is cancelled, so no empty menu appears.
        e.Cancel = m_menu.Items.Count = 0
    End Sub

    Private Function findColumn(ByVal name As String) As ExpListColumn
        For Each col As ExpListColumn In m_columns
            ' Case-insensitive like getDetail, so a column named "size" counts as Size.
            If String.Compare(col.Text, name, True) = 0 Then Return col
        Next
        Return Nothing
    End Function

    Private Sub column_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim name As String = CType(sender, ToolStripMenuItem).Text
        Dim col As ExpListColumn = findColumn(name)
        ' A shown column is removed, a missing one appended with width 100; either change rebuilds
        ' the list through the collection.
        If col Is Nothing Then m_columns.Add(New ExpListColumn(name, 100)) Else m_columns.Remove(col)
    End Sub

    Private Sub newFolder_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Takes the first free name: with "New Folder" and "New Folder (2)" present, the loop
        ' tries "(2)", then "(3)", and creates "New Folder (3)".
        Dim newPath As String = Path.Combine(m_folder.Path, "New Folder")
        Dim n As Integer = 2
        ' A file of that name blocks the folder as much as a folder does.
        While Directory.Exists(newPath) OrElse File.Exists(newPath)
            newPath = Path.Combine(m_folder.Path, "New Folder (" & n & ")")
            n += 1
        End While
        Try
            Directory.CreateDirectory(newPath)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' A failed creation leaves the list unchanged, with no message.
            Return
        End Try
        ' Rebuilt so the new folder has a row, which then goes into rename when renaming is on,
        ' since BeginEdit needs LabelEdit.
        fillList()
        For Each lvi As ListViewItem In m_list.Items
            If CType(lvi.Tag, CShItem).Path = newPath AndAlso m_list.LabelEdit Then lvi.BeginEdit()
        Next
    End Sub

#End Region

End Class
