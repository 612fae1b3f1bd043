''' <summary>
''' Serializable carrier of a remote user ID and a password; the constructor takes the user ID
''' first, then the password, and the empty constructor leaves both Nothing.
''' </summary>
<Serializable()> Public Class VNCInitiateNoPrompt
    Private password As String
    Private remoteUserID As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal remoteuid As String, ByVal pass As String)
        password = pass
        remoteUserID = remoteuid
        
    End Sub
    Public Function getPassword() As String
        Return password
    End Function
    Public Function getRemoteUserID() As String
        Return remoteUserID
    End Function


End Class
