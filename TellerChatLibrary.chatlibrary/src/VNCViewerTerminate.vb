''' <summary>
''' Serializable carrier of one remote user ID; after the empty constructor, getRemoteUserID returns
''' Nothing.
''' </summary>
<Serializable()> Public Class VNCViewerTerminate
    Private remoteUserID As String

    Public Sub New()

    End Sub
   
    Public Sub New(ByVal remoteuid As String)
        remoteUserID = remoteuid
    End Sub
    Public Function getRemoteUserID() As String
        Return remoteUserID
    End Function
End Class
