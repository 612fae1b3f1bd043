Imports System.IO
Imports System.Threading
Imports TellerChatLibrary.chatlibrary
Imports Teller_clientAssistant.Telrotix

''' <summary>
''' The main window: login, the company's contacts by role, the toolbar, and the handling of
''' every object that the server sends (handed over by general's listener on this form's thread).
''' </summary>
Public Class MainForm1

    Public BuddyProcessorObj As New BuddyListProcessor()
    Public abortBackgroundLoginThread As Boolean
    Public receiverfrmshowflg As Boolean
    ''' <summary>
    ''' The window that last offered files over the chat connection (Form2 or FormUpload, set in
    ''' their sendFilewithoutip); the contact's answers and the completion go to it.
    ''' </summary>
    Public transferForm As Object

    Private buddyTree As BuddyTreeManager
    Private chatWindows As New Hashtable
    Private receiverForms As New Hashtable
    Private loggedOut As Boolean = True

    ' Remote desktop: the user whose desktop this client views, its viewer window, and the
    ' viewer this client shares its own screen with.
    Private vncViewedUser As String
    Private vncViewer As Form
    Private vncSharingTo As String
    Private vncShareThread As Thread

    Public Delegate Sub DelStatusBarText(ByVal text As String, ByVal kind As Integer)
    Public Delegate Sub DelPostLoginAttempt()

    Private Sub MainForm1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        buddyTree = New BuddyTreeManager(Me)
        general.setMainForm(Me)
        ' An item that does not fit is clicked in the overflow menu, which raises its own event. The
        ' menu is closed first: Logout disables the toolbar, and the menu would then stay open.
        AddHandler ToolStrip1.OverflowButton.DropDown.ItemClicked, Sub(menu, clicked)
                                                                       ToolStrip1.OverflowButton.HideDropDown()
                                                                       ToolStrip1_ItemClicked(clicked.ClickedItem.Name)
                                                                   End Sub
    End Sub

#Region "Login and logout"

    Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try
            general.Login(txtLoginID.Text, txtPassword.Text)
            PostLoginAttempt()
        Catch ex As Exception
            SetStatusBarText(ex.Message, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Called once the server accepted the login, from the Login button or from
    ''' BackgroundLoginThread; the buddy set that follows fills the company list.
    ''' </summary>
    Public Sub PostLoginAttempt()
        If InvokeRequired Then
            Invoke(New DelPostLoginAttempt(AddressOf PostLoginAttempt))
            Return
        End If
        loggedOut = False
        ShowLoginBoxes(False)
        SetStatusBarText("Logged in as " & general.getSelfLoginID(), 0)
    End Sub

    Private Sub ShowLoginBoxes(ByVal show As Boolean)
        For Each c As Control In New Control() {lblLoginID, txtLoginID, lblPassword, txtPassword, btnLogin}
            c.Visible = show
        Next
        cmbCompanies.Visible = Not show
        trBuddies.Visible = Not show
        ToolStrip1.Enabled = Not show
    End Sub

    ''' <summary>
    ''' Disconnects, closes the chat windows, shows the logout message and brings the login
    ''' boxes back.
    ''' </summary>
    Public Sub Logout()
        loggedOut = True
        abortBackgroundLoginThread = True
        StopSharing()
        CloseViewer()
        general.disconnect()
        For Each wnd As ChatForm In New ArrayList(chatWindows.Values)
            wnd.Close()
        Next
        chatWindows.Clear()
        trBuddies.Nodes.Clear()
        cmbCompanies.Items.Clear()
        ShowLoginBoxes(True)
        SetStatusBarText("Logged out", 0)
        Dim frm As New LogoutForm()
        frm.setMessage("You have been logged out.")
        frm.Show()
        frm.setWindowLocation(frm.Width, frm.Height)
    End Sub

    ''' <summary>
    ''' The connection dropped without a logout: log in again in the background.
    ''' </summary>
    Public Sub OnConnectionLost()
        If loggedOut Then Return
        SetStatusBarText("Connection lost; logging in again", 1)
        abortBackgroundLoginThread = False
        Dim relogin As New Thread(AddressOf New BackgroundLoginThread(Me).Start)
        relogin.IsBackground = True
        relogin.Start()
    End Sub

    ''' <summary>
    ''' kind 0 is information, 1 an error (shown in red).
    ''' </summary>
    Public Sub SetStatusBarText(ByVal text As String, ByVal kind As Integer)
        If InvokeRequired Then
            BeginInvoke(New DelStatusBarText(AddressOf SetStatusBarText), text, kind)
            Return
        End If
        lblStatus.Text = text
        lblStatus.ForeColor = If(kind = 1, Color.Red, SystemColors.ControlText)
    End Sub

#End Region

#Region "Contacts"

    Private Sub cmbCompanies_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCompanies.SelectedIndexChanged
        If cmbCompanies.SelectedItem IsNot Nothing Then buddyTree.LoadDataToTree(cmbCompanies.SelectedItem.ToString())
    End Sub

    Private Sub trBuddies_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles trBuddies.NodeMouseDoubleClick
        If BuddyProcessorObj.isValidMemberNode(CStr(e.Node.Tag)) Then
            Dim wnd As ChatForm = getChatWindow(e.Node.Text)
            wnd.RestoreAndActivateForm_Focus()
            wnd.Activate()
        End If
    End Sub

    ''' <summary>
    ''' The contact's chat window, opened and shown when there is none.
    ''' </summary>
    Private Function getChatWindow(ByVal contact As String) As ChatForm
        Dim wnd As ChatForm = CType(chatWindows(contact), ChatForm)
        If wnd Is Nothing Then
            wnd = New ChatForm(contact, Me, general.ConvType.Chat)
            chatWindows(contact) = wnd
            wnd.Show()
        End If
        Return wnd
    End Function

    Public Sub removeChatWnd(ByVal wnd As ChatForm)
        If chatWindows(wnd.getSenderID()) Is wnd Then chatWindows.Remove(wnd.getSenderID())
    End Sub

    ''' <summary>
    ''' The selected contact's login id, or "" when the selection is not a member node.
    ''' </summary>
    Private Function selectedContact() As String
        Dim node As TreeNode = trBuddies.SelectedNode
        If node IsNot Nothing AndAlso BuddyProcessorObj.isValidMemberNode(CStr(node.Tag)) Then Return node.Text
        Return ""
    End Function

    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        ToolStrip1_ItemClicked(e.ClickedItem.Name)
    End Sub

    Public Sub ToolStrip1_ItemClicked(ByVal name As String)
        Select Case name
            Case "FileTransfer"
                Dim settings As Specialized.NameValueCollection = System.Configuration.ConfigurationManager.AppSettings
                Dim frm As New FormUpload(settings("FtpServer"), settings("FtpUser"), settings("FtpPassword"), general.getSelfLoginID(), selectedContact(), Me)
                frm.Show()
            Case "Retrieve"
                Call New Retrievefoto().Show()
            Case "Ratio"
                Call New Ratio().Show()
            Case "Logout"
                Logout()
        End Select
    End Sub

    ''' <summary>
    ''' The toolbar's voice item; the client has no voice call of its own.
    ''' </summary>
    Public Sub ChangeVoipButtonStatus(ByVal enabled As Boolean)
        VoiceButton.Enabled = enabled
    End Sub

#End Region

#Region "Objects from the server"

    Public Sub OnServerObject(ByVal obj As Object)
        If TypeOf obj Is BuddySet Then
            BuddyProcessorObj.updateBuddySet(CType(obj, BuddySet))
            Dim selected As Object = cmbCompanies.SelectedItem
            cmbCompanies.Items.Clear()
            Dim companies As ArrayList = BuddyProcessorObj.getAllCompaniesCollection()
            If companies IsNot Nothing Then cmbCompanies.Items.AddRange(companies.ToArray())
            If selected IsNot Nothing AndAlso cmbCompanies.Items.Contains(selected) Then
                cmbCompanies.SelectedItem = selected
            ElseIf cmbCompanies.Items.Count > 0 Then
                cmbCompanies.SelectedIndex = 0
            End If
        ElseIf TypeOf obj Is MasterDetails Then
            Configuration.masterdataset = BuddyProcessorObj.updatemasterSet(CType(obj, MasterDetails))
        ElseIf TypeOf obj Is ClientStatus Then
            OnClientStatus(CType(obj, ClientStatus))
        ElseIf TypeOf obj Is ServerMessageObject Then
            Dim msg As ServerMessageObject = CType(obj, ServerMessageObject)
            getChatWindow(msg.getSenderID()).AppendMessage(msg, False)
        ElseIf TypeOf obj Is FTConfirmationClient Then
            Dim conf As FTConfirmationClient = CType(obj, FTConfirmationClient)
            Dim rf As New ReceiverForm()
            rf.setvalues(conf.getFileName(), conf.getReceiverID(), Me, conf.getUpFolder(), conf.getFileCount(), conf.getFileSize())
            rf.setKey(conf.getKey())
            rf.msgLabel.Text = rf.lblmsgFileTransferRequestFromUser.Text & " " & conf.getReceiverID() & ": " & conf.getFileName() & ". " & rf.lblmsgDoYouWantToReceive.Text
            receiverForms(conf.getKey()) = rf
            receiverfrmshowflg = True
            rf.Show()
        ElseIf TypeOf obj Is CustomFile Then
            OnCustomFile(CType(obj, CustomFile))
        ElseIf TypeOf obj Is FTAcceptStatusClient Then
            Dim answer As FTAcceptStatusClient = CType(obj, FTAcceptStatusClient)
            Dim accepted As Boolean = answer.getStatus() = "1"
            If Not accepted Then SetStatusBarText(answer.getSenderID() & " declined " & answer.getFilePath(), 1)
            Dim frm As Object = transferForm
            Dim file As String = Application.StartupPath & "\Reduceup\" & answer.getFilePath()
            Dim sender As New Thread(Sub() frm.fileAnswered(file, answer.getKey(), accepted))
            sender.IsBackground = True
            sender.Start()
        ElseIf TypeOf obj Is FTCompleteStatusClient Then
            If transferForm IsNot Nothing Then transferForm.checkFTCompleteStatus()
            transferForm = Nothing
        Else
            OnVNCObject(obj)
        End If
    End Sub

    ''' <summary>
    ''' The buddy set's status is updated, the tree of the chosen company rebuilt when the
    ''' contact is in it, and the contact's chat window greyed or restored.
    ''' </summary>
    Private Sub OnClientStatus(ByVal status As ClientStatus)
        Dim name As String = BuddyProcessorObj.setStatusChangeInBuddyDataset(status)
        If cmbCompanies.SelectedItem IsNot Nothing AndAlso BuddyProcessorObj.isBuddyInSelectedCompaniesTree(cmbCompanies.SelectedItem.ToString(), status) Then
            buddyTree.LoadDataToTree(cmbCompanies.SelectedItem.ToString())
        End If
        If name Is Nothing Then Return
        Dim wnd As ChatForm = CType(chatWindows(name.Replace("[Admin]", "")), ChatForm)
        If wnd Is Nothing Then Return
        If status.getStatus() Then
            wnd.setOnline()
        Else
            wnd.setOffline(name)
        End If
    End Sub

    Private Sub OnCustomFile(ByVal record As CustomFile)
        Dim rf As ReceiverForm = CType(receiverForms(record.getKey()), ReceiverForm)
        If rf Is Nothing Then Return
        Select Case record.getFileType()
            Case "0"
                rf.InitializeScreen1()
                rf.OpenFile()
            Case "1"
                rf.AppendFile(record.getBytes())
            Case "2"
                rf.CloseFile()
            Case "4"
                rf.completeStatusFile()
        End Select
    End Sub

    Public Sub RemoveReceiverForm(ByVal key As String)
        receiverForms.Remove(key)
    End Sub

#End Region

#Region "Remote desktop"

    ''' <summary>
    ''' Asks the contact to share its desktop; the contact answers Yes or No.
    ''' </summary>
    Public Sub initiateVNCRequest(ByVal uniqueID As String, ByVal contact As String, ByVal noPrompt As Boolean)
        vncViewedUser = contact
        general.sendObject(New VNCInitiate(contact))
    End Sub

    ''' <summary>
    ''' Asks with the VNCPassword setting, which the contact accepts without a question when it
    ''' matches its own.
    ''' </summary>
    Public Sub initVNCwithoutPrompt(ByVal uniqueID As String, ByVal contact As String, ByVal noPrompt As Boolean)
        vncViewedUser = contact
        general.sendObject(New VNCInitiateNoPrompt(contact, System.Configuration.ConfigurationManager.AppSettings("VNCPassword")))
    End Sub

    Public Sub VNCDesconnection()
        If vncViewedUser IsNot Nothing Then general.sendObject(New VNCTerminate(vncViewedUser))
    End Sub

    Private Sub OnVNCObject(ByVal obj As Object)
        If TypeOf obj Is VNCInitiate Then
            Dim requester As String = CType(obj, VNCInitiate).getRemoteUserid()
            Dim answer As DialogResult = MessageBox.Show(requester & " asks to see your desktop. Allow?", "Remote Desktop", MessageBoxButtons.YesNo)
            AnswerVNC(requester, answer = DialogResult.Yes)
        ElseIf TypeOf obj Is VNCInitiateNoPrompt Then
            Dim request As VNCInitiateNoPrompt = CType(obj, VNCInitiateNoPrompt)
            AnswerVNC(request.getRemoteUserID(), request.getPassword() = System.Configuration.ConfigurationManager.AppSettings("VNCPassword"))
        ElseIf TypeOf obj Is VNCInitiateResponse Then
            Dim response As VNCInitiateResponse = CType(obj, VNCInitiateResponse)
            getChatWindow(response.getRemoteUserID()).AppendSystemMessage(response.getResponseMessage())
        ElseIf TypeOf obj Is ServerVNCViewerData Then
            ShowDesktopFrame(CType(obj, ServerVNCViewerData))
        ElseIf TypeOf obj Is VNCTerminate Then
            Dim viewer As String = CType(obj, VNCTerminate).getRemoteUserID()
            StopSharing()
            general.sendObject(New VNCViewerTerminate(viewer))
        ElseIf TypeOf obj Is VNCViewerTerminate OrElse TypeOf obj Is ServerVNCViewerTerminate Then
            CloseViewer()
        End If
    End Sub

    Private Sub AnswerVNC(ByVal requester As String, ByVal accepted As Boolean)
        If accepted Then
            general.sendObject(New VNCInitiateResponse(getSelfLoginID() & " accepted the remote desktop request", requester))
            StopSharing()
            vncSharingTo = requester
            vncShareThread = New Thread(AddressOf ShareScreen)
            vncShareThread.IsBackground = True
            vncShareThread.Start()
        Else
            general.sendObject(New VNCInitiateResponse(getSelfLoginID() & " refused the remote desktop request", requester))
        End If
    End Sub

    ''' <summary>
    ''' Sends a JPEG capture of the screen to the viewer about once a second until stopped.
    ''' </summary>
    Private Sub ShareScreen()
        Dim viewer As String = vncSharingTo
        Try
            Do While viewer = vncSharingTo AndAlso general.isConnected()
                Dim bounds As Rectangle = Screen.PrimaryScreen.Bounds
                Using shot As New Bitmap(bounds.Width, bounds.Height)
                    Using g As Graphics = Graphics.FromImage(shot)
                        g.CopyFromScreen(bounds.Location, Point.Empty, bounds.Size)
                    End Using
                    Dim ms As New MemoryStream()
                    shot.Save(ms, Imaging.ImageFormat.Jpeg)
                    general.sendObject(New ServerVNCViewerData(viewer, ms.ToArray()))
                End Using
                Thread.Sleep(1000)
            Loop
        Catch ex As Exception
            ' The connection went away: sharing ends with it.
        End Try
    End Sub

    Private Sub StopSharing()
        vncSharingTo = Nothing
    End Sub

    Private Sub ShowDesktopFrame(ByVal frame As ServerVNCViewerData)
        If vncViewer Is Nothing OrElse vncViewer.IsDisposed Then
            vncViewer = New Form()
            vncViewer.Text = "Desktop of " & frame.getSenderID()
            vncViewer.Size = New Size(800, 600)
            vncViewer.Controls.Add(New PictureBox() With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom})
            vncViewer.Show()
        End If
        CType(vncViewer.Controls(0), PictureBox).Image = Image.FromStream(New MemoryStream(frame.getVncData()))
    End Sub

    Private Sub CloseViewer()
        If vncViewer IsNot Nothing AndAlso Not vncViewer.IsDisposed Then vncViewer.Close()
        vncViewer = Nothing
    End Sub

#End Region

End Class
