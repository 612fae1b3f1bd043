Imports System.IO
Imports System.Net

''' <summary>
''' The FTP connection of the upload windows: log in, make and enter folders, and upload a file
''' into the current remote folder. Every command is its own passive FtpWebRequest; the current
''' folder is kept here, relative to the login folder.
''' </summary>
Public Class clsftp
    Private host As String
    Private address As String
    Private user As String
    Private password As String
    Private port As Integer
    Private remotePath As String = ""

    Public Sub New(ByVal host As String, ByVal address As String, ByVal user As String, ByVal password As String, ByVal port As Integer)
        Me.host = host
        Me.address = address
        Me.user = user
        Me.password = password
        Me.port = port
    End Sub

    Private Function getRequest(ByVal name As String, ByVal method As String) As FtpWebRequest
        Dim req As FtpWebRequest = CType(WebRequest.Create("ftp://" & address & ":" & port & "/" & remotePath & name), FtpWebRequest)
        req.Credentials = New NetworkCredential(user, password)
        req.UsePassive = True
        req.KeepAlive = False
        req.Proxy = Nothing
        req.Method = method
        Return req
    End Function

    ''' <summary>
    ''' True when the server takes the user and password (a listing of the current folder works).
    ''' </summary>
    Public Function Login() As Boolean
        Try
            getRequest("", WebRequestMethods.Ftp.ListDirectory).GetResponse().Close()
            Return True
        Catch ex As WebException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Makes the folder in the current remote folder; False when the server refuses, as it does
    ''' for a folder that already exists.
    ''' </summary>
    Public Function CreateDirectory(ByVal name As String) As Boolean
        Try
            getRequest(name, WebRequestMethods.Ftp.MakeDirectory).GetResponse().Close()
            Return True
        Catch ex As WebException
            Return False
        End Try
    End Function

    Public Sub ChangeDirectory(ByVal name As String)
        remotePath = remotePath & name & "/"
    End Sub

    ''' <summary>
    ''' Uploads the local file under its own name into the current remote folder. With bResume
    ''' set, only the part past the remote file's present size is sent and appended.
    ''' </summary>
    Public Sub UploadFile1(ByVal localPath As String, ByVal bResume As Boolean)
        Dim name As String = Path.GetFileName(localPath)
        Dim offset As Long = 0
        If bResume Then
            Try
                Using resp As FtpWebResponse = CType(getRequest(name, WebRequestMethods.Ftp.GetFileSize).GetResponse(), FtpWebResponse)
                    offset = resp.ContentLength
                End Using
            Catch ex As WebException
                offset = 0
            End Try
        End If
        Dim req As FtpWebRequest = getRequest(name, If(offset > 0, WebRequestMethods.Ftp.AppendFile, WebRequestMethods.Ftp.UploadFile))
        req.UseBinary = True
        Using source As FileStream = File.OpenRead(localPath)
            source.Seek(offset, SeekOrigin.Begin)
            Using target As Stream = req.GetRequestStream()
                source.CopyTo(target)
            End Using
        End Using
        req.GetResponse().Close()
    End Sub
End Class
