''' <summary>
''' One record of a file sent over the chat connection: type "0" open, "1" data, "2" close,
''' "4" all files sent.
''' </summary>
<Serializable()> Public Class CustomFile
    Private key As String
    Private fileType As String
    Private fileBytes() As Byte
    Private receiverID As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal k As String, ByVal tpe As String, ByVal fbytes() As Byte, ByVal rid As String)
        key = k
        fileType = tpe
        fileBytes = fbytes
        receiverID = rid
    End Sub
    Public Function getKey() As String
        Return key
    End Function
    Public Function getFileType() As String
        Return fileType
    End Function
    Public Function getBytes() As Byte()
        Return fileBytes
    End Function
    Public Function getReceiverID() As String
        Return receiverID
    End Function
End Class
