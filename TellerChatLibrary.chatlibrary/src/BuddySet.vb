''' <summary>
''' The contact list that the server sends after a login, as the XML of a DataSet.
''' </summary>
<Serializable()> Public Class BuddySet
    Private listaUsuarios As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal usuarios As String)
        listaUsuarios = usuarios
    End Sub
    Public Function getlistaUsuarios() As String
        Return listaUsuarios
    End Function
End Class
