''' <summary>
''' A chat line. It leaves a client with the receiver's login id and arrives with the sender's.
''' </summary>
<Serializable()> Public Class ServerMessageObject
    Private senderID As String
    Private message As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal sid As String, ByVal msg As String)
        senderID = sid
        message = msg
    End Sub
    Public Function getSenderID() As String
        Return senderID
    End Function
    Public Function getMessage() As String
        Return message
    End Function
End Class
