Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' The form behind OpenFileDialog and SaveFileDialog: a folder tree, the folder's files (browser)
''' filtered by Filter, a file name box with the filter list, and OK/Cancel. OK with a folder
''' typed or selected opens that folder; with files it fills FileName and FileNames and closes.
''' </summary>
Public Class FileDialog
    Inherits Form

    ''' <summary>
    ''' Public so callers can set the list's View and Columns; WithEvents so this form handles its
    ''' selection and activation.
    ''' </summary>
    Public WithEvents browser As New ExpList
    Private WithEvents m_tree As New ExpTree
    Private WithEvents m_txtName As New TextBox
    Private WithEvents m_cmbFilter As New ComboBox
    Private WithEvents m_btnOK As New Button
    Private WithEvents m_btnCancel As New Button

    Private m_type As DialogType = DialogType.Open
    Private m_filter As String = ""
    ''' <summary>
    ''' -1 applies no filter. The value is kept as set even when it names no entry, so a Filter set
    ''' later can make it valid.
    ''' </summary>
    Private m_filterIndex As Integer = -1
    Private m_rootDir As ExpTree.StartDir = ExpTree.StartDir.None
    Private m_append As Boolean = True
    ''' <summary>
    ''' The chosen items: empty until OK accepts something, and emptied again on each showing and on
    ''' Cancel.
    ''' </summary>
    Private m_items As CShItem() = New CShItem() {}

    Public Sub New()
        MyBase.New()
        Size = New Size(640, 440)
        MinimizeBox = False
        ShowInTaskbar = False
        browser.Name = "browser"
        browser.Dock = DockStyle.Fill
        m_tree.Name = "tree"
        m_tree.Dock = DockStyle.Left
        m_tree.Width = 180
        Dim bottom As New Panel
        bottom.Dock = DockStyle.Bottom
        ' The panel takes the form's width before its anchored children are placed in it.
        bottom.Size = New Size(ClientSize.Width, 64)
        Dim lbl As New Label
        lbl.Text = "File name:"
        lbl.SetBounds(8, 10, 70, 20)
        m_txtName.Name = "txtFileName"
        m_txtName.SetBounds(80, 8, 360, 22)
        ' Anchored at both sides so the box widens with the form.
        m_txtName.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        m_cmbFilter.Name = "cmbFilter"
        ' Only Filter's entries can be picked; nothing can be typed.
        m_cmbFilter.DropDownStyle = ComboBoxStyle.DropDownList
        m_cmbFilter.SetBounds(80, 36, 360, 22)
        m_cmbFilter.Anchor = m_txtName.Anchor
        m_btnOK.Name = "btnOK"
        m_btnOK.SetBounds(450, 6, 80, 24)
        m_btnOK.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        m_btnCancel.Name = "btnCancel"
        m_btnCancel.Text = "Cancel"
        m_btnCancel.SetBounds(540, 6, 80, 24)
        m_btnCancel.Anchor = m_btnOK.Anchor
        bottom.Controls.AddRange(New Control() {lbl, m_txtName, m_cmbFilter, m_btnOK, m_btnCancel})
        ' Docking works from the end of the collection: the bottom panel takes its strip first,
        ' the tree the left of what remains, and browser, added first with Fill, the rest.
        Controls.AddRange(New Control() {browser, m_tree, bottom})
        ' Enter clicks OK and Esc clicks Cancel, through the same handlers as the buttons.
        AcceptButton = m_btnOK
        CancelButton = m_btnCancel
        ' Set through the property so that the title and the OK caption are filled in.
        Type = DialogType.Open
        browser.showFolder(New CShItem(Environment.CurrentDirectory))
    End Sub

#Region " Settings "

    Public Property Type() As DialogType
        Get
            Return m_type
        End Get
        Set(ByVal Value As DialogType)
            ' Save turns multiple selection off; setting Open later does not turn it on, and
            ' Multiselect set during Save stays off, so Type is set first.
            m_type = Value
            If Value = DialogType.Save Then
                Text = "Save As"
                m_btnOK.Text = "Save"
                browser.MultiSelect = False
            Else
                Text = "Open"
                m_btnOK.Text = "Open"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Description and pattern pairs separated by "|", several patterns of one entry by ";",
    ''' as in "Text|*.txt|All|*.*".
    ''' </summary>
    <DefaultValue("")> _
    Public Property Filter() As String
        Get
            Return m_filter
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            m_filter = Value
            m_cmbFilter.Items.Clear()
            ' Even parts are descriptions, odd ones patterns: "Images|*.jpg;*.bmp|All files|*.*"
            ' gives "Images" and "All files"; a part without a pair is dropped, as 5 \ 2 = 2.
            Dim parts As String() = Value.Split("|"c)
            For i As Integer = 0 To parts.Length \ 2 - 1
                m_cmbFilter.Items.Add(parts(2 * i))
            Next
            ' Applied again so the box's selection and the list's patterns fit the new entries.
            SelectedFilterIndex = m_filterIndex
        End Set
    End Property

    ''' <summary>
    ''' Zero-based entry of Filter whose patterns the list shows; -1 (or an index past the last
    ''' entry) applies none, so every file shows.
    ''' </summary>
    <DefaultValue(-1)> _
    Public Property SelectedFilterIndex() As Integer
        Get
            Return m_filterIndex
        End Get
        Set(ByVal Value As Integer)
            ' Stored before the box changes, so the SelectedIndexChanged this raises finds the
            ' index equal and does not set it again.
            m_filterIndex = Value
            Dim shown As Integer = -1
            ' The box shows only an existing entry: index 5 with two entries shows none.
            If Value >= 0 AndAlso Value < m_cmbFilter.Items.Count Then shown = Value
            If m_cmbFilter.SelectedIndex <> shown Then m_cmbFilter.SelectedIndex = shown
            browser.Patterns = getFilterPatterns()
        End Set
    End Property

    <DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return m_tree.StartUpDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            ' Desktop makes the tree select its Desktop node, whose ExpTreeNodeSelected shows the
            ' Desktop in browser.
            m_tree.StartUpDirectory = Value
            If Value = ExpTree.StartDir.None Then browser.showFolder(New CShItem(Environment.CurrentDirectory))
        End Set
    End Property

    ''' <summary>
    ''' The tree is always rooted at the Desktop, which both StartDir values stand for.
    ''' </summary>
    <DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return m_rootDir
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_rootDir = Value
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return browser.ShowHiddenFiles
        End Get
        Set(ByVal Value As Boolean)
            browser.ShowHiddenFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Several files may be chosen; the save dialog always takes one.
    ''' </summary>
    <DefaultValue(False)> _
    Public Property Multiselect() As Boolean
        Get
            Return browser.MultiSelect
        End Get
        Set(ByVal Value As Boolean)
            ' Anded with the type, so a save dialog stays single-select.
            browser.MultiSelect = Value AndAlso m_type = DialogType.Open
        End Set
    End Property

    ''' <summary>
    ''' Save dialog: a typed name without extension gets the first extension of the active
    ''' filter entry.
    ''' </summary>
    <DefaultValue(True)> _
    Public Property Append() As Boolean
        Get
            Return m_append
        End Get
        Set(ByVal Value As Boolean)
            m_append = Value
        End Set
    End Property

#End Region

#Region " Results "

    Public ReadOnly Property FileName() As String
        Get
            ' An empty string, not Nothing, before anything is chosen.
            If m_items.Length = 0 Then Return ""
            Return m_items(0).Path
        End Get
    End Property

    Public ReadOnly Property FileNames() As String()
        Get
            Return Array.ConvertAll(m_items, Function(i As CShItem) i.Path)
        End Get
    End Property

    Public ReadOnly Property SelectedItem() As CShItem
        Get
            If m_items.Length = 0 Then Return Nothing
            Return m_items(0)
        End Get
    End Property

    Public ReadOnly Property SelectedItems() As CShItem()
        Get
            ' A copy of the array, so changes to it do not reach the dialog's result.
            Return CType(m_items.Clone(), CShItem())
        End Get
    End Property

#End Region

#Region " Filter "

    Private Function getFilterPatterns() As String()
        Dim parts As String() = m_filter.Split("|"c)
        ' Nothing when no entry is active or its pattern part is missing: in "Images|*.jpg|All
        ' files|*.*", index 1 reads part 3, "*.*", and index 2 would read part 5, which is past
        ' the end.
        If m_filterIndex < 0 OrElse 2 * m_filterIndex + 1 >= parts.Length Then Return Nothing
        Dim patterns As String() = parts(2 * m_filterIndex + 1).Split(";"c)
        For i As Integer = 0 To patterns.Length - 1
            ' Trimmed so "*.txt; *.log" yields "*.log" without the space.
            patterns(i) = patterns(i).Trim()
        Next
        Return patterns
    End Function

    ''' <summary>
    ''' ".txt" from "*.txt"; nothing where the first pattern names no fixed extension ("*.*").
    ''' </summary>
    Private Function getFilterExtension() As String
        Dim patterns As String() = getFilterPatterns()
        If patterns Is Nothing Then Return ""
        ' Only the first pattern counts: "*.jpg;*.jpeg" gives ".jpg".
        Dim ext As String = Path.GetExtension(patterns(0))
        ' "*.*" gives ".*", which holds a wildcard, and "*" gives "", too short; both yield no
        ' extension.
        If ext.Length < 2 OrElse ext.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then Return ""
        Return ext
    End Function

