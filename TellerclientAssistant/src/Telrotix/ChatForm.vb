#Region "Imports"

Option Explicit On 

Imports System.IO

#End Region

Namespace Telrotix
Public Class ChatForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' A chat window for one contact, opened by the main form.
    ''' </summary>
    Public Sub New(ByVal senderID As String, ByVal frmMain As MainForm1, ByVal convType As general.ConvType)
        MyBase.New()
        InitializeComponent()
        Me.senderID = senderID
        Me.SenderUniqueID = senderID
        Me.frmMain = frmMain
        Me.chatConvType = convType
        Me.loginID = general.getSelfLoginID()
        Me.Text = senderID
        isOnline = True
        audioAlertDisabled = True
        originalTextColor = txtMessageInput.BackColor
        AddHandler Me.Closing, AddressOf ChatFormClosing
        AddHandler Me.LostFocus, AddressOf ChatForm_LostFocus
        AddHandler Me.Resize, AddressOf ChatForm_Resize
        AddHandler chatFormToolBar.ButtonClick, AddressOf chatFormToolBar_ButtonClick
        txtMessageOutput.ContextMenu = New ContextMenu(New MenuItem() {New MenuItem("Select All", AddressOf SelectAllMenuItemClick), New MenuItem("Copy", AddressOf CopyMenuItemClick)})
        bannerDisplayObj = New BannerDisplayer(Me)
        bannerThread = New Threading.Thread(AddressOf bannerDisplayObj.Start)
        bannerThread.IsBackground = True
        bannerThread.Start()
    End Sub

#End Region

    ''' <summary>
    ''' getting chat type
    ''' </summary>
    ''' <returns>chat type</returns>
    Public Function GetConvType() As general.ConvType
        Return chatConvType
    End Function

    ''' <summary>
    ''' getting the list of VOIP clients
    ''' </summary>
    Public ReadOnly Property VOIPMessageForms() As Hashtable
        Get
            Return senderFormsListVOIP
        End Get
    End Property

#Region " Member Variables "

    Private senderID As String
    Private originalTextColor As Color
    Private isOnline As Boolean
    Private bannerThread As Threading.Thread
    Private bannerDisplayObj As BannerDisplayer
    Private chatConvType As general.ConvType
    Private audioAlertDisabled As Boolean
    Private frmMain As MainForm1
    Private senderFormsListVOIP As Hashtable
    Private SenderUniqueID As String
    Private loginID As String
#End Region

