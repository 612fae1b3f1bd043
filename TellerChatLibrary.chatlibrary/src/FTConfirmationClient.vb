''' <summary>
''' Asks a contact to accept one file. The receiver id names the contact on the way out and the
''' sender on the way in.
''' </summary>
<Serializable()> Public Class FTConfirmationClient
    Private key As String
    Private status As String
    Private fileName As String
    Private filePath As String
    Private receiverID As String
    Private upFolder As String
    Private fileCount As Integer
    Private fileSize As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal k As String, ByVal stat As String, ByVal fname As String, ByVal fpath As String, ByVal rid As String, ByVal ufolder As String, ByVal fcount As Integer, ByVal fsize As String)
        key = k
        status = stat
        fileName = fname
        filePath = fpath
        receiverID = rid
        upFolder = ufolder
        fileCount = fcount
        fileSize = fsize
    End Sub
    Public Function getKey() As String
        Return key
    End Function
    Public Function getStatus() As String
        Return status
    End Function
    Public Function getFileName() As String
        Return fileName
    End Function
    Public Function getFilePath() As String
        Return filePath
    End Function
    Public Function getReceiverID() As String
        Return receiverID
    End Function
    Public Function getUpFolder() As String
        Return upFolder
    End Function
    Public Function getFileCount() As Integer
        Return fileCount
    End Function
    Public Function getFileSize() As String
        Return fileSize
    End Function
End Class
