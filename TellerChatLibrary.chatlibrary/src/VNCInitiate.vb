''' <summary>
''' Serializable carrier of one remote user ID; the empty constructor leaves getRemoteUserid
''' returning Nothing.
''' </summary>
<Serializable()> Public Class VNCInitiate
    Private remoteUserID As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal remoteuid As String)
        remoteUserID = remoteuid


    End Sub
    Public Function getRemoteUserid() As String
        Return remoteUserID
    End Function
End Class
