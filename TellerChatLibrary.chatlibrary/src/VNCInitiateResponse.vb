''' <summary>
''' Serializable pair of a response message and a remote user ID; the constructor takes the message
''' first and the ID second, and the empty constructor leaves both Nothing.
''' </summary>
<Serializable()> Public Class VNCInitiateResponse
    Private remoteUserID As String
    Private responseMessage As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal responsemsg As String, ByVal remoteuid As String)
        remoteUserID = remoteuid
        responseMessage = responsemsg
    End Sub
    Public Function getRemoteUserID() As String
        Return remoteUserID
    End Function
    Public Function getResponseMessage() As String
        Return responseMessage
    End Function


End Class
