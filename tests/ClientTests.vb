Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports TellerChatLibrary.chatlibrary
Imports Teller_clientAssistant
Imports Teller_clientAssistant.Telrotix

''' <summary>
''' A second user beside the client under test: logs in to the server stand-in over its own
''' socket, sends objects and keeps what the server hands it.
''' </summary>
Public Class Peer
    Implements IDisposable
    Private ReadOnly tcp As New TcpClient()
    Private ReadOnly received As New BlockingCollection(Of Object)
    Public ReadOnly Accepted As Boolean

    Public Sub New(ByVal login As String, ByVal password As String)
        tcp.Connect("127.0.0.1", CInt(System.Configuration.ConfigurationManager.AppSettings("ChatPort")))
        Send(New ClientRequestCheckLogin(login, password))
        Accepted = CType(New BinaryFormatter().Deserialize(tcp.GetStream()), SeverResponseCheckLogin).getstatys() = "1"
        Dim reader As New Thread(Sub()
                                     Try
                                         Do
                                             received.Add(New BinaryFormatter().Deserialize(tcp.GetStream()))
                                         Loop
                                     Catch ex As Exception
                                     End Try
                                 End Sub)
        reader.IsBackground = True
        reader.Start()
    End Sub

    Public Sub Send(ByVal obj As Object)
        SyncLock tcp
            Call New BinaryFormatter().Serialize(tcp.GetStream(), obj)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The next received T that matches, skipping others, while the client's forms keep running.
    ''' </summary>
    Public Function WaitFor(Of T)(Optional ByVal match As Func(Of T, Boolean) = Nothing) As T
        Dim deadline As Date = Now.AddSeconds(20)
        Do While Now < deadline
            Dim obj As Object = Nothing
            If received.TryTake(obj, 20) AndAlso TypeOf obj Is T AndAlso (match Is Nothing OrElse match(CType(obj, T))) Then Return CType(obj, T)
            Application.DoEvents()
        Loop
        Throw New TimeoutException("nothing of type " & GetType(T).Name & " arrived")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tcp.Close()
    End Sub

    ''' <summary>
    ''' A timer that closes the modal dialogs (message boxes) that the client's forms open.
    ''' </summary>
    Public Shared Function CloseDialogs() As Windows.Forms.Timer
        Dim dialogs As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler dialogs.Tick, Sub()
            For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                f.Close()
            Next
        End Sub
        dialogs.Start()
        Return dialogs
    End Function

    ''' <summary>
    ''' Runs the client's forms until the condition holds; fails after 20 seconds.
    ''' </summary>
    Public Shared Sub Pump(ByVal condition As Func(Of Boolean), ByVal what As String)
        Dim deadline As Date = Now.AddSeconds(20)
        Do Until condition()
            If Now > deadline Then Throw New TimeoutException(what)
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub
End Class

''' <summary>
''' The client run as a user runs it: MainForm1 logs in to the server stand-in (started by
''' .ci/run), a Peer plays the other user.
''' </summary>
<Collection("client")>
Public Class ClientTests
    Implements IDisposable

    Private ReadOnly main As New MainForm1()

    Public Sub New()
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If general.isConnected() Then main.Logout()
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            frm.Dispose()
        Next
    End Sub

    Private Sub LoginAs(ByVal login As String, ByVal password As String)
        main.txtLoginID.Text = login
        main.txtPassword.Text = password
        main.btnLogin.PerformClick()
    End Sub

    Private Sub LoginAlice()
        LoginAs("alice", "alice123")
        Peer.Pump(Function() main.trBuddies.Nodes.Count > 0, "alice's contacts")
    End Sub

    Private Function Node(ByVal text As String) As TreeNode
        Return main.trBuddies.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).FirstOrDefault(Function(n) n.Text = text)
    End Function

    Private Function OpenForm(Of T As Form)(Optional ByVal match As Func(Of T, Boolean) = Nothing) As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) match Is Nothing OrElse match(f))
    End Function

    Private Shared Function JpegBytes(ByVal dpi As Single) As Byte()
        Using bmp As New Bitmap(40, 30)
            bmp.SetResolution(dpi, dpi)
            Dim ms As New MemoryStream()
            Dim quality As New Imaging.EncoderParameters(1)
            quality.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, 30L)
            bmp.Save(ms, Imaging.ImageCodecInfo.GetImageEncoders().First(Function(c) c.MimeType = "image/jpeg"), quality)
            Return ms.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub LoginShowsTheCompanysContactsByRoleAndFollowsPresence()
        LoginAlice()
        Assert.Contains("Acme", main.cmbCompanies.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        Assert.Equal({"Technical Support", "Billing Support"}, main.trBuddies.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal(Color.FromArgb(128, 128, 128), Node("bob").ForeColor)
        Using bob As New Peer("bob", "bob123")
            Peer.Pump(Function() Node("bob").ForeColor = Color.FromArgb(0, 0, 255) AndAlso Node("bob").NodeFont.Bold, "bob online")
        End Using
        Peer.Pump(Function() Node("bob").ForeColor = Color.FromArgb(128, 128, 128), "bob offline")
        main.Logout()
        Assert.True(main.txtLoginID.Visible)
        Assert.False(general.isConnected())
        Assert.NotNull(OpenForm(Of LogoutForm)())
    End Sub

    ''' <summary>
    ''' The contact list's lookups and the tree's member styling: a status sent twice keeps it, an
    ''' id gives its login, alice is Acme's only customer, and an empty list answers no customer.
    ''' </summary>
    <Fact>
    Public Sub BuddyLookupsAndMemberStylingFollowTheContactList()
        LoginAlice()
        Dim buddies As BuddyListProcessor = main.BuddyProcessorObj
        buddies.setStatusChangeInBuddyDataset(New ClientStatus(2, True))
        buddies.setStatusChangeInBuddyDataset(New ClientStatus(2, True))
        Assert.Equal("1", buddies.getBuddiesDataViewWithRespectToRole("Acme", "1")(0)("Estado").ToString())
        Assert.Equal("bob", buddies.getLoginByID(2))
        Assert.True(buddies.OnlyOneCustomer("alice", "Acme"))
        Call New BuddyTreeManager(main).updateBuddyTree(True, "bob")
        Assert.Equal(Color.FromArgb(0, 0, 255), Node("bob").ForeColor)
        Dim empty As New BuddyListProcessor()
        Assert.Null(empty.updateBuddySet(New BuddySet("<NewDataSet />")))
        Assert.False(empty.IsCustomerByClientIdCompanyId("alice", "Acme"))
    End Sub

    ''' <summary>
    ''' Logout does not fit on the 340-wide toolbar; clicked in its overflow menu it logs out.
    ''' </summary>
    <Fact>
    Public Sub LogoutFromTheToolbarsOverflowLogsOutAndTellsTheContacts()
        LoginAlice()
        Using bob As New Peer("bob", "bob123")
            Assert.Equal(ToolStripItemPlacement.Overflow, main.LogoutButton.Placement)
            ' The user opens the overflow menu and clicks the item: under Mono the menu's
            ' OnMouseUp raises the menu's own ItemClicked.
            main.ToolStrip1.OverflowButton.ShowDropDown()
            Dim menu As ToolStrip = main.LogoutButton.GetCurrentParent()
            GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(menu, {New ToolStripItemClickedEventArgs(main.LogoutButton)})
            Assert.True(main.txtLoginID.Visible)
            Assert.NotNull(OpenForm(Of LogoutForm)())
            Assert.False(bob.WaitFor(Of ClientStatus)(Function(s) Not s.getStatus()).getStatus())
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedAndLeavesTheUserLoggedOut()
        LoginAs("alice", "wrong")
        Assert.Contains("refused", main.lblStatus.Text)
        Assert.False(general.isConnected())
        Assert.True(main.txtLoginID.Visible)
    End Sub

    <Fact>
    Public Sub ALostConnectionLogsInAgainByItself()
        LoginAlice()
        ' A second login of the same user makes the server drop the client's connection.
        Using intruder As New Peer("alice", "alice123")
            Peer.Pump(Function() main.lblStatus.Text.StartsWith("Connection lost"), "connection lost")
            Peer.Pump(Function() general.isConnected() AndAlso main.lblStatus.Text = "Logged in as alice", "logged in again")
        End Using
    End Sub

    <Fact>
    Public Sub ChatRunsBothWaysInOneWindowPerContact()
        LoginAlice()
        Using bob As New Peer("bob", "bob123")
            bob.Send(New ServerMessageObject("alice", "hi alice"))
            Peer.Pump(Function() OpenForm(Of ChatForm)() IsNot Nothing, "chat window")
            Dim chat As ChatForm = OpenForm(Of ChatForm)()
            Dim output As Control = chat.Controls.Find("txtMessageOutput", True)(0)
            Peer.Pump(Function() output.Text.Contains("hi alice"), "incoming line")
            Assert.StartsWith("bob (", output.Text)
            Assert.True(chat.BlinkWindowTimer.Enabled)
            Peer.Pump(Function() chat.Controls.OfType(Of AxSHDocVw.AxWebBrowser)().First().Controls(0).Text = System.Configuration.ConfigurationManager.AppSettings("BannerUrl"), "banner")

            Dim keyUp As Reflection.MethodInfo = GetType(ChatForm).GetMethod("TxtMessageKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            chat.txtMessageInput.Text = "   "
            keyUp.Invoke(chat, {chat.txtMessageInput, New KeyEventArgs(Keys.Enter)})
            Assert.Equal("", chat.txtMessageInput.Text)
            chat.txtMessageInput.Text = "hello bob"
            keyUp.Invoke(chat, {chat.txtMessageInput, New KeyEventArgs(Keys.Enter)})
            Dim line As ServerMessageObject = bob.WaitFor(Of ServerMessageObject)()
            Assert.Equal({"alice", "hello bob"}, {line.getSenderID(), line.getMessage()})
            Assert.Contains("alice (", output.Text)

            chat.Close()
            bob.Send(New ServerMessageObject("alice", "again"))
            Peer.Pump(Function() OpenForm(Of ChatForm)(Function(f) Not f Is chat AndAlso f.getSenderID() = "bob") IsNot Nothing, "window opened again")
        End Using
        WinMM.PlayWavResource("ring.wav")
    End Sub

    <Fact>
    Public Sub ReceivedFilesLandUnderSenderDateAndCaption()
        LoginAlice()
        Using bob As New Peer("bob", "bob123")
            bob.Send(New FTConfirmationClient("k1", "0", "pic_300comp.jpg", "pic_300comp.jpg", "alice", "trip\day1", 1, "100"))
            Peer.Pump(Function() OpenForm(Of ReceiverForm)() IsNot Nothing, "receiver window")
            Dim rf As ReceiverForm = OpenForm(Of ReceiverForm)()
            Assert.Contains("bob", rf.msgLabel.Text)
            Dim click As Reflection.MethodInfo = GetType(ReceiverForm).GetMethod("ReceiverForm_MouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            click.Invoke(rf, {rf, New MouseEventArgs(MouseButtons.Left, 1, 50, 330, 0)})
            Dim answer As FTAcceptStatusClient = bob.WaitFor(Of FTAcceptStatusClient)()
            Assert.Equal({"k1", "1", "alice", "pic_300comp.jpg"}, {answer.getKey(), answer.getStatus(), answer.getSenderID(), answer.getFilePath()})

            Dim jpeg As Byte() = JpegBytes(72)
            bob.Send(New CustomFile("k1", "0", Nothing, "alice"))
            bob.Send(New CustomFile("k1", "1", jpeg.Take(500).ToArray(), "alice"))
            bob.Send(New CustomFile("k1", "1", jpeg.Skip(500).ToArray(), "alice"))
            bob.Send(New CustomFile("k1", "2", Nothing, "alice"))
            bob.Send(New CustomFile("k1", "4", Nothing, "alice"))
            Assert.Equal("alice", bob.WaitFor(Of FTCompleteStatusClient)(Function(c) c.getKey() = "k1").getSenderID())
            Dim saved As String = general.GetDownloadPath() & "\bob\" & Format(Now, "dd-MMM-yy") & "\trip\day1\pic_300comp.jpg"
            ' Re-saved as a JPEG at the resolution in its name (libgdiplus does not write the dpi).
            Dim written As Byte() = File.ReadAllBytes(saved)
            Assert.NotEqual(jpeg, written)
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, Image.FromStream(New MemoryStream(written)).RawFormat.Guid)

            bob.Send(New FTConfirmationClient("k2", "0", "b.jpg", "b.jpg", "alice", "trip", 1, "100"))
            Peer.Pump(Function() OpenForm(Of ReceiverForm)(Function(f) f.Visible AndAlso Not f Is rf) IsNot Nothing, "second request")
            Dim second As ReceiverForm = OpenForm(Of ReceiverForm)(Function(f) f.Visible AndAlso Not f Is rf)
            click.Invoke(second, {second, New MouseEventArgs(MouseButtons.Left, 1, 200, 330, 0)})
            Assert.Equal("0", bob.WaitFor(Of FTAcceptStatusClient)(Function(a) a.getKey() = "k2").getStatus())

            ' The day's first file from carol, with no folder part, lands in her new dated folder.
            Dim dated As String = general.GetDownloadPath() & "\carol\" & Format(Now, "dd-MMM-yy")
            If Directory.Exists(dated) Then Directory.Delete(dated, True)
            Using carol As New Peer("carol", "carol123"), dialogs As Windows.Forms.Timer = Peer.CloseDialogs()
                carol.Send(New FTConfirmationClient("k3", "0", "solo.jpg", "solo.jpg", "alice", "", 1, "100"))
                Peer.Pump(Function() OpenForm(Of ReceiverForm)(Function(f) f.msgLabel.Text.Contains("carol")) IsNot Nothing, "carol's request")
                Dim third As ReceiverForm = OpenForm(Of ReceiverForm)(Function(f) f.msgLabel.Text.Contains("carol"))
                click.Invoke(third, {third, New MouseEventArgs(MouseButtons.Left, 1, 50, 330, 0)})
                carol.WaitFor(Of FTAcceptStatusClient)()
                For Each record As String In {"0", "1", "2", "4"}
                    carol.Send(New CustomFile("k3", record, If(record = "1", JpegBytes(72), Nothing), "alice"))
                Next
                carol.WaitFor(Of FTCompleteStatusClient)()
                Assert.True(File.Exists(dated & "\solo.jpg"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AReceivedFolderPartMayNotLeaveTheSendersDatedFolder()
        Dim inside As Reflection.MethodInfo = GetType(ReceiverForm).GetMethod("IsInsideFolder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim root As String = Path.GetTempPath() & "dl\bob\d"
        Assert.True(CBool(inside.Invoke(Nothing, {root, root & "\trip\a.jpg"})))
        Assert.False(CBool(inside.Invoke(Nothing, {root, root & "\trip\..\..\x"})))
        Assert.False(CBool(inside.Invoke(Nothing, {root, root & "x\a.jpg"})))
    End Sub

    <Fact>
    Public Sub RemoteDesktopSharesAndViewsScreens()
        LoginAlice()
        Using bob As New Peer("bob", "bob123")
            ' Sharing: the matching password needs no answer, a wrong one is refused.
            bob.Send(New VNCInitiateNoPrompt("alice", "wrong"))
            Assert.Contains("refused", bob.WaitFor(Of VNCInitiateResponse)().getResponseMessage())
            bob.Send(New VNCInitiateNoPrompt("alice", System.Configuration.ConfigurationManager.AppSettings("VNCPassword")))
            Assert.Contains("accepted", bob.WaitFor(Of VNCInitiateResponse)().getResponseMessage())
            Dim frame As ServerVNCViewerData = bob.WaitFor(Of ServerVNCViewerData)()
            Assert.Equal("alice", frame.getSenderID())
            Assert.True(Image.FromStream(New MemoryStream(frame.getVncData())).Width > 0)
            bob.Send(New VNCTerminate("alice"))
            bob.WaitFor(Of VNCViewerTerminate)()

            ' Viewing: the answer shows in the chat window, frames in the viewer until it ends.
            main.initiateVNCRequest("bob", "bob", False)
            Assert.Equal("alice", bob.WaitFor(Of VNCInitiate)().getRemoteUserid())
            bob.Send(New VNCInitiateResponse("bob accepted", "alice"))
            Peer.Pump(Function() OpenForm(Of ChatForm)() IsNot Nothing AndAlso OpenForm(Of ChatForm)().Controls.Find("txtMessageOutput", True)(0).Text.Contains("bob accepted"), "answer in chat")
            bob.Send(New ServerVNCViewerData("alice", JpegBytes(96)))
            Peer.Pump(Function() OpenForm(Of Form)(Function(f) f.Text = "Desktop of bob") IsNot Nothing, "viewer")
            main.VNCDesconnection()
            Assert.Equal("alice", bob.WaitFor(Of VNCTerminate)().getRemoteUserID())
            bob.Send(New VNCViewerTerminate("alice"))
            Peer.Pump(Function() OpenForm(Of Form)(Function(f) f.Text = "Desktop of bob") Is Nothing, "viewer closed")
            ' A sharer that logs out closes the viewer through the server.
            bob.Send(New ServerVNCViewerData("alice", JpegBytes(96)))
            Peer.Pump(Function() OpenForm(Of Form)(Function(f) f.Text = "Desktop of bob") IsNot Nothing, "viewer again")
        End Using
        Peer.Pump(Function() OpenForm(Of Form)(Function(f) f.Text = "Desktop of bob") Is Nothing, "viewer closed by logout")
    End Sub

    <Fact>
    Public Sub KioskServiceAnswersThroughBothProxies()
        Assert.Equal("127.0.0.1", New com.telrotix.KioskService().GetServerIP())
        Assert.Equal(0, New com.telrotix.KioskService().FotoTokInstall("cd", "hd"))
        Dim kiosk As New net.telrotix.KioskService()
        Dim key As String = Guid.NewGuid().ToString()
        Assert.Equal(1, kiosk.FotoTokUpdates(key))
        Assert.Equal(2, kiosk.FotoTokUpdates(key))
        Dim done As New ManualResetEvent(False)
        Dim result As Integer = -1
        AddHandler kiosk.FotoTokInstallCompleted, Sub(s, e)
                                                       result = e.Result
                                                       done.Set()
                                                   End Sub
        kiosk.FotoTokInstallAsync("cd", "hd")
        Peer.Pump(Function() done.WaitOne(0), "async answer")
        Assert.Equal(0, result)
    End Sub

End Class
