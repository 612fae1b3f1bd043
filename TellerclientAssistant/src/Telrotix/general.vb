Imports System.IO
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports TellerChatLibrary.chatlibrary

Namespace Telrotix
    ''' <summary>
    ''' The connection to the chat server: login, the listener thread that hands every object read
    ''' from the socket to MainForm1 on its own thread, sending, and the chat window that has focus.
    ''' Every writer to the socket holds SyncLock getSocket() while it writes, so the objects of
    ''' two threads never interleave on the wire.
    ''' </summary>
    Public Module general

        Public Enum ConvType
            Chat
        End Enum

        Public Delegate Sub DelServerObject(ByVal obj As Object)
        Public Delegate Sub DelConnectionLost()

        Private socket As Socket
        Private selfLoginID As String
        Private selfPassword As String
        Private frmMain As MainForm1
        Private focusedWindow As ChatForm
        Private randomGen As New Random()

        Public Sub setMainForm(ByVal frm As MainForm1)
            frmMain = frm
        End Sub

        ''' <summary>
        ''' Asks the kiosk service for the chat server's address (the primary URL, then the
        ''' secondary one), connects to the chat port from the settings and logs in. The id and
        ''' password are kept for BackgroundLoginThread. A refused login throws, and the socket
        ''' is closed.
        ''' </summary>
        Public Sub Login(ByVal loginID As String, ByVal password As String)
            selfLoginID = loginID
            selfPassword = password
            Dim serverIP As String
            Try
                serverIP = New Global.Teller_clientAssistant.com.telrotix.KioskService().GetServerIP()
            Catch ex As Exception
                serverIP = New Global.Teller_clientAssistant.net.telrotix.KioskService().GetServerIP()
            End Try
            Dim port As Integer = CInt(System.Configuration.ConfigurationManager.AppSettings("ChatPort"))
            Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            s.Connect(serverIP, port)
            Dim stream As New NetworkStream(s, False)
            Dim bf As New BinaryFormatter()
            bf.Serialize(stream, New ClientRequestCheckLogin(loginID, password))
            Dim answer As SeverResponseCheckLogin = CType(bf.Deserialize(stream), SeverResponseCheckLogin)
            If answer.getstatys() <> "1" Then
                s.Close()
                Throw New UnauthorizedAccessException("Login refused for " & loginID & ": wrong login id or password")
            End If
            socket = s
            Dim listener As New Thread(AddressOf Listen)
            listener.IsBackground = True
            listener.Start(s)
        End Sub

        ''' <summary>
        ''' Reads objects until the socket fails. A socket that was not closed by disconnect is a
        ''' lost connection, which MainForm1 answers by logging in again.
        ''' </summary>
        Private Sub Listen(ByVal state As Object)
            Dim s As Socket = CType(state, Socket)
            Dim stream As New NetworkStream(s, False)
            Dim bf As New BinaryFormatter()
            Try
                Do
                    Dim obj As Object = bf.Deserialize(stream)
                    frmMain.BeginInvoke(New DelServerObject(AddressOf frmMain.OnServerObject), obj)
                Loop
            Catch ex As Exception
            End Try
            If s Is socket Then
                disconnect()
                frmMain.BeginInvoke(New DelConnectionLost(AddressOf frmMain.OnConnectionLost))
            End If
        End Sub

        Public Sub disconnect()
            Dim s As Socket = socket
            socket = Nothing
            If s IsNot Nothing Then s.Close()
        End Sub

        Public Function isConnected() As Boolean
            Return socket IsNot Nothing AndAlso socket.Connected
        End Function

        Public Function getSocket() As Socket
            Return socket
        End Function

        Public Function getSelfLoginID() As String
            Return selfLoginID
        End Function

        Public Function getSelfPassword() As String
            Return selfPassword
        End Function

        ''' <summary>
        ''' Writes one object to the server under the socket's lock.
        ''' </summary>
        Public Sub sendObject(ByVal obj As Object)
            Dim s As Socket = socket
            SyncLock s
                Dim bs As New BufferedStream(New Org.Mentalis.Security.Ssl.SecureNetworkStream(s))
                Call New BinaryFormatter().Serialize(bs, obj)
                bs.Flush()
            End SyncLock
        End Sub

        ''' <summary>
        ''' A chat line leaves with the receiver's login id; the server hands it on with ours.
        ''' </summary>
        Public Sub sendMessage(ByVal receiverID As String, ByVal message As String)
            sendObject(New ServerMessageObject(receiverID, message))
        End Sub

        ''' <summary>
        ''' Opens the transfer window for the contact with no FTP server, so the photos picked in
        ''' the upload window go over the chat connection.
        ''' </summary>
        Public Function sendFileTransferRequest(ByVal receiverID As String, ByVal frmMain As MainForm1) As Boolean
            Dim frm As New Form2("", "", "", selfLoginID, receiverID, frmMain)
            frm.Show()
            Return True
        End Function

        Public Function getRandomNumber() As String
            SyncLock randomGen
                Return randomGen.Next(100000, 1000000).ToString()
            End SyncLock
        End Function

        ''' <summary>
        ''' The DownloadPath setting; a relative one lies under the program's folder.
        ''' </summary>
        Public Function GetDownloadPath() As String
            Dim folder As String = System.Configuration.ConfigurationManager.AppSettings("DownloadPath")
            If Not Path.IsPathRooted(folder) Then folder = Path.Combine(Application.StartupPath, folder)
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        Public Function getfocusedWindow() As ChatForm
            Return focusedWindow
        End Function

        Public Sub setfocusedWindow(ByVal wnd As ChatForm)
            focusedWindow = wnd
        End Sub

    End Module
End Namespace
