''' <summary>
''' Serializable carrier of one remote user ID, set only through the one-argument constructor and
''' otherwise Nothing.
''' </summary>
<Serializable()> Public Class VNCTerminate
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
