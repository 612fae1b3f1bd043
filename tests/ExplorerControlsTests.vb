Imports System.IO
Imports Microsoft.Win32
Imports Dlg = ExplorerControls.FileDialog

Public Class ExplorerControlsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder; the suffix is
    ''' the first eight characters of the GUID's "N" form.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "ectest_" & Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New()
        ' Every test relies on this fixture: one subfolder and four files that differ in case
        ' ("B.TXT"), in extension, and in having no extension at all.
        Directory.CreateDirectory(Path.Combine(m_dir, "Photos"))
        For Each name As String In New String() {"a.txt", "B.TXT", "c.log", "noext"}
            File.WriteAllText(Path.Combine(m_dir, name), "x")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes files the tests write themselves, such as state.xml.
        Directory.Delete(m_dir, True)
    End Sub

    Private Shared Function getControl(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        ' Find searches all descendants and the first match is taken; if no control has that name,
        ' indexing the empty array throws IndexOutOfRangeException.
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function getList(ByVal d As Dlg) As ListView
        ' This assumes the browser's first child control is its ListView.
        Return CType(d.browser.Controls(0), ListView)
    End Function

    ''' <summary>Types a name into the dialog's box and presses OK.</summary>
    Private Shared Sub typeAndOK(ByVal d As Dlg, ByVal name As String)
        getControl(Of TextBox)(d, "txtFileName").Text = name
        getControl(Of Button)(d, "btnOK").PerformClick()
    End Sub

    Private Shared Function getListed(ByVal d As Dlg) As String()
        ' Item texts come back in list order, so the asserts check the order as well as the
        ' content.
        Return getList(d).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub TreeStartsOnDesktopAndReportsTheSelectedFolder()
        Dim f As New Form
        Dim tree As New ExplorerControls.ExpTree
        f.Controls.Add(tree)
        Dim paths As New List(Of String), names As New List(Of String), starts As New List(Of ExplorerControls.ExpTree.StartDir)
        AddHandler tree.ExpTreeNodeSelected, Sub(p, item)
                                                 paths.Add(p)
                                                 names.Add(item.DisplayName)
                                             End Sub
        AddHandler tree.StartUpDirectoryChanged, Sub(v) starts.Add(v)
        ' This is set before Show, so exactly one StartDir change is recorded, which is what the
        ' first assert expects.
        tree.StartUpDirectory = ExplorerControls.ExpTree.StartDir.Desktop
        f.Show()
        Dim tv As TreeView = CType(tree.Controls(0), TreeView)
        ' Desktop > file system root > each folder of the path, expanded on the way.
        Dim node As TreeNode = tv.Nodes(0).Nodes(1)
        ' Splitting on "/" and dropping empty entries turns "/tmp/ectest_1a2b3c4d/Photos" into
        ' tmp, ectest_1a2b3c4d and Photos; First throws if a level has no node with that exact
        ' text.
        For Each part As String In Path.Combine(m_dir, "Photos").Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
        Next
        ' The asserts expect two selections: Desktop, reported when the tree starts, and then this
        ' node.
        tv.SelectedNode = node
        f.Dispose()
        Assert.Equal({ExplorerControls.ExpTree.StartDir.Desktop}, starts.ToArray())
        Assert.Equal({"Desktop", Path.Combine(m_dir, "Photos")}, paths.ToArray())
        Assert.Equal({"Desktop", "Photos"}, names.ToArray())
    End Sub

    <Fact>
    Public Sub OpenDialogReturnsTheFilesSelectedInTheFilteredList()
        Dim od As New ExplorerControls.OpenFileDialog
        od.Filter = "Text|*.txt|All|*.*"
        od.SelectedFilterIndex = 0
        od.Multiselect = True
        Dim listed As String() = Nothing
        ' ShowDialog blocks until the dialog closes, so a timer on the same message loop drives
        ' the dialog from inside it.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The timer is stopped first so the body runs once, even if it
                               ' takes longer than the interval.
                               t.Stop()
                               Dim d As Dlg = Application.OpenForms.OfType(Of Dlg)().First()
                               Try
                                   ' The listing is read right after this, so OK on a folder name
                                   ' is expected to open the folder rather than accept it.
                                   typeAndOK(d, m_dir)
                                   listed = getListed(d)
                                   For Each lvi As ListViewItem In getList(d).Items
                                       ' Every file is selected and the Photos folder is left out,
                                       ' so the second OK accepts only files.
                                       lvi.Selected = lvi.Text <> "Photos"
                                   Next
                                   getControl(Of Button)(d, "btnOK").PerformClick()
                               Finally
                                   ' Closing here lets ShowDialog return even when a step throws,
                                   ' so the test fails on the assert instead of hanging.
                                   If d.Visible Then d.Close()
                               End Try
                           End Sub
        t.Start()
        Assert.Equal(DialogResult.OK, od.ShowDialog())
        ' Filter index 0 ("*.txt") lists B.TXT, so matching ignores case; c.log and noext are
        ' hidden while the folder stays listed.
        Assert.Equal({"Photos", "a.txt", "B.TXT"}, listed)
        Assert.Equal({Path.Combine(m_dir, "a.txt"), Path.Combine(m_dir, "B.TXT")}, od.FileNames)
        Assert.Equal(Path.Combine(m_dir, "a.txt"), od.FileName)
    End Sub

    <Fact>
    Public Sub FilterEntriesChooseTheListedFiles()
        Using d As New Dlg
            ' Patterns inside one entry are separated by ";", and "*.LOG" is expected to match
            ' c.log.
            d.Filter = "Logs|*.LOG;*.txt|All|*.*"
            d.Show()
            typeAndOK(d, m_dir)
            ' Before any filter index is set, everything is listed, including noext.
            Assert.Equal({"Photos", "a.txt", "B.TXT", "c.log", "noext"}, getListed(d))
            d.SelectedFilterIndex = 0
            Assert.Equal({"Photos", "a.txt", "B.TXT", "c.log"}, getListed(d))
            d.SelectedFilterIndex = 1
            Assert.Equal({"Photos", "a.txt", "B.TXT", "c.log", "noext"}, getListed(d))
        End Using
    End Sub

    <Fact>
    Public Sub SaveDialogAppendsTheActiveFiltersFirstExtension()
        Using d As New Dlg
            d.Type = ExplorerControls.DialogType.Save
            d.Filter = "Text|*.txt;*.log|All|*.*"
            d.SelectedFilterIndex = 0
            d.Show()
            Dim cancel As Button = getControl(Of Button)(d, "btnCancel")
            ' The Cancel button's screen rectangle, mapped back to dialog coordinates, must lie
            ' within the client area in Save mode.
            Assert.True(d.ClientRectangle.Contains(d.RectangleToClient(cancel.RectangleToScreen(cancel.ClientRectangle))))
            typeAndOK(d, Path.Combine(m_dir, "report"))
            ' "report" has no extension, so the first pattern of entry 0 supplies ".txt"; "*.log"
            ' is not used.
            Assert.Equal(Path.Combine(m_dir, "report.txt"), d.FileName)
            typeAndOK(d, Path.Combine(m_dir, "report.csv"))
            ' An extension that is already there is kept, even one outside the filter.
            Assert.Equal(Path.Combine(m_dir, "report.csv"), d.FileName)
            d.SelectedFilterIndex = 1
            typeAndOK(d, Path.Combine(m_dir, "report"))
            ' While the "*.*" entry is active, nothing is appended.
            Assert.Equal(Path.Combine(m_dir, "report"), d.FileName)
            d.SelectedFilterIndex = 0
            d.Append = False
            typeAndOK(d, Path.Combine(m_dir, "report"))
            Assert.Equal(Path.Combine(m_dir, "report"), d.FileName)
        End Using
    End Sub

    <Fact>
    Public Sub StateRoundTripsThroughXmlAndRegistry()
        Using d As New Dlg, fromXml As New Dlg, fromReg As New Dlg
            d.Show()
            typeAndOK(d, m_dir)
            ' The view, columns, width and size are changed so the saved state differs from a
            ' fresh dialog's defaults.
            d.browser.View = ExplorerControls.ExpListView.Details
            d.browser.Columns.RemoveAt(2)
            d.browser.Columns(0).Width = 321
            d.Size = New Size(700, 500)
            Dim saved As DataSet = d.SaveState()
            Dim xmlFile As String = Path.Combine(m_dir, "state.xml")
            saved.WriteXml(xmlFile)
            fromXml.LoadState(xmlFile)
            ' Comparing the GetXml output of both states checks the whole round trip at once.
            Assert.Equal(saved.GetXml(), fromXml.SaveState().GetXml())
            Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\ExplorerControlsTests")
            Try
                d.SaveState(key)
                fromReg.LoadState(key, True)
            Finally
                key.Close()
                ' Deleting the key tree in Finally leaves nothing under HKCU, even when saving or
                ' loading throws.
                Registry.CurrentUser.DeleteSubKeyTree("Software\ExplorerControlsTests")
            End Try
            Assert.Equal(saved.GetXml(), fromReg.SaveState().GetXml())
            Assert.Contains("<Folder>" & m_dir & "</Folder>", saved.GetXml())
        End Using
    End Sub

    <Fact>
    Public Sub LoadingAStateWhoseFolderIsGoneThrowsOnlyWhenAsked()
        Using d As New Dlg
            Dim state As DataSet = d.SaveState()
            ' The "State" table's single row has its "Folder" value replaced with a path that is
            ' never created.
            state.Tables("State").Rows(0)("Folder") = Path.Combine(m_dir, "gone")
            ' Passing False tolerates the missing folder; passing True makes the same state throw.
            d.LoadState(state, False)
            Assert.Throws(Of DirectoryNotFoundException)(Sub() d.LoadState(state, True))
        End Using
    End Sub

End Class