#End Region

#Region " User actions "

    ''' <summary>
    ''' Each showing starts without a result.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        ' Cleared as the form appears, so closing it any way but OK leaves FileName empty.
        If Visible Then m_items = New CShItem() {}
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub m_tree_ExpTreeNodeSelected(ByVal SelPath As String, ByVal Item As CShItem) Handles m_tree.ExpTreeNodeSelected
        ' The typed name stays and is then looked for in the new folder.
        browser.showFolder(Item)
    End Sub

    Private Sub m_cmbFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_cmbFilter.SelectedIndexChanged
        ' -1 comes from Filter clearing the entries, an equal index from SelectedFilterIndex
        ' setting the box; both are passed over.
        If m_cmbFilter.SelectedIndex >= 0 AndAlso m_cmbFilter.SelectedIndex <> m_filterIndex Then SelectedFilterIndex = m_cmbFilter.SelectedIndex
    End Sub

    ''' <summary>
    ''' One selected file fills the name box; several (or a folder) leave it empty, so that OK
    ''' takes the list's selection.
    ''' </summary>
    Private Sub browser_SelectionChanged() Handles browser.SelectionChanged
        ' Only files count; a selected folder never fills the name box.
        Dim files As CShItem() = Array.FindAll(browser.SelectedItems, Function(i As CShItem) Not i.IsFolder)
        ' Exactly one row selected, and that row a file.
        If files.Length = 1 AndAlso browser.SelectedItems.Length = 1 Then
            m_txtName.Text = files(0).DisplayName
        ElseIf browser.SelectedItems.Length > 0 Then
            m_txtName.Text = ""
        End If
    End Sub

    Private Sub browser_ItemActivated(ByVal item As CShItem) Handles browser.ItemActivated
        ' The activated file is the selected row, so OK takes it through the name box or the
        ' selection.
        m_btnOK_Click(Me, EventArgs.Empty)
    End Sub

    Private Sub m_btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btnOK.Click
        ' A typed name takes precedence over the list's selection.
        Dim typed As String = m_txtName.Text.Trim()
        If typed <> "" Then
            ' On the Desktop a typed name resolves in the home folder; a rooted name is used as it
            ' is, since Path.Combine then returns its second argument.
            Dim full As String = Path.Combine(browser.Folder.getFileSystemPath(), typed)
            If Directory.Exists(full) Then
                openFolder(New CShItem(full))
            ElseIf m_type = DialogType.Save Then
                ' Save accepts a name not on disk. With Filter "Text|*.txt|All files|*.*", index 0
                ' turns "notes" into "notes.txt" and index 1 leaves "notes"; "notes.md" keeps its
                ' extension.
                If m_append AndAlso Path.GetExtension(full) = "" Then full &= getFilterExtension()
                accept(New CShItem() {New CShItem(full)})
            ElseIf File.Exists(full) Then
                accept(New CShItem() {New CShItem(full)})
            End If
            ' Once a name is typed the selection is not consulted.
            Return
        End If
        Dim selected As CShItem() = browser.SelectedItems
        ' One selected folder is opened; among several selected rows the folders are dropped and
        ' only the files accepted.
        If selected.Length = 1 AndAlso selected(0).IsFolder Then
            openFolder(selected(0))
        Else
            Dim files As CShItem() = Array.FindAll(selected, Function(i As CShItem) Not i.IsFolder)
            ' With no file selected, OK does nothing.
            If files.Length > 0 Then accept(files)
        End If
    End Sub

    Private Sub openFolder(ByVal folder As CShItem)
        ' Emptied here because the new folder's list starts with nothing selected, which would
        ' leave the old name standing.
        m_txtName.Text = ""
        browser.showFolder(folder)
    End Sub

    Private Sub accept(ByVal items As CShItem())
        m_items = items
        ' On a form shown by ShowDialog this closes it and makes ShowDialog return OK.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub m_btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_btnCancel.Click
        m_items = New CShItem() {}
        DialogResult = DialogResult.Cancel
    End Sub

