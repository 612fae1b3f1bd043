''' <summary>
''' Tells the sender that the receiver has all the files of the transfer.
''' </summary>
<Serializable()> Public Class FTCompleteStatusClient
    Private key As String
    Private senderID As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal k As String, ByVal sid As String)
        key = k
        senderID = sid
    End Sub
    Public Function getKey() As String
        Return key
    End Function
    Public Function getSenderID() As String
        Return senderID
    End Function
End Class
