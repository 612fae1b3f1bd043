Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports TellerChatLibrary.chatlibrary
Imports Teller_clientAssistant

''' <summary>
''' Sending photos by FTP (FormUpload, clsftp, reduce) and over the chat connection (Form2), and
''' re-saving retrieved photos (Retrievefoto, Ratio). FTP runs against pyftpdlib started here.
''' </summary>
<Collection("client")>
Public Class UploadAndRetrieveTests
    Implements IDisposable
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "upret" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' A JPEG whose JFIF header names dpi (libgdiplus writes none itself).
    ''' </summary>
    Private Shared Function Jpeg(ByVal file As String, ByVal dpi As Integer, Optional ByVal w As Integer = 40, Optional ByVal h As Integer = 30) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using bmp As New Bitmap(w, h), ms As New MemoryStream()
            bmp.Save(ms, Imaging.ImageFormat.Jpeg)
            Dim b As Byte() = ms.ToArray()
            b(13) = 1
            b(14) = CByte(dpi \ 256) : b(15) = CByte(dpi Mod 256) : b(16) = b(14) : b(17) = b(15)
            System.IO.File.WriteAllBytes(file, b)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' pyftpdlib with the user teller/teller writing into root; the caller kills it.
    ''' </summary>
    Private Shared Function StartFtp(ByVal ip As String, ByVal port As Integer, ByVal root As String) As Process
        Directory.CreateDirectory(root)
        Dim psi As New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i " & ip & " -p " & port & " -u teller -P teller -w -d " & root)
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        Dim p As Process = Process.Start(psi)
        p.BeginErrorReadLine()
        Peer.Pump(Function()
            Try
                Call New TcpClient(ip, port).Close()
                Return True
            Catch ex As SocketException
                Return False
            End Try
        End Function, "FTP server")
        Return p
    End Function

    Private Shared Function Free(ByVal ip As String, ByVal port As Integer) As Integer
        Dim l As New TcpListener(IPAddress.Parse(ip), port)
        l.Start()
        port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Private Shared Sub Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    <Fact>
    Public Sub ClsftpUploadsIntoTheFoldersItMakesAndRefusesWhatItCannot()
        Dim port As Integer = Free("127.0.0.1", 0)
        Dim ftp As Process = StartFtp("127.0.0.1", port, dir & "/root")
        Try
            Dim ff As New clsftp("127.0.0.1", "127.0.0.1", "teller", "teller", port)
            Assert.True(ff.Login())
            Assert.True(ff.CreateDirectory("a"))
            Assert.False(ff.CreateDirectory("a"))
            ff.ChangeDirectory("a")
            Assert.True(ff.CreateDirectory("b"))
            ff.ChangeDirectory("b")
            ff.UploadFile1(Jpeg(dir & "/p.jpg", 96), False)
            Assert.Equal(File.ReadAllBytes(dir & "/p.jpg"), File.ReadAllBytes(dir & "/root/a/b/p.jpg"))
            Assert.False(New clsftp("127.0.0.1", "127.0.0.1", "teller", "wrong", port).Login())
        Finally
            ftp.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ReduceWritesTheImageScaledInItsOwnFormat()
        Call New reduce().reducefile(Jpeg(dir & "/big.jpg", 96, 300, 150), dir & "/small.jpg", 0.33)
        Using img As Image = Image.FromFile(dir & "/small.jpg")
            Assert.Equal(New Size(99, 50), img.Size)
            Assert.Equal(Imaging.ImageFormat.Jpeg, img.RawFormat)
        End Using
    End Sub

    ''' <summary>
    ''' pyftpdlib on port 21 (webfileupload's port) of a loopback address whose port 21 is free.
    ''' </summary>
    Private Function StartFtp21(ByRef ip As String) As Process
        ip = Enumerable.Range(2, 50).Select(Function(n) "127.0.0." & n).First(Function(a)
            Try
                Return Free(a, 21) = 21
            Catch ex As SocketException
                Return False
            End Try
        End Function)
        Return StartFtp(ip, 21, dir & "/root")
    End Function

    Private Shared Function ShowUploadForm(ByVal ip As String) As FormUpload
        Configuration.masterdataset = New DataSet()
        Configuration.masterdataset.Tables.Add("types").Columns.AddRange({New DataColumn("typename"), New DataColumn("photoid")})
        Dim form As New FormUpload(ip, "teller", "teller", "cust", "bob", Nothing)
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Selects the folder in the form's tree, as a click does, and waits for its thumbnails.
    ''' </summary>
    Private Shared Sub ShowFolder(ByVal form As FormUpload, ByVal folder As String, ByVal photos As Integer)
        Dim node As TreeNode = CType(form.ExpTree1.Controls(0), TreeView).Nodes(0).Nodes(1)
        For Each part As String In folder.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
        Next
        node.TreeView.SelectedNode = node
        Peer.Pump(Function() form.Panelphoto.Controls.Count = photos AndAlso form.Panelphoto.Controls.Cast(Of TellerImageThumpnail)().All(Function(t) File.Exists(folder & "/" & t.PictureName)), "thumbnails of " & folder)
    End Sub

    ''' <summary>
    ''' Each new folder's photos are cached while the loading panel shows, set from a worker thread;
    ''' the second folder used to end the program with a stack overflow. The other-formats list
    ''' shows only the folder's own files; an upper-case TIFF extension is a photo too.
    ''' </summary>
    <Fact>
    Public Sub ChoosingFolderAfterFolderShowsEachOnesThumbnails()
        Dim form As FormUpload = ShowUploadForm("")
        Try
            For n As Integer = 1 To 3
                For k As Integer = 1 To n
                    Jpeg(dir & "/f" & n & "/p" & k & If(k = 3, ".TIF", ".jpg"), 96)
                Next
            Next
            File.WriteAllText(dir & "/f1/doc.pdf", "")
            For n As Integer = 1 To 3
                ShowFolder(form, dir & "/f" & n, n)
                Assert.Equal(If(n = 1, 1, 0), form.richother.Items.Count)
            Next
            Assert.False(form.Panel1.Visible)
        Finally
            form.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Send Selected of two shown photos, one queue, caption "a;b": the first lands in the nested
    ''' folders and turns green, the second meets a folder of its name on the server, turns red and
    ''' is listed in Failed Items; the note follows, and the buttons come back.
    ''' </summary>
    <Fact>
    Public Sub SendSelectedUploadsIntoTheCaptionFoldersAndListsFailures()
        Dim ip As String = Nothing
        Dim target As String = dir & "/root/cust/" & Format(Now, "dd_MMM_yy") & "/a/b/"
        Directory.CreateDirectory(target & "bad_96comp.jpg")
        Dim ftp As Process = StartFtp21(ip)
        Dim form As FormUpload = ShowUploadForm(ip)
        Try
            Jpeg(dir & "/photos/good.jpg", 96)
            Jpeg(dir & "/photos/bad.jpg", 96)
            ShowFolder(form, dir & "/photos", 2)
            Configuration.orgselectedarr.Clear()
            Configuration.orgselectedarr.AddRange({dir & "/photos/good.jpg", dir & "/photos/bad.jpg"})
            form.txt_caption.Text = "a;b"
            form.Cmbnooffiles.Text = "One    -1"
            form.ButSelected.PerformClick()
            Peer.Pump(Function() form.ButSelected.Enabled AndAlso form.lblstatus.Text = "Upload completed", "uploads done")

            Assert.True(File.Exists(target & "good_96comp.jpg"))
            Assert.Single(Directory.GetFiles(target, "*Note.doc"))
            Assert.Contains("bad_96comp.jpg", form.RichTextBox1.Text)
            Assert.DoesNotContain("good", form.RichTextBox1.Text)
            Dim thumbs = form.Panelphoto.Controls.Cast(Of TellerImageThumpnail)().ToDictionary(Function(t) t.PictureName, Function(t) t.BackColor)
            Assert.Equal(Color.GreenYellow, thumbs("good.jpg"))
            Assert.Equal(Color.Red, thumbs("bad.jpg"))
        Finally
            form.Dispose()
            ftp.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' Send All with three queues uploading at once: every photo arrives as compressed into the
    ''' caption folders, none fails, and another folder can still be chosen after the send.
    ''' </summary>
    <Fact>
    Public Sub SendAllWithSeveralQueuesUploadsEveryPhoto()
        Dim ip As String = Nothing
        Dim ftp As Process = StartFtp21(ip)
        Dim form As FormUpload = ShowUploadForm(ip)
        Try
            For k As Integer = 1 To 5
                Jpeg(dir & "/five/p" & k & ".jpg", 72 * k)
            Next
            Jpeg(dir & "/next/n.jpg", 96)
            ShowFolder(form, dir & "/five", 5)
            form.txt_caption.Text = "a;b"
            form.Cmbnooffiles.Text = "Three -3"
            form.ButUpload.PerformClick()
            Peer.Pump(Function() form.ButUpload.Enabled AndAlso form.lblstatus.Text = "Upload completed", "uploads done")

            Dim target As String = dir & "/root/cust/" & Format(Now, "dd_MMM_yy") & "/a/b/"
            For k As Integer = 1 To 5
                Dim name As String = "p" & k & "_" & 72 * k & "comp.jpg"
                Assert.Equal(File.ReadAllBytes(Application.StartupPath & "/Reduceup/" & name), File.ReadAllBytes(target & name))
            Next
            Assert.Equal("", form.RichTextBox1.Text)
            ShowFolder(form, dir & "/next", 1)
        Finally
            form.Dispose()
            ftp.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' Logs alice in with the main window and runs the body with bob as her contact.
    ''' </summary>
    Private Shared Sub AsAliceWithBob(ByVal body As Action(Of MainForm1, Peer))
        Dim main As New MainForm1()
        main.Show()
        Try
            main.txtLoginID.Text = "alice"
            main.txtPassword.Text = "alice123"
            main.btnLogin.PerformClick()
            Peer.Pump(Function() main.trBuddies.Nodes.Count > 0, "alice logged in")
            Using bob As New Peer("bob", "bob123")
                body(main, bob)
            End Using
        Finally
            If Telrotix.general.isConnected() Then main.Logout()
            main.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The chat window's File Transfer opens Form2 for bob; the photos are picked in Send Photos,
    ''' opened after it and closed, and Form2's button offers them.
    ''' </summary>
    Private Function OfferToBob(ByVal main As MainForm1, ByVal ParamArray photos As String()) As Form2
        Telrotix.general.sendFileTransferRequest("bob", main)
        Dim f2 As Form2 = Application.OpenForms.OfType(Of Form2)().Last()
        main.ToolStrip1_ItemClicked("FileTransfer")
        Configuration.orgselectedarr.Clear()
        For Each photo As String In photos
            Configuration.orgselectedarr.Add(Jpeg(dir & "/" & photo, 96))
        Next
        Application.OpenForms.OfType(Of FormUpload)().Single().Close()
        f2.Button1.PerformClick()
        Return f2
    End Function

    ''' <summary>
    ''' Form2 offers each picked photo over the chat connection; an accepted one follows as chunks,
    ''' and the "4" record after the last answer.
    ''' </summary>
    <Fact>
    Public Sub Form2SendsThePickedPhotosOverTheChatConnection()
        AsAliceWithBob(Sub(main, bob)
            Dim f2 As Form2 = OfferToBob(main, "pic.jpg")
            Dim offer As FTConfirmationClient = bob.WaitFor(Of FTConfirmationClient)()
            Assert.Equal({"pic_96comp.jpg", "alice", "Caption", "1"}, {offer.getFileName(), offer.getReceiverID(), offer.getUpFolder(), CStr(offer.getFileCount())})
            bob.Send(New FTAcceptStatusClient(offer.getKey(), "1", "alice", offer.getFileName()))
            Dim bytes As New List(Of Byte)
            Dim record As CustomFile
            Do
                record = bob.WaitFor(Of CustomFile)()
                If record.getFileType() = "1" Then bytes.AddRange(record.getBytes())
            Loop Until record.getFileType() = "4"
            Assert.Equal(File.ReadAllBytes(Application.StartupPath & "/Reduceup/pic_96comp.jpg"), bytes.ToArray())
            bob.Send(New FTCompleteStatusClient(record.getKey(), "alice"))
            Peer.Pump(Function() f2.IsDisposed, "Form2 closed")
        End Sub)
    End Sub

    ''' <summary>
    ''' The last answer ends the transfer whatever it is: after Yes then No the "4" record goes with
    ''' the accepted file's key and Form2 closes on its completion; after a lone No it closes at once.
    ''' </summary>
    <Fact>
    Public Sub Form2EndsTheTransferWhenTheLastAnswerIsNo()
        AsAliceWithBob(Sub(main, bob)
            Dim f2 As Form2 = OfferToBob(main, "yes.jpg", "no.jpg")
            Dim accepted As FTConfirmationClient = bob.WaitFor(Of FTConfirmationClient)()
            Dim declined As FTConfirmationClient = bob.WaitFor(Of FTConfirmationClient)()
            bob.Send(New FTAcceptStatusClient(accepted.getKey(), "1", "alice", accepted.getFileName()))
            bob.WaitFor(Of CustomFile)(Function(c) c.getFileType() = "2")
            bob.Send(New FTAcceptStatusClient(declined.getKey(), "0", "alice", declined.getFileName()))
            Assert.Equal(accepted.getKey(), bob.WaitFor(Of CustomFile)(Function(c) c.getFileType() = "4").getKey())
            Assert.False(f2.IsDisposed)
            bob.Send(New FTCompleteStatusClient(accepted.getKey(), "alice"))
            Peer.Pump(Function() f2.IsDisposed, "Form2 closed on completion")

            f2 = OfferToBob(main, "only.jpg")
            Dim only As FTConfirmationClient = bob.WaitFor(Of FTConfirmationClient)()
            bob.Send(New FTAcceptStatusClient(only.getKey(), "0", "alice", only.getFileName()))
            Peer.Pump(Function() f2.IsDisposed, "Form2 closed after the last answer")
        End Sub)
    End Sub

    ''' <summary>
    ''' Two of the photos picked, one renamed, saved twice: JPEGs under the new name, numbered the
    ''' second time. (libgdiplus writes no JFIF density, so the 300 dpi set is not read back.)
    ''' </summary>
    <Fact>
    Public Sub RetrieveSavesPickedPhotosAsJpegsAndNumbersRepeats()
        For n As Integer = 0 To 13
            Jpeg(dir & "/in/p" & n & "_300comp.jpg", 72)
        Next
        Dim r As New Retrievefoto()
        ' Closes the message box SaveImages ends with.
        Dim dialogs As Timer = Peer.CloseDialogs()
        Try
            r.Show()
            r.DirListBox1.Path = dir & "/in"
            r.LoadImages()
            Dim thumbs As TellerImageThumpnail() = {r.TellerImageThumpnail1, r.TellerImageThumpnail2}
            Dim names As String() = thumbs.Select(Function(t) t.PictureName).ToArray()
            For Each t As TellerImageThumpnail In thumbs
                Invoke(t, "onPress", t, EventArgs.Empty)
            Next
            ' A double-click on the name: its first click, then the double-click.
            Invoke(thumbs(1), "onPress", thumbs(1), EventArgs.Empty)
            Invoke(thumbs(1), "imagename1_DoubleClick", thumbs(1), EventArgs.Empty)
            thumbs(1).TextBox1.Text = "renamed.jpg"
            Invoke(thumbs(1), "TextBox1_Validated", thumbs(1).TextBox1, EventArgs.Empty)
            r.FolderBrowserDialog1.SelectedPath = dir & "/out"
            Directory.CreateDirectory(dir & "/out")
            r.SaveImages()
            r.SaveImages()
            Dim saved As String() = {names(0), "renamed.jpg", Path.GetFileNameWithoutExtension(names(0)) & "1.jpg", "renamed1.jpg"}
            Assert.Equal(saved.OrderBy(Function(s) s), Directory.GetFiles(dir & "/out").Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
            For Each s As String In saved
                Using img As Image = Image.FromFile(dir & "/out/" & s)
                    Assert.Equal(Imaging.ImageFormat.Jpeg, img.RawFormat)
                End Using
            Next
        Finally
            dialogs.Dispose()
            r.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Next on the last page stays there, so previous brings back the first page slot for slot; a
    ''' folder without images then blanks every slot.
    ''' </summary>
    <Fact>
    Public Sub RetrievePagesBackFromTheLastPageAndBlanksAFolderWithoutImages()
        For n As Integer = 0 To 13
            Jpeg(dir & "/in/p" & n & ".jpg", 72)
        Next
        Directory.CreateDirectory(dir & "/none")
        Dim r As New Retrievefoto()
        Try
            r.Show()
            Dim slots As TellerImageThumpnail() = CType(GetType(Retrievefoto).GetField("ImageThumpNails", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(r), TellerImageThumpnail())
            r.DirListBox1.Path = dir & "/in"
            r.LoadImages()
            Dim firstPage As String() = slots.Select(Function(t) t.PictureName).ToArray()
            For Each arrow As String In {"Label2_Click", "Label2_Click", "Label1_Click"}
                Invoke(r, arrow, r, EventArgs.Empty)
            Next
            Assert.Equal(firstPage, slots.Select(Function(t) t.PictureName).ToArray())
            r.DirListBox1.Path = dir & "/none"
            r.LoadImages()
            Assert.All(slots, Sub(t) Assert.Equal("", t.PictureName))
        Finally
            r.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub RatioSetsTheQualityAndEscCloses()
        Dim r As New Ratio()
        r.Show()
        r.seventy.Checked = True
        Assert.Equal(70, Configuration.ratiovalue)
        Invoke(r, "Ratio_KeyDown", r.seventy, New KeyEventArgs(Keys.Escape))
        Assert.True(r.IsDisposed)
    End Sub
End Class