#Region "Methods"

    Private Sub BtnSendClick(ByVal sender As Object, ByVal e As System.EventArgs)
        sendMessage()
        general.setfocusedWindow(Me)
        txtMessageInput.Focus()
    End Sub

    ''' <summary>
    ''' retrievinf the selected item 
    ''' </summary>
    ''' <returns>the selected item</returns>
    Public Function getSenderID() As String
        Return senderID
    End Function

    ''' <summary>
    ''' selecting all the message(s) in message control
    ''' </summary>
    Private Sub SelectAllMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        txtMessageOutput.SelectAll()
    End Sub

    ''' <summary>
    ''' copying all the selected message in message control
    ''' </summary>
    Private Sub CopyMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        txtMessageOutput.Copy()
    End Sub

    ''' <summary>
    ''' perform cleanup processing to adjust focused window variable
    ''' </summary>
    Private Sub ChatFormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)


        ' This stops the banner thread so it does not outlive the closed window.
        If (bannerThread IsNot Nothing) Then bannerThread.Abort()

        If general.getfocusedWindow IsNot Nothing Then

            ' Windows are matched by senderID, not by reference, so closing a window for the same
            ' contact also clears the focused window.
            If senderID = getfocusedWindow.senderID Then
                'User Caught closing currently focused window

                'Remove Focus from Window 
                setfocusedWindow(Nothing)
            End If

        End If

        BlinkWindowTimer.Enabled = False
        ' The main form drops its reference to this window so the contact gets a new window next
        ' time.
        frmMain.removeChatWnd(Me)

    End Sub

    ''' <summary>
    ''' connecting to the page of selected item ID
    '''  </summary>
    ''' <param name="url">the selected item URL</param>
    Public Sub showURL(ByVal url As String)
        Try
            ' Navigation errors are swallowed. Nothing is shown on failure.
            webBrowser.Navigate(url, Nothing, Nothing, Nothing, Nothing)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' creating a thread 
    ''' </summary>
    Private Sub PlayAlertInNewThread()
        Dim bellThread As New Threading.Thread(AddressOf PlayAlertInLoop)
        bellThread.Start()
    End Sub

    ''' <summary>
    ''' This runs on its own thread, so the 3-second sleep never blocks the UI. It rings until
    ''' audioAlertDisabled is set by StopAlarm, sendMessage or toolbar button 3, or until the alarm
    ''' box is unchecked.
    ''' </summary>
    Private Sub PlayAlertInLoop()
        ' The flag is reset first so that a stop from an earlier alert does not silence this one.
        audioAlertDisabled = False
        While Not audioAlertDisabled And chkEnableAlarm.Checked
            Try
                ' Playback errors are swallowed so one failed ring does not end the loop.
                WinMM.PlayWavResource("ring.wav")
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(3000)
        End While
        audioAlertDisabled = True
    End Sub

    ''' <summary>
    ''' enable to alarm
    ''' </summary>
    Public Sub StopAlarm()
        audioAlertDisabled = True
    End Sub

    ''' <summary>
    ''' trying to read the content of a custom.txt file by using the stream reader class 
    ''' <param name="FullPath"> the position of custom.txt file  </param>
    ''' </summary>
    Public Sub fileContetsRead(ByVal FullPath As String)
        ' Any error, such as a locked or unreadable file, is swallowed, and form loading
        ' continues.
        Try
            If File.Exists(FullPath) Then
                Dim tempString As String
                Dim sr As New StreamReader(FullPath)
                tempString = sr.ReadLine()

                While Not tempString Is Nothing
                    tempString = sr.ReadLine()

                End While

                sr.Close()
            Else
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    '''  changing the VOIP status
    '''   </summary>
    Public Sub PostIntVoip()
        frmMain.ChangeVoipButtonStatus(True)
    End Sub

    Public Sub PostUnIntVoip()
        frmMain.ChangeVoipButtonStatus(False)
    End Sub

    '''<summary>
    '''trying to handle the KeyDown and KeyUp events
    '''</summary>
    Private Sub TxtMessageKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMessageInput.KeyDown

    End Sub

    ''' <summary>
    ''' trying to handle the KeyUp event
    ''' </summary>
    ''' <remarks>clear the space of txtMessageInput textbox</remarks>
    Private Sub TxtMessageKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMessageInput.KeyUp
        ' Enter is handled on key-up. Whitespace-only input counts as empty and is cleared without
        ' sending.
        If e.KeyCode = Keys.Enter And Trim(txtMessageInput.Text).Equals("") Then
            ' Ignore Enter and remove Enter char from Input Text Box
            txtMessageInput.Text = ""

        ElseIf e.KeyCode = Keys.Enter And Not (Trim(txtMessageInput.Text) = "") Then
            ' Send message if Text Box has message and Enter Key is pressed
            BtnSendClick(Nothing, Nothing)
        End If
    End Sub

    Private Sub TxtMessageInputTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessageInput.TextChanged

    End Sub

    ''' <summary>
    ''' get the input messges and send it to gerneral form
    ''' </summary>
    Private Sub sendMessage()
        Try
            ' When not connected, nothing happens and the typed text stays in the box.
            If Not isConnected() Then
            ElseIf Not isOnline Then
                ' When the contact is offline, the typed text is discarded without being sent.
                txtMessageInput.Text = ""
            Else
                ' Sending a reply stops any ringing alert.
                audioAlertDisabled = True
                general.sendMessage(senderID, txtMessageInput.Text)

                ' The local echo happens only after general.sendMessage returns. If it throws, the
                ' message is not shown.
                AppendMessage(getSelfLoginID, txtMessageInput.Text, True)
                txtMessageInput.Text = ""
            End If
        Catch ex As Exception
            ' A service stop is detected only by this exception message text. This window is
            ' closed and the user is logged out.
            If ex.Message.StartsWith("Value does not fall within the expected range") Then
                MsgBox("Service has been Stopped")
                Me.Close()
                frmMain.Logout()
                txtMessageInput.Text = ""
            End If
            ' On any other error the typed text stays in the box, to be sent again.
        End Try
    End Sub

    ''' <summary>
    ''' appending a Server Message Object to the messege window
    ''' </summary>
    ''' <param name="sender">the sender of the message</param>
    ''' <param name="msgText">the text of the message</param>
    ''' <param name="fromSelf">true if the message sent by self and false if the message send by other </param>
    Public Sub AppendMessage(ByVal sender As String, ByVal msgText As String, ByVal fromSelf As Boolean)

        Dim timeStr As String = Now.ToShortTimeString()
        txtMessageOutput.AppendText(sender + " ")
        Dim timeStr2 As String = "(" & timeStr & "):"
        txtMessageOutput.AppendText(timeStr2)

        ' This selects the sender, the space and the "(time):" part just appended. For "Bob" at
        ' "10:45 AM" the piece is "Bob (10:45 AM):", 15 characters, so the start is Text.Length -
        ' 15.
        txtMessageOutput.SelectionStart = txtMessageOutput.Text.Length - (sender.Length + timeStr2.Length + 1)
        ' The fixed 12 is the space plus the 11-character "(10:45 AM):". It matches the start
        ' calculation only when the short time string is 8 characters long.
        txtMessageOutput.SelectionLength = sender.Length + 12

        ' Formatting is applied after appending, through the selection, so only the text just
        ' added is changed.
        txtMessageOutput.SelectionFont = New Font(txtMessageOutput.SelectionFont, FontStyle.Bold)
        If fromSelf Then
            ' Own message text is colored Black
            txtMessageOutput.SelectionColor = Color.Black
        Else
            ' Other Users' message text is colored Blue
            txtMessageOutput.SelectionColor = Color.Blue
        End If

        txtMessageOutput.AppendText(msgText)

        ' This selects just the message body so that it gets regular weight in place of the bold
        ' sender style.
        txtMessageOutput.SelectionStart = txtMessageOutput.Text.Length - msgText.Length
        txtMessageOutput.SelectionLength = msgText.Length


        txtMessageOutput.SelectionFont = New Font(txtMessageOutput.SelectionFont, FontStyle.Regular)
        txtMessageOutput.SelectionColor = Color.Black
        ' The line break is appended after the selection is reset to regular black, so the next
        ' entry does not start in bold or blue.
        txtMessageOutput.AppendText(ControlChars.CrLf)


        txtMessageOutput.SelectionStart = txtMessageOutput.Text.Length

        ' The output box takes focus so ScrollToCaret brings the newest line into view. The input
        ' box's caret position is saved here and restored afterwards, so the user's typing
        ' position is kept.
        Dim savedCaretPos As Integer = txtMessageInput.SelectionStart
        txtMessageOutput.Focus()

        txtMessageOutput.ScrollToCaret()


        txtMessageInput.SelectionLength = 0
        txtMessageInput.Focus()
        txtMessageInput.SelectionStart = savedCaretPos
    End Sub

    Public Sub AppendMessage(ByVal msgObject As TellerChatLibrary.chatlibrary.ServerMessageObject, ByVal fromSelf As Boolean)
        If (audioAlertDisabled And chkEnableAlarm.Checked) Then
            PlayAlertInNewThread()
        End If
        AppendMessage(msgObject.getSenderID, msgObject.getMessage, fromSelf)


        ' An incoming message blinks the window unless it is already the focused chat window.
        RestoreAndActivateForm()
    End Sub

    Public Sub RestoreAndActivateForm_Focus()
        Call API.ShowWindow(Me.Handle, API.SW_SHOWNOACTIVATE)
        PictureBox1.Visible = True
        PictureBox2.Visible = False
        chkEnableAlarm.Visible = False

        txtMessageInput.Focus()


    End Sub

    ''' <summary>
    ''' restoring and activating the form 
    ''' </summary>
    ''' <param name="focus">true if the form is focused and false if it is not focused</param>
    Public Sub RestoreAndActivateForm(Optional ByVal focus As Boolean = False)
        ' With focus set, this acts on the focused chat window, not on Me. A focused window must
        ' exist.
        If focus Then
            getfocusedWindow.WindowState = FormWindowState.Normal
            getfocusedWindow.Activate()
            getfocusedWindow.txtMessageInput.Focus()
        Else
            If Me Is getfocusedWindow() Then
            Else
                ' The blink timer ticks every 2000 ms until the form is activated or closed.
                BlinkWindowTimer.Enabled = True
            End If
        End If

        PictureBox1.Visible = True
        PictureBox2.Visible = False
        chkEnableAlarm.Visible = False

    End Sub


    Private Sub ChatForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

    End Sub

    ''' <summary>
    ''' unfocused the form 
    ''' </summary>
    Private Sub ChatForm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Unfocus the window
        If Me Is general.getfocusedWindow Then general.setfocusedWindow(Nothing)
    End Sub

    ''' <summary>
    ''' appending messages based on if there is any system messages
    ''' </summary>
    ''' <param name="sender">the sender of the message</param>
    ''' <param name="msgText">the text of the message</param>
    ''' <param name="fromSelf">true if the message send by self and false if the message send by other</param>
    ''' <param name="systemMessage">if it is a system message the value is true and if it is not the system message the value is false</param>
    Private Sub AppendMessage(ByVal sender As String, ByVal msgText As String, ByVal fromSelf As Boolean, ByVal systemMessage As Boolean)
        ' System messages get no sender prefix, so the sender argument is not used for them.
        If Not systemMessage Then
            txtMessageOutput.AppendText(sender + ": ")
            ' The sender plus ": " adds sender.Length + 2 characters to select.
            txtMessageOutput.SelectionStart = txtMessageOutput.Text.Length - (sender.Length + 2)
            txtMessageOutput.SelectionLength = sender.Length + 2
            txtMessageOutput.SelectionFont = New Font(txtMessageOutput.SelectionFont, FontStyle.Bold)
            If fromSelf Then
                ' Own message text is colored Black
                txtMessageOutput.SelectionColor = Color.Black
            Else
                ' Other Users' message text is colored Blue
                txtMessageOutput.SelectionColor = Color.Blue
            End If
        End If

        txtMessageOutput.AppendText(msgText)

        txtMessageOutput.SelectionStart = txtMessageOutput.Text.Length - msgText.Length
        txtMessageOutput.SelectionLength = msgText.Length


        txtMessageOutput.SelectionFont = New Font(txtMessageOutput.SelectionFont, FontStyle.Regular)
        If systemMessage Then
            txtMessageOutput.SelectionColor = Color.Green
        Else
            txtMessageOutput.SelectionColor = Color.Black
        End If
        txtMessageOutput.AppendText(ControlChars.CrLf)


        txtMessageOutput.SelectionStart = txtMessageOutput.Text.Length

        Dim savedCaretPos As Integer = txtMessageInput.SelectionStart
        txtMessageOutput.Focus()
        txtMessageOutput.ScrollToCaret()
        txtMessageInput.Focus()
        txtMessageInput.SelectionStart = savedCaretPos
    End Sub

    ''' <summary>
    ''' adding system messages
    ''' </summary>
    ''' <param name="msg">the text of the message</param>
    Public Sub AppendSystemMessage(ByVal msg As String)
        ' System messages are wrapped in "---" and shown in green.
        AppendMessage("", "---" & msg & "---", False, True)
        RestoreAndActivateForm()
    End Sub