#End Region

#Region " State "

    ''' <summary>
    ''' Table State (one row: View, Width, Height, Folder) and table Columns (Text, Width).
    ''' </summary>
    Private Shared Function newStateSet() As DataSet
        ' LoadState looks the tables up by these names, in a DataSet built here or read from XML.
        Dim ds As New DataSet("FileDialogState")
        Dim state As DataTable = ds.Tables.Add("State")
        For Each name As String In New String() {"View", "Width", "Height", "Folder"}
            ' Every field is text, so values go to XML and the registry as strings; LoadState
            ' converts them back with Enum.Parse and CInt.
            state.Columns.Add(name, GetType(String))
        Next
        Dim cols As DataTable = ds.Tables.Add("Columns")
        cols.Columns.Add("Text", GetType(String))
        cols.Columns.Add("Width", GetType(String))
        Return ds
    End Function

    Public Function SaveState() As DataSet
        Dim ds As DataSet = newStateSet()
        ' View is written by name, e.g. "Details", and the Desktop folder as "Desktop"; Width and
        ' Height are the form's.
        ds.Tables("State").Rows.Add(browser.View.ToString(), Width.ToString(), Height.ToString(), browser.Folder.Path)
        For Each col As ExpList.ExpListColumn In browser.Columns
            ds.Tables("Columns").Rows.Add(col.Text, col.Width.ToString())
        Next
        Return ds
    End Function

    ''' <summary>
    ''' One value per State field, and Columns as a multi-string of "text|width" entries.
    ''' </summary>
    Public Sub SaveState(ByVal regKey As RegistryKey)
        Dim ds As DataSet = SaveState()
        Dim state As DataRow = ds.Tables("State").Rows(0)
        For Each col As DataColumn In ds.Tables("State").Columns
            ' Each State field becomes a string value of the same name.
            regKey.SetValue(col.ColumnName, state(col).ToString())
        Next
        Dim cols As New List(Of String)
        For Each row As DataRow In ds.Tables("Columns").Rows
            ' Gives e.g. "Size|80"; the registry LoadState splits at the last "|", so a text
            ' holding "|" reads back whole.
            cols.Add(row("Text") & "|" & row("Width"))
        Next
        regKey.SetValue("Columns", cols.ToArray(), RegistryValueKind.MultiString)
    End Sub

    Public Sub LoadState(ByVal xmlFile As String)
        Dim ds As New DataSet
        ' This read is outside the Try of the DataSet overload, so an unreadable file throws
        ' although throwOnError is False.
        ds.ReadXml(xmlFile)
        LoadState(ds, False)
    End Sub

    ''' <summary>
    ''' A missing table or field, a bad value or a folder that no longer exists throws when
    ''' throwOnError is set; otherwise loading stops there quietly, keeping what was applied.
    ''' </summary>
    Public Sub LoadState(ByVal savedState As DataSet, ByVal throwOnError As Boolean)
        Try
            ' A missing State table or row fails here, before anything is applied.
            Dim state As DataRow = savedState.Tables("State").Rows(0)
            browser.View = CType([Enum].Parse(GetType(ExpListView), CStr(state("View"))), ExpListView)
            ' Applied before the folder check, so a missing folder leaves the new view, size and
            ' columns in place.
            Size = New Size(CInt(state("Width")), CInt(state("Height")))
            Dim cols As DataTable = savedState.Tables("Columns")
            ' Without a Columns table the list keeps its current columns.
            If Not cols Is Nothing Then
                browser.Columns.Clear()
                For Each row As DataRow In cols.Rows
                    browser.Columns.Add(New ExpList.ExpListColumn(CStr(row("Text")), CInt(row("Width"))))
                Next
            End If
            Dim folder As String = CStr(state("Folder"))
            ' "Desktop" passes although no folder of that name exists.
            If folder <> CShItem.DesktopPath AndAlso Not Directory.Exists(folder) Then
                Throw New DirectoryNotFoundException(folder)
            End If
            browser.showFolder(New CShItem(folder))
        Catch ex As Exception
            If throwOnError Then Throw
        End Try
    End Sub

    Public Sub LoadState(ByVal savedState As RegistryKey, ByVal throwOnError As Boolean)
        Try
            ' Same shape as SaveState's, so the DataSet overload does the conversion and the
            ' checks.
            Dim ds As DataSet = newStateSet()
            Dim state As DataTable = ds.Tables("State")
            Dim row As DataRow = state.NewRow()
            For Each col As DataColumn In state.Columns
                row(col) = savedState.GetValue(col.ColumnName)
            Next
            state.Rows.Add(row)
            ' A missing value gives Nothing; a value of another kind fails this cast.
            Dim cols As String() = CType(savedState.GetValue("Columns"), String())
            If cols Is Nothing Then
                ' The DataSet overload then keeps the current columns.
                ds.Tables.Remove("Columns")
            Else
                For Each entry As String In cols
                    Dim i As Integer = entry.LastIndexOf("|"c)
                    ' Split at the last "|": "Modified|130" gives "Modified" and "130"; an entry
                    ' without "|" gives -1 and Substring throws.
                    ds.Tables("Columns").Rows.Add(entry.Substring(0, i), entry.Substring(i + 1))
                Next
            End If
            LoadState(ds, throwOnError)
        Catch ex As Exception
            If throwOnError Then Throw
        End Try
    End Sub

#End Region

End Class
