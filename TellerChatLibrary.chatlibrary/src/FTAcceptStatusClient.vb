''' <summary>
''' The answer to FTConfirmationClient: status "1" accepts the file, "0" declines it.
''' </summary>
<Serializable()> Public Class FTAcceptStatusClient
    Private key As String
    Private status As String
    Private senderID As String
    Private filePath As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal k As String, ByVal stat As String, ByVal sid As String, ByVal fpath As String)
        key = k
        status = stat
        senderID = sid
        filePath = fpath
    End Sub
    Public Function getKey() As String
        Return key
    End Function
    Public Function getStatus() As String
        Return status
    End Function
    Public Function getSenderID() As String
        Return senderID
    End Function
    Public Function getFilePath() As String
        Return filePath
    End Function
End Class
