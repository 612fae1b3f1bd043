' Stand-in for the Telrotix chat server: checks each login against users.csv, sends the contact list
' (BuddySet) and the order types (MasterDetails), tells the others who comes and goes (ClientStatus)
' and relays every message that names a peer, with the peer's login id replaced by the sender's.
Public Class ChatServer
    Private users As DataTable
    Private orderTypes As DataTable
    Private online As New Dictionary(Of String, ChatConnection)(StringComparer.OrdinalIgnoreCase)
    ' Sharer's login id -> login ids of those who view that sharer's desktop.
    Private viewers As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    Private stateLock As New Object

    Public Sub New(ByVal userTable As DataTable, ByVal orderTypeTable As DataTable)
        users = userTable
        orderTypes = orderTypeTable
    End Sub

    Public Sub run(ByVal address As IPAddress, ByVal port As Integer)
        Dim listener As New TcpListener(address, port)
        listener.Start()
        Log("chat server listening on " & address.ToString() & ":" & port)
        Do
            Dim worker As New Thread(AddressOf serve)
            worker.IsBackground = True
            worker.Start(New ChatConnection(listener.AcceptTcpClient()))
        Loop
    End Sub

    Private Sub serve(ByVal state As Object)
        Dim conn As ChatConnection = state
        Try
            Dim request As ClientRequestCheckLogin = TryCast(conn.receive(), ClientRequestCheckLogin)
            If request IsNot Nothing AndAlso login(conn, request) Then
                Do
                    relay(conn, conn.receive())
                Loop
            End If
        Catch ex As Exception
            ' The client disconnected (that is its logout) or sent something unreadable.
        End Try
        logout(conn)
    End Sub

    Private Function userRows(ByVal loginID As String) As List(Of DataRow)
        Dim rows As New List(Of DataRow)
        For Each row As DataRow In users.Rows
            If String.Equals(row("LoginId"), loginID, StringComparison.OrdinalIgnoreCase) Then rows.Add(row)
        Next
        Return rows
    End Function

    Private Function login(ByVal conn As ChatConnection, ByVal request As ClientRequestCheckLogin) As Boolean
        Dim rows As List(Of DataRow) = userRows(request.getLoginID())
        If rows.Count = 0 OrElse Not String.Equals(rows(0)("Password"), request.getPassword()) Then
            conn.send(New SeverResponseCheckLogin(request.getLoginID(), "0"))
            Log("login refused: " & request.getLoginID())
            Return False
        End If
        Dim loginID As String = rows(0)("LoginId")
        conn.setUser(loginID, CInt(rows(0)("ClientId")))
        SyncLock stateLock
            Dim old As ChatConnection = Nothing
            online.TryGetValue(loginID, old)
            online(loginID) = conn
            conn.send(New SeverResponseCheckLogin(loginID, "1"))
            conn.send(New BuddySet(buddyXml(rows)))
            conn.send(New MasterDetails(toXml(orderTypes.Copy())))
            If old IsNot Nothing Then
                old.close()
            Else
                For Each other As ChatConnection In online.Values
                    If other IsNot conn Then other.send(New ClientStatus(conn.getClientID(), True))
                Next
            End If
            Log(loginID & " logged in" & If(old IsNot Nothing, " again (old connection closed)", "") & "; online: " & String.Join(", ", online.Keys))
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' The contact list: every user's row in each company of the logging-in user, with Estado 1 for
    ''' those connected now. The columns and their order are what BuddyListProcessor reads.
    ''' </summary>
    Private Function buddyXml(ByVal ownRows As List(Of DataRow)) As String
        Dim companies As New List(Of String)
        For Each row As DataRow In ownRows
            companies.Add(row("CompanyName"))
        Next
        Dim table As New DataTable("Buddies")
        table.Columns.Add("ClientId", GetType(Integer))
        table.Columns.Add("LoginId", GetType(String))
        table.Columns.Add("CompanyName", GetType(String))
        table.Columns.Add("RoleName", GetType(String))
        table.Columns.Add("Estado", GetType(Integer))
        table.Columns.Add("RoleId", GetType(Integer))
        table.Columns.Add("PrimaryCompany", GetType(Integer))
        For Each row As DataRow In users.Rows
            If companies.Contains(row("CompanyName")) Then
                table.Rows.Add(CInt(row("ClientId")), row("LoginId"), row("CompanyName"), row("RoleName"),
                               If(online.ContainsKey(row("LoginId")), 1, 0), CInt(row("RoleId")), CInt(row("PrimaryCompany")))
            End If
        Next
        Return toXml(table)
    End Function

    Private Function toXml(ByVal table As DataTable) As String
        Dim ds As New DataSet()
        ds.Tables.Add(table)
        Dim writer As New StringWriter()
        ds.WriteXml(writer, XmlWriteMode.WriteSchema)
        Return writer.ToString()
    End Function

    ''' <summary>
    ''' Sends a copy of the message to the peer it names, with the sender's login id in the peer's
    ''' place. Messages to a peer who is not connected are dropped.
    ''' </summary>
    Private Sub relay(ByVal conn As ChatConnection, ByVal message As Object)
        Dim sender As String = conn.getLoginID()
        Dim peer As String
        Dim outgoing As Object
        Dim quiet As Boolean = False
        If TypeOf message Is ServerMessageObject Then
            Dim m As ServerMessageObject = message
            peer = m.getSenderID()
            outgoing = New ServerMessageObject(sender, m.getMessage())
        ElseIf TypeOf message Is FTConfirmationClient Then
            Dim m As FTConfirmationClient = message
            peer = m.getReceiverID()
            outgoing = New FTConfirmationClient(m.getKey(), m.getStatus(), m.getFileName(), m.getFilePath(), sender, m.getUpFolder(), m.getFileCount(), m.getFileSize())
        ElseIf TypeOf message Is CustomFile Then
            Dim m As CustomFile = message
            peer = m.getReceiverID()
            outgoing = New CustomFile(m.getKey(), m.getFileType(), m.getBytes(), sender)
            quiet = (m.getFileType() = "1")
        ElseIf TypeOf message Is FTAcceptStatusClient Then
            Dim m As FTAcceptStatusClient = message
            peer = m.getSenderID()
            outgoing = New FTAcceptStatusClient(m.getKey(), m.getStatus(), sender, m.getFilePath())
        ElseIf TypeOf message Is FTCompleteStatusClient Then
            Dim m As FTCompleteStatusClient = message
            peer = m.getSenderID()
            outgoing = New FTCompleteStatusClient(m.getKey(), sender)
        ElseIf TypeOf message Is VNCInitiate Then
            peer = CType(message, VNCInitiate).getRemoteUserid()
            outgoing = New VNCInitiate(sender)
        ElseIf TypeOf message Is VNCInitiateNoPrompt Then
            Dim m As VNCInitiateNoPrompt = message
            peer = m.getRemoteUserID()
            outgoing = New VNCInitiateNoPrompt(sender, m.getPassword())
        ElseIf TypeOf message Is VNCInitiateResponse Then
            Dim m As VNCInitiateResponse = message
            peer = m.getRemoteUserID()
            outgoing = New VNCInitiateResponse(m.getResponseMessage(), sender)
        ElseIf TypeOf message Is ServerVNCViewerData Then
            Dim m As ServerVNCViewerData = message
            peer = m.getSenderID()
            outgoing = New ServerVNCViewerData(sender, m.getVncData())
            quiet = Not remember(sender, peer, True)
        ElseIf TypeOf message Is VNCTerminate Then
            peer = CType(message, VNCTerminate).getRemoteUserID()
            outgoing = New VNCTerminate(sender)
            remember(peer, sender, False)
        ElseIf TypeOf message Is VNCViewerTerminate Then
            peer = CType(message, VNCViewerTerminate).getRemoteUserID()
            outgoing = New VNCViewerTerminate(sender)
            remember(sender, peer, False)
        Else
            Log("ignored " & If(message Is Nothing, "Nothing", message.GetType().Name) & " from " & sender)
            Return
        End If

        Dim target As ChatConnection = Nothing
        SyncLock stateLock
            If peer IsNot Nothing Then online.TryGetValue(peer, target)
        End SyncLock
        If target Is Nothing Then
            Log("dropped " & message.GetType().Name & " from " & sender & " to " & peer & " (not online)")
            Return
        End If
        target.send(outgoing)
        If Not quiet Then Log(message.GetType().Name & " " & sender & " -> " & target.getLoginID())
    End Sub

    ''' <summary>
    ''' Records (watching True) or forgets that viewer views sharer's desktop. True when it changed.
    ''' </summary>
    Private Function remember(ByVal sharer As String, ByVal viewer As String, ByVal watching As Boolean) As Boolean
        If viewer Is Nothing Then Return False
        SyncLock stateLock
            Dim list As List(Of String) = Nothing
            If Not viewers.TryGetValue(sharer, list) Then
                list = New List(Of String)
                viewers(sharer) = list
            End If
            Dim known As Integer = list.FindIndex(Function(v) String.Equals(v, viewer, StringComparison.OrdinalIgnoreCase))
            If watching AndAlso known < 0 Then
                list.Add(viewer)
                Return True
            ElseIf Not watching AndAlso known >= 0 Then
                list.RemoveAt(known)
                Return True
            End If
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' The connection closed: unless a newer login replaced it, the others hear the user went offline
    ''' and whoever viewed the user's desktop gets ServerVNCViewerTerminate.
    ''' </summary>
    Private Sub logout(ByVal conn As ChatConnection)
        conn.close()
        Dim loginID As String = conn.getLoginID()
        If loginID Is Nothing Then Return
        SyncLock stateLock
            Dim current As ChatConnection = Nothing
            If Not online.TryGetValue(loginID, current) OrElse current IsNot conn Then Return
            online.Remove(loginID)
            For Each other As ChatConnection In online.Values
                other.send(New ClientStatus(conn.getClientID(), False))
            Next
            Dim list As List(Of String) = Nothing
            If viewers.TryGetValue(loginID, list) Then
                For Each viewer As String In list
                    Dim target As ChatConnection = Nothing
                    If online.TryGetValue(viewer, target) Then
                        target.send(New ServerVNCViewerTerminate(loginID))
                        Log("ServerVNCViewerTerminate " & loginID & " -> " & viewer)
                    End If
                Next
                viewers.Remove(loginID)
            End If
            For Each watched As List(Of String) In viewers.Values
                watched.RemoveAll(Function(v) String.Equals(v, loginID, StringComparison.OrdinalIgnoreCase))
            Next
            Log(loginID & " logged out; online: " & String.Join(", ", online.Keys))
        End SyncLock
    End Sub
End Class

''' <summary>
''' One client's connection: BinaryFormatter objects one after another, sends serialized under a
''' lock of their own.
''' </summary>
Public Class ChatConnection
    Private client As TcpClient
    Private stream As NetworkStream
    Private formatter As New BinaryFormatter()
    Private sendLock As New Object
    Private loginID As String
    Private clientID As Integer

    Public Sub New(ByVal tcp As TcpClient)
        client = tcp
        stream = tcp.GetStream()
    End Sub
    Public Sub setUser(ByVal lid As String, ByVal cid As Integer)
        loginID = lid
        clientID = cid
    End Sub
    Public Function getLoginID() As String
        Return loginID
    End Function
    Public Function getClientID() As Integer
        Return clientID
    End Function
    Public Function receive() As Object
        Return New BinaryFormatter().Deserialize(stream)
    End Function
    Public Sub send(ByVal message As Object)
        SyncLock sendLock
            Try
                formatter.Serialize(stream, message)
            Catch ex As Exception
                close()
            End Try
        End SyncLock
    End Sub
    Public Sub close()
        client.Close()
    End Sub
End Class