#End Region

    Private Sub ChatForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read Chat Form custom Colors from text file if present

        Dim FullPath As String = Application.StartupPath + "\custom.txt"
        fileContetsRead(FullPath)
    End Sub

    Public Sub myLoad()
        ' Read Chat Form custom Colors from text file if present

        Dim FullPath As String = Application.StartupPath + "\custom.txt"
        fileContetsRead(FullPath)
    End Sub

    Private Sub ChatForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        txtMessageOutput.Focus()
        txtMessageOutput.ScrollToCaret()
        txtMessageInput.Focus()
        ' Activation stops the blinking started by RestoreAndActivateForm.
        BlinkWindowTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' trying to handle the button click events
    ''' </summary>
    Private Sub chatFormToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        ' Actions are chosen by the button's image index, so reordering ImageList1 changes which
        ' action a button runs.
        Select Case e.Button.ImageIndex
            Case 0  ' File Transfer
                sendFileTransferRequest(getSenderID, frmMain)
            Case 1  ' Audio
            Case 2  ' Video
            Case 4  ' Remote Desktop
                initiateVNCRequest()
            Case 5  ' Disconnect Remote Desktop
                VNCDisconnect()
                ConnectedToThisUsersRemoteDesktop(False)
            Case 6  ' Connect Remote Desktop
                initVNCwithoutPrompt()
            Case 3
                'Stop Bell
                audioAlertDisabled = True
        End Select
    End Sub

    ''' <summary>
    ''' setting offline if the users is offline
    ''' </summary>
    Public Sub setOffline()
        Me.Text = senderID & " (Offline)"
        ' The grey background marks the chat as offline. setOnline restores originalTextColor.
        txtMessageInput.BackColor = Color.FromArgb(153, 153, 153)
        txtMessageOutput.BackColor = Color.FromArgb(153, 153, 153)
        isOnline = False
        PictureBox1.Visible = False
        PictureBox2.Visible = True
        ' This overload also closes the window. setOffline(name) only greys it out.
        Close()
    End Sub

    ''' <summary>
    ''' setting offline if the users is offline
    ''' </summary>
    ''' <param name="name">the name of the users</param>
    Public Sub setOffline(ByVal name As String)
        Me.Text = senderID & " (Offline)"
        txtMessageInput.BackColor = Color.FromArgb(153, 153, 153)
        txtMessageOutput.BackColor = Color.FromArgb(153, 153, 153)
        isOnline = False
        PictureBox1.Visible = False
        PictureBox2.Visible = True

    End Sub

    ''' <summary>
    ''' setting online and changing the id to green color
    ''' </summary>
    Public Sub setOnline()
        Me.Text = senderID
        txtMessageInput.BackColor = originalTextColor
        txtMessageOutput.BackColor = originalTextColor
        isOnline = True

    End Sub
    ''' <summary>
    ''' flashing the client window when the user receives new message
    ''' </summary>
    Private Sub BlinkWindowTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlinkWindowTimer.Tick
        ' This flashes the taskbar entry once per tick, every 2000 ms, while the window is not
        ' active.
        API.FlashWindow(Me.Handle.ToInt32, 1)

    End Sub

    ''' <summary>
    ''' trying to initiate the VNC service
    ''' </summary>
    Private Sub initiateVNCRequest()
        frmMain.initiateVNCRequest(SenderUniqueID, senderID, False)
    End Sub

    ''' <summary>
    ''' trying to initiate VNC without password
    ''' </summary>
    Private Sub initVNCwithoutPrompt()
        frmMain.initVNCwithoutPrompt(SenderUniqueID, senderID, False)

    End Sub

    ''' <summary>
    ''' trying to disconnct VNC
    ''' </summary>
    Private Sub VNCDisconnect()
        frmMain.VNCDesconnection()
    End Sub

    Public Sub ConnectedToThisUsersRemoteDesktop(ByVal a As Boolean)
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click

    End Sub

    ''' <summary>
    ''' handle the size changed event
    ''' </summary>
    Private Sub ChatForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        If WindowState = FormWindowState.Normal Then

        ElseIf WindowState = FormWindowState.Minimized Then
            ' Minimizing clears the focused window, so new messages will blink this window.
            setfocusedWindow(Nothing)
        ElseIf WindowState = FormWindowState.Maximized Then


        End If

    End Sub

    Private Sub ChatForm_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseClick
        ' The buttons are drawn on the background image and hit-tested by fixed pixel rectangles.
        ' These rectangles must match the image layout.
        If IsInsideRect(e.X, e.Y, 335, 308, 138, 42) Then
            'Send Button is Clicked
            BtnSendClick(Me, e)

        ElseIf IsInsideRect(e.X, e.Y, 324, 55, 122, 30) Then
            'LogOut Button is Clicked
            frmMain.Logout()

        ElseIf IsInsideRect(e.X, e.Y, 190, 54, 122, 30) Then
            'Offline Msgs is Clicked
            frmMain.ToolStrip1_ItemClicked("FileTransfer")

        End If
    End Sub

    Private Sub chkEnableAlarm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableAlarm.CheckedChanged

	End Sub
End Class
End Namespace
