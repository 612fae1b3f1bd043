' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.DirListBox (the VB6 compatibility library,
' which is not to be had here). A ListBox of a folder's subfolders: each item is a subfolder's full
' path, shown by its name. Setting Path lists that folder's subfolders. When the user clicks a
' folder, SelectedItem and Path both name it (full path) while the MouseUp handlers run, and then
' the list moves into that folder. A way up is left to the caller (Retrievefoto's Browse button).
Imports System.IO
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class DirListBox
        Inherits ListBox

        Private m_Path As String

        ''' <summary>
        ''' Starts in the current directory, as the VB6 control does.
        ''' </summary>
        Public Sub New()
            Path = Directory.GetCurrentDirectory()
        End Sub

        ''' <summary>
        ''' The folder whose subfolders are listed. Setting it lists the subfolders of the new
        ''' folder; a folder that does not exist throws DirectoryNotFoundException.
        ''' </summary>
        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                fillList(System.IO.Path.GetFullPath(value))
            End Set
        End Property

        ''' <summary>
        ''' A click on a folder makes it the Path before the MouseUp handlers run, so they find it in
        ''' both SelectedItem and Path; after them the list shows that folder's subfolders.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Dim clicked As String = Nothing
            If e.Button = MouseButtons.Left AndAlso SelectedIndex >= 0 AndAlso IndexFromPoint(e.Location) = SelectedIndex Then
                clicked = CStr(SelectedItem)
                m_Path = clicked
            End If
            MyBase.OnMouseUp(e)
            If clicked IsNot Nothing Then
                fillList(clicked)
            End If
        End Sub

        ''' <summary>
        ''' Shows each item, a full path, by the folder's name.
        ''' </summary>
        Protected Overrides Sub OnFormat(ByVal e As ListControlConvertEventArgs)
            MyBase.OnFormat(e)
            Dim folder As String = TryCast(e.ListItem, String)
            If folder IsNot Nothing Then
                e.Value = System.IO.Path.GetFileName(folder)
            End If
        End Sub

        Private Sub fillList(ByVal folder As String)
            Dim subfolders() As String = Directory.GetDirectories(folder)
            Array.Sort(subfolders, StringComparer.OrdinalIgnoreCase)
            m_Path = folder
            BeginUpdate()
            Items.Clear()
            Items.AddRange(subfolders)
            EndUpdate()
        End Sub

    End Class

End Namespace
