Imports System.IO

''' <summary>
''' One item of the file system as the controls show it: a folder, a file, or the virtual Desktop,
''' whose path is "Desktop" and whose folders are the home folder and the file system root.
''' </summary>
Public Class CShItem

    Friend Const DesktopPath As String = "Desktop"

    Private m_path As String
    Private m_isFolder As Boolean

    ''' <summary>
    ''' The item at a path; "Desktop" gives the virtual Desktop, any other path a folder when a
    ''' folder of that name exists, else a file.
    ''' </summary>
    Public Sub New(ByVal path As String)
        m_path = path
        m_isFolder = (path = DesktopPath) OrElse Directory.Exists(path)
    End Sub

    ''' <summary>
    ''' The last part of the path, or the whole path where it has none (the root "/").
    ''' </summary>
    Public ReadOnly Property DisplayName() As String
        Get
            If m_path = DesktopPath Then Return DesktopPath
            Dim name As String = System.IO.Path.GetFileName(m_path.TrimEnd(System.IO.Path.DirectorySeparatorChar))
            If name = "" Then Return m_path
            Return name
        End Get
    End Property

    Public ReadOnly Property Path() As String
        Get
            Return m_path
        End Get
    End Property

    Public ReadOnly Property IsFolder() As Boolean
        Get
            Return m_isFolder
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return DisplayName
    End Function

    Friend Shared Function getHomePath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
    End Function

    ''' <summary>
    ''' The folder a name typed while this item is shown is taken from: the home folder for the
    ''' Desktop, the item's own path otherwise.
    ''' </summary>
    Friend Function getFileSystemPath() As String
        If m_path = DesktopPath Then Return getHomePath()
        Return m_path
    End Function

    ''' <summary>
    ''' Subfolders sorted by name; a folder that cannot be read has none.
    ''' </summary>
    Friend Function getFolders(ByVal showHidden As Boolean) As CShItem()
        If m_path = DesktopPath Then
            Return New CShItem() {New CShItem(getHomePath()), New CShItem(System.IO.Path.GetPathRoot(getHomePath()))}
        End If
        Try
            Return getItems(Directory.GetDirectories(m_path), showHidden)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return New CShItem() {}
        End Try
    End Function

    Friend Function getFiles(ByVal showHidden As Boolean) As CShItem()
        If m_path = DesktopPath Then Return New CShItem() {}
        Try
            Return getItems(Directory.GetFiles(m_path), showHidden)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return New CShItem() {}
        End Try
    End Function

    Private Shared Function getItems(ByVal paths As String(), ByVal showHidden As Boolean) As CShItem()
        Array.Sort(paths, StringComparer.OrdinalIgnoreCase)
        Dim items As New List(Of CShItem)
        For Each p As String In paths
            If showHidden OrElse Not isHidden(p) Then items.Add(New CShItem(p))
        Next
        Return items.ToArray()
    End Function

    Private Shared Function isHidden(ByVal path As String) As Boolean
        If System.IO.Path.GetFileName(path).StartsWith(".") Then Return True
        Try
            Return (File.GetAttributes(path) And FileAttributes.Hidden) = FileAttributes.Hidden
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return False
        End Try
    End Function

End Class
