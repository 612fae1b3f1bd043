' Lets the user pick a folder in an explorer tree, caches reduced copies of its images and shows
' them as selectable thumbnails, then sends either the selected images or the whole folder. A send
' re-encodes each image into Reduceup at a quality chosen from the compression level and the
' image's DPI. It deals the copies round-robin into up to five queue lists and starts one thread
' per non-empty queue. Each queue uploads by FTP into client, date and caption folders when
' publicIP is set; otherwise it offers each file over the shared chat socket and streams accepted
' files as keyed records once fileAnswered reports an answer. Worker threads change controls only
' through the marshaling methods, which re-invoke themselves on the UI thread, and they share the
' queue lists, the per-queue current thumbnails and the runningqueues counter.
Imports System.IO
Imports TellerChatLibrary.chatlibrary
Imports System.Threading
Imports System.Drawing.Imaging
Public Class FormUpload
#Region "Delegates"
    ''' <summary>
    ''' These delegate types match the signatures of the marshaling methods further down. Each such
    ''' method checks InvokeRequired and, on a worker thread, wraps itself in one of these delegates
    ''' and calls Me.Invoke. That runs the same method again on the UI thread, where the else branch
    ''' does the real work.
    ''' </summary>
    Public Delegate Sub DelPostLogin(ByVal Ex As Exception)
    Public Delegate Sub failedtext(ByVal s As String)
    Public Delegate Sub delAfterCompression()
    Public Delegate Sub commoncallback()
    Public Delegate Sub commoncallback1(ByVal i As Integer)
    Public Delegate Sub refreshcallback()
    Public Delegate Sub removefilelistcallback()
    Public Delegate Sub pnlvisiblecallback(ByVal x As Boolean)
    Public Delegate Sub SetTextCallback(ByVal text As String, ByVal value As Integer)
    Public Delegate Sub SetRichTextCallback(ByVal time As String)
    Public Delegate Sub SetSizeCallback(ByVal value As String, ByVal filetype As Integer)
    Public Delegate Sub delSetlabeltext(ByVal value As String)
    Public Delegate Sub delformopacity(ByVal f As Single)
    Public Delegate Sub DelPanelPhotoClear()
    Public Delegate Sub addtopanelthumbnailcallback(ByVal child As TellerImageThumpnail)
    Public Delegate Sub delcloseform()
    Public Delegate Sub buttonenable(ByVal s As Boolean)
    Public Delegate Sub setButtonEnabled(ByVal value As Boolean)
#End Region
    Private j As Integer = 0
    ''' <summary>
    ''' Number of upload queues asked for, set by startsend from Cmbnooffiles. compressed deals
    ''' images round-robin over queues 1 to choiceno, so a value below 2 puts every image in queue 1
    ''' and a value of 5 or more uses all five.
    ''' </summary>
    Private choiceno As Integer
    Private i As Integer = 0
    Private no As Integer
    Private img As Image
    Private imgFormat As ImageFormat
    Private ftpserver As String
    Private fldname As String
    Private filename As String
    ''' <summary>
    ''' Caption path the uploads go under. CallAfterServerResponse sets it from txt_caption, or to
    ''' "Caption" when the box is empty. webfileupload splits it into nested server folders, and
    ''' sendFilewithoutip sends it along with each offer.
    ''' </summary>
    Private upfolder As String
    Private flg As Boolean
    Private domainname As String
    Private type1 As String
    Private optionid As String
    ''' <summary>
    ''' Thread of queue 1. Both send methods abort it when a connection fails, ButClose aborts it
    ''' once the queues are running, and FormClosed aborts it with the others.
    ''' </summary>
    Public uploadDrive As Thread
    Public compressdrive As Thread
    Public uploaddrive2 As Thread
    Public uploaddrive3 As Thread
    Public uploaddrive4 As Thread
    Public uploaddrive5 As Thread
    ''' <summary>
    ''' FTP host. When it is empty, or Nothing (which VB's string = treats as equal to ""), the
    ''' queues offer files over the chat connection instead of uploading by FTP.
    ''' </summary>
    Public publicIP As String
    Public userName As String
    Public pwd As String
    Public clientusername As String
    Public receiverId As String
    ''' <summary>
    ''' Name and path of the file most recently offered, or of the note most recently saved. The
    ''' retry in sendFilewithoutip reads these two fields rather than its own parameters, so they
    ''' must still describe the file being offered when a retry happens.
    ''' </summary>
    Private actualfilename As String
    Private actualfilepath As String
    Public frmMain As MainForm1
    Private fileTransferStarted As Boolean
    ''' <summary>
    ''' Key of the last file whose bytes went out. fileAnswered needs it to send the closing "4"
    ''' record when the final answer is a decline and no bytes follow.
    ''' </summary>
    Private Key As String
    ''' <summary>
    ''' Running byte count that sendFileBytes resets to zero at the start of each file and increases
    ''' by the size of each copied block.
    ''' </summary>
    Private SendByteCount As Integer
    Private blnStop As Boolean
    Private typeoffilesent As Boolean = False
    ''' <summary>
    ''' Length of the file last looked at, kept as text. compressed and sendFileBytes both overwrite
    ''' it, so it describes whichever of them ran last.
    ''' </summary>
    Private filesize As String
    ''' <summary>
    ''' Files still waiting for an answer on the chat path. compressed sets it to the total of the
    ''' five queues, and fileAnswered counts it down; the answer that brings it to zero is treated
    ''' as the last one.
    ''' </summary>
    Private selectedfilescount As Integer
    Private selectedfilename As String
    Private selectedfilepath As String
    ''' <summary>
    ''' Raised by fileAnswered for the last answer. Either sendFileBytes or fileAnswered then sends
    ''' the "4" record and lowers the flag again.
    ''' </summary>
    Private sendcompletefilesflg As Boolean = False
    Private codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
    Private ici As ImageCodecInfo = Nothing
    Private ep As EncoderParameters
    ''' <summary>
    ''' Set once compressed has started the queue threads; until then ButClose does not try to abort
    ''' queue 1.
    ''' </summary>
    Private threadflg As Boolean = False

    ''' <summary>
    ''' Equals 1 while showprgphoto is scanning a folder, so a new tree selection knows to abort
    ''' prgphotothread; thumbcopystate plays the same role for the thumbnail thread.
    ''' </summary>
    Private showprgphotostate As Integer = 0
    Private threadrunning As Integer = 0
    ''' <summary>
    ''' Every file name in the folder being shown, in directory order. The send-all path compresses
    ''' from this list, and copyimages builds the thumbnails from it.
    ''' </summary>
    Private imagenames As New ArrayList
    ''' <summary>
    ''' Only the bmp, jpeg, jpg, tif and tiff names, kept in the same order as the thumbnails added
    ''' to Panelphoto. IndexOf on a name therefore gives the position of that name's thumbnail
    ''' control.
    ''' </summary>
    Private imgnames As New ArrayList
    Private thumbcopy As Thread
    Private prgphotothread As Thread
    Private imgreduce As New reduce()
    Private foldername As String
    Private ms As MemoryStream
    Private temfile As Bitmap
    Private orginal As Bitmap
    Private bmp As Bitmap
    ''' <summary>
    ''' Folders seen in earlier runs, loaded from foldername.txt. A folder's index in this list
    ''' names its cache subfolder, Reduce\&lt;index&gt;, so the list must only ever be appended to.
    ''' </summary>
    Private foldernames As New ArrayList()
    Private fs1 As FileStream
    Private showimagepath As String
    Private thumbcopystate As Integer = 0
    Private thumb(1) As TellerImageThumpnail
    Private newx As Integer
    Private newy As Integer
    Private count As Integer = 0
    Private copypath As String
    Private orginalname As String
    Private chk1 As Boolean
    Private chk2 As Boolean
    Private chk3 As Boolean
    Private chk4 As Boolean
    Private chk5 As Boolean
    ''' <summary>
    ''' Thumbnail each queue is uploading right now. When a new name arrives, that queue's SetText
    ''' method greens the previous thumbnail and makes the new one current; its Setsize method
    ''' writes percentages into the current one.
    ''' </summary>
    Private tempthump1 As TellerImageThumpnail
    Private tempthump2 As TellerImageThumpnail
    Private tempthump3 As TellerImageThumpnail
    Private tempthump4 As TellerImageThumpnail
    Private tempthump5 As TellerImageThumpnail
    ''' <summary>
    ''' Upload queues 1 to 5. compressed fills them with paths in Reduceup, and uploadqueue clears
    ''' each one after sending it. photosforftp1 also serves as the lock object that guards
    ''' runningqueues.
    ''' </summary>
    Private photosforftp1 As New ArrayList
    Private photosforftp2 As New ArrayList
    Private photosforftp3 As New ArrayList
    Private photosforftp4 As New ArrayList
    Private photosforftp5 As New ArrayList
    ''' <summary>
    ''' Full paths of the folder's document files. They are gathered only on the send-all path, and
    ''' queue 1 sends them when chkuploadall is checked.
    ''' </summary>
    Private otherforftp As New ArrayList
    ''' <summary>
    ''' Either "sendall" or "sendselected", set by startsend. compressed reads it to choose between
    ''' the whole folder and Configuration.orgselectedarr.
    ''' </summary>
    Private sendoption As String
    Private imgselected As Boolean
    Private imgpath As String
    Private index As Integer
    ''' <summary>
    ''' Folder last chosen in the tree. showprgphoto reads it on its own thread and copies it into
    ''' showimagepath when scanning begins.
    ''' </summary>
    Private varselpath As String
    Private a As Integer = 0

    ''' <summary>
    ''' Stores the FTP or chat connection details and the owning main form; frmmain must be a
    ''' MainForm1 or the CType throws. The two button handlers are attached here with AddHandler
    ''' because their subs carry no Handles clause.
    ''' </summary>
    Public Sub New(ByVal _publicip As String, ByVal _username As String, ByVal _pwd As String, ByVal _ctname As String, ByVal rid As String, ByVal frmmain As Object)
        MyBase.New()

        publicIP = _publicip
        userName = _username
        pwd = _pwd
        clientusername = _ctname
        receiverId = rid
        Me.frmMain = CType(frmmain, MainForm1)

        InitializeComponent()

        AddHandler ButSelected.Click, AddressOf ButSelected_Click
        AddHandler ButUpload.Click, AddressOf ButUpload_Click
    End Sub

    ''' <summary>
    ''' Builds the form with only the client name. publicIP stays Nothing, which compares equal to
    ''' "" under VB's string =, so uploads take the chat path; frmMain is not set.
    ''' </summary>
    Public Sub New(ByVal ctname As String)
        MyBase.New()

        clientusername = ctname

        InitializeComponent()

        AddHandler ButSelected.Click, AddressOf ButSelected_Click
        AddHandler ButUpload.Click, AddressOf ButUpload_Click
    End Sub

    ''' <summary>
    ''' Designer constructor; it sets no connection details and only wires the two send buttons.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler ButSelected.Click, AddressOf ButSelected_Click
        AddHandler ButUpload.Click, AddressOf ButUpload_Click
    End Sub

    '---#5000 Form closed
    Private Sub FormUpload_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Compression and every queue are aborted, so none of them calls into the closed form.
        If Not uploadDrive Is Nothing Then
            uploadDrive.Abort()
        End If
        ' The array literal collects the other worker threads so that one loop can abort each of
        ' them; any thread that was never created is still Nothing and is skipped.
        For Each worker As Thread In New Thread() {compressdrive, uploaddrive2, uploaddrive3, uploaddrive4, uploaddrive5}
            If Not worker Is Nothing Then worker.Abort()
        Next

    End Sub

#Region "#560 Form Load"

    ''' <summary>
    ''' Clears the busy flag and resets the progress bar. It then loads the known folders from
    ''' foldername.txt, so cache subfolder numbers stay the same from run to run; OpenOrCreate lets
    ''' a first run read an empty file instead of failing.
    ''' </summary>
    Private Sub FormUpload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Configuration.processstart = False
        chkuploadall.Checked = False
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0
        If System.IO.Directory.Exists(Application.StartupPath & "\Reduce") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduce")
        End If
        fs1 = New FileStream(Application.StartupPath & "\foldername.txt", FileMode.OpenOrCreate, FileAccess.Read)
        Dim sr As StreamReader = New StreamReader(fs1)
        Dim data As String
        Dim k As Integer
        While sr.EndOfStream <> True
            data = sr.ReadLine
            foldernames.Add(data)
        End While
        sr.Close()
        fs1.Close()
        chk1 = True
        chk2 = True
        chk3 = True
        chk4 = True
        chk5 = True

        flg = True
        ' Creating Reduceup\Text also creates Reduceup itself. Both must exist before deletefiles
        ' and deletetextfiles list them, and deletetextfiles has no Try, so GetFiles on a missing
        ' folder would throw during load.
        If System.IO.Directory.Exists(Application.StartupPath & "\Reduceup\Text") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup\Text")
        End If
        ' Removes the copies left by earlier runs: the compressed output in Reduceup and every
        ' file inside the Reduce subfolders. The subfolders and foldername.txt are kept, so
        ' showprgphoto rebuilds the cache the next time a folder is shown.
        deletefiles()
        deletetextfiles()

        ' The order-type list is bound to the first table of the shared dataset; it shows typename
        ' and keeps photoid as each item's value.
        cmb_ordertype.DataSource = Configuration.masterdataset.Tables(0)
        cmb_ordertype.DisplayMember = "typename"
        cmb_ordertype.ValueMember = "photoid"

    End Sub

#End Region

#Region "#440 set Button value"
    Private Sub setButtonValue(ByVal value As Boolean)

        ' All these controls are shown with the form, so their InvokeRequired answers agree. And
        ' evaluates every one of them. The hidden cmb_ordertype and txt_noofcopy have no handle, and
        ' under Mono their InvokeRequired is False on any thread, so they are not asked.
        If ButUpload.InvokeRequired And ButSelected.InvokeRequired _
        And txt_caption.InvokeRequired _
        And RbH.InvokeRequired And RbM.InvokeRequired Then

            ' The Invoke call blocks the worker thread until the UI thread has finished changing
            ' every control.
            Dim d As New setButtonEnabled(AddressOf setButtonValue)

            Me.Invoke(d, New Object() {value})

        Else

            ButUpload.Enabled = value
            ButSelected.Enabled = value
            cmb_ordertype.Enabled = value
            txt_noofcopy.Enabled = value
            txt_caption.Enabled = value
            RbM.Enabled = value
            RbH.Enabled = value
            rbL.Enabled = value
            radwithoutcompression.Enabled = value
            ' processstart is set to the opposite of value. Disabling the controls for a send
            ' therefore also makes thumbnail presses and tree selections be ignored, until
            ' queueEnded enables the controls again.
            Configuration.processstart = Not value
        End If

    End Sub
#End Region

#Region "#210 Clear images from panel"

    ''' <summary>
    ''' Removes every thumbnail on the UI thread; showimage calls it from the thumbnail thread
    ''' before laying out a new set.
    ''' </summary>
    Private Sub panelphotoclear()

        If Panelphoto.InvokeRequired Then

            Dim d As New DelPanelPhotoClear(AddressOf panelphotoclear)
            Me.Invoke(d)
        Else
            Me.Panelphoto.Controls.Clear()

        End If
    End Sub

#End Region

#Region "144 Note ftp"

    ''' <summary>
    ''' Saves the running list of uploaded names in RichTextBox2 as a rich-text file named from
    ''' times1, then uploads that file by FTP. Because the method re-invokes itself on the UI
    ''' thread, both the save and the upload run there while queue 1 waits. When the box is empty
    ''' nothing is saved or sent.
    ''' </summary>
    Private Sub setRichText(ByVal times1 As String)

        If RichTextBox2.InvokeRequired Then                              '127

            Dim d As New SetRichTextCallback(AddressOf setRichText)

            Me.Invoke(d, New Object() {times1})
        Else                                                            '128

            If RichTextBox2.Text <> "" Then                            '129

                Dim check As Boolean
                If System.IO.Directory.Exists(Application.StartupPath & "\Reduce\Text") = False Then
                    System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduce\Text")
                End If

                ' times1 comes from Format(Now, "HHmmss"), so a call at 14:05:09 produces
                ' 140509Note.doc. actualfilename and actualfilepath are overwritten with this
                ' file.
                actualfilename = times1 & "Note.doc"
                actualfilepath = Application.StartupPath & "\Reduce\Text\" & times1 & "Note.doc"
                RichTextBox2.SaveFile(Application.StartupPath & "\Reduce\Text\" & times1 & "Note.doc")

                Dim connectionstatus As Boolean = True
                ' The upload is repeated for as long as each failure message starts with one of
                ' the two connection texts. Success, or any other failure, ends the loop, and
                ' every failure shows its message in a box first.
                Do Until connectionstatus = False
                    Try

                        webfileupload(Application.StartupPath & "\Reduce\Text\" & times1 & "Note.doc", check)                                         '141
                        connectionstatus = False
                    Catch ex As Exception                                                                '155
                        MsgBox(ex.Message)
                        If Not ((ex.Message.StartsWith("An existing connection was forcibly closed by the remote host")) Or ex.Message.StartsWith("Cannot connect to remote server")) Then
                            connectionstatus = False
                        End If
                    End Try

                Loop

            End If                                                                                 '158

        End If                                                                                     'Note
    End Sub
#End Region

#Region "139 Upload of non image files"

    ''' <summary>
    ''' Uploads each document whose entry in richother is checked. Index k pairs richother's items
    ''' with otherforftp, so both must hold the same documents in the same order; showprgphoto adds
    ''' the names and compressed adds the paths, each walking the same folder listing. A failed
    ''' upload throws out of the loop, and the remaining documents are not sent.
    ''' </summary>
    Private Sub Allotherfiles()                             '139
        Dim check As Boolean = True

        Dim k As Integer = 0                         '158
        While k <= otherforftp.Count - 1

            If richother.GetItemChecked(k) = True Then
                webfileupload(otherforftp(k), False)                                         '141
            End If
            k = k + 1
        End While

    End Sub
#End Region

#Region "#300 Set text in richbox "

    ''' <summary>
    ''' Reports progress for queue 2 on the UI thread. A name containing JPG in any case takes the
    ''' thumbnail path: value 0 lists the name and moves the current mark, value 1 turns the current
    ''' thumbnail red after a failure, and value 2 restores its pale colour. Any other name is only
    ''' listed, and only when value is 0.
    ''' </summary>
    Public Sub SetText2(ByVal text As String, ByVal value As Integer)  '200

        Dim callno As Integer
        ' ToUpper.Contains finds JPG anywhere in the text, so both photo.jpg and photo.JPEG take
        ' the thumbnail branch.
        If text.ToUpper.Contains("JPG") Then
            callno = 0
        Else
            callno = 1
        End If


        If callno = 0 Then                           '143

            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText2)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names

                    ' The thumbnail this queue was working on is finished as soon as the next name
                    ' arrives: it turns green, gets the done icon, hides its spinner and loses its
                    ' percentage.
                    If (tempthump2 IsNot Nothing) Then                    '145
                        tempthump2.BackColor = Color.GreenYellow
                        tempthump2.imagename1.Image = My.Resources.btn_grn
                        tempthump2.PictureBox1.Visible = False
                        tempthump2.lbsize.Text = ""
                    End If
                    ' The thumbnail is found by position, because imgnames and Panelphoto.Controls
                    ' are filled in the same order. The text must therefore be the bare file name
                    ' as imgnames stores it, which is how webfileupload passes it.
                    Dim child As TellerImageThumpnail = CType(Panelphoto.Controls(imgnames.IndexOf(text)), TellerImageThumpnail)
                    child.BackColor = Color.FromArgb(255, 255, 192)
                    child.PictureBox1.Visible = True
                    child.lbsize.Text = "0%"
                    tempthump2 = child

                ElseIf value = 1 Then                    '150
                    If tempthump2 IsNot Nothing Then
                        tempthump2.BackColor = Color.Red
                    End If
                ElseIf value = 2 Then                    '155
                    If tempthump2 IsNot Nothing Then
                        tempthump2.BackColor = Color.FromArgb(255, 255, 192)
                    End If
                End If

            End If                                                                       '126
        Else
            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText2)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names


                End If

            End If                                                                       '126
        End If
    End Sub
    ''' <summary>
    ''' Same as SetText2, but for queue 3's slot, tempthump3.
    ''' </summary>
    Public Sub SetText3(ByVal text As String, ByVal value As Integer)  '200

        Dim callno As Integer
        If text.ToUpper.Contains("JPG") Then
            callno = 0
        Else
            callno = 1
        End If


        If callno = 0 Then                           '143

            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText3)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names

                    If (tempthump3 IsNot Nothing) Then                    '145
                        tempthump3.BackColor = Color.GreenYellow
                        tempthump3.imagename1.Image = My.Resources.btn_grn
                        tempthump3.PictureBox1.Visible = False
                        tempthump3.lbsize.Text = ""
                    End If
                    Dim child As TellerImageThumpnail = CType(Panelphoto.Controls(imgnames.IndexOf(text)), TellerImageThumpnail)
                    child.BackColor = Color.FromArgb(255, 255, 192)
                    child.PictureBox1.Visible = True
                    child.lbsize.Text = "0%"
                    tempthump3 = child

                ElseIf value = 1 Then                    '150
                    If tempthump3 IsNot Nothing Then
                        tempthump3.BackColor = Color.Red
                    End If
                ElseIf value = 2 Then                    '155
                    If tempthump3 IsNot Nothing Then
                        tempthump3.BackColor = Color.FromArgb(255, 255, 192)
                    End If
                End If

            End If                                                                       '126
        Else
            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText3)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names


                End If

            End If                                                                       '126
        End If
    End Sub
    ''' <summary>
    ''' Same as SetText2, but for queue 4's slot, tempthump4.
    ''' </summary>
    Public Sub SetText4(ByVal text As String, ByVal value As Integer)  '200

        Dim callno As Integer
        If text.ToUpper.Contains("JPG") Then
            callno = 0
        Else
            callno = 1
        End If


        If callno = 0 Then                           '143

            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText4)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names

                    If (tempthump4 IsNot Nothing) Then                    '145
                        tempthump4.BackColor = Color.GreenYellow
                        tempthump4.imagename1.Image = My.Resources.btn_grn
                        tempthump4.PictureBox1.Visible = False
                        tempthump4.lbsize.Text = ""
                    End If
                    Dim child As TellerImageThumpnail = CType(Panelphoto.Controls(imgnames.IndexOf(text)), TellerImageThumpnail)
                    child.BackColor = Color.FromArgb(255, 255, 192)
                    child.PictureBox1.Visible = True
                    child.lbsize.Text = "0%"
                    tempthump4 = child

                ElseIf value = 1 Then                    '150
                    If tempthump4 IsNot Nothing Then
                        tempthump4.BackColor = Color.Red
                    End If
                ElseIf value = 2 Then                    '155
                    If tempthump4 IsNot Nothing Then
                        tempthump4.BackColor = Color.FromArgb(255, 255, 192)
                    End If
                End If

            End If                                                                       '126
        Else
            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText4)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names


                End If

            End If                                                                       '126
        End If
    End Sub
    ''' <summary>
    ''' Same as SetText2, but for queue 5's slot, tempthump5.
    ''' </summary>
    Public Sub SetText5(ByVal text As String, ByVal value As Integer)  '200

        Dim callno As Integer
        If text.ToUpper.Contains("JPG") Then
            callno = 0
        Else
            callno = 1
        End If


        If callno = 0 Then                           '143

            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText5)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names

                    If (tempthump5 IsNot Nothing) Then                    '145
                        tempthump5.BackColor = Color.GreenYellow
                        tempthump5.imagename1.Image = My.Resources.btn_grn
                        tempthump5.PictureBox1.Visible = False
                        tempthump5.lbsize.Text = ""
                    End If
                    Dim child As TellerImageThumpnail = CType(Panelphoto.Controls(imgnames.IndexOf(text)), TellerImageThumpnail)
                    child.BackColor = Color.FromArgb(255, 255, 192)
                    child.PictureBox1.Visible = True
                    child.lbsize.Text = "0%"
                    tempthump5 = child

                ElseIf value = 1 Then                    '150
                    If tempthump5 IsNot Nothing Then
                        tempthump5.BackColor = Color.Red
                    End If
                ElseIf value = 2 Then                    '155
                    If tempthump5 IsNot Nothing Then
                        tempthump5.BackColor = Color.FromArgb(255, 255, 192)
                    End If
                End If

            End If                                                                       '126
        Else
            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText5)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names


                End If

            End If                                                                       '126
        End If
    End Sub
    ''' <summary>
    ''' Same as SetText2, but for queue 1's slot, tempthump1.
    ''' </summary>
    Public Sub SetText1(ByVal text As String, ByVal value As Integer)  '200

        Dim callno As Integer
        If text.ToUpper.Contains("JPG") Then
            callno = 0
        Else
            callno = 1
        End If


        If callno = 0 Then                           '143

            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText1)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names

                    If (tempthump1 IsNot Nothing) Then                    '145
                        tempthump1.BackColor = Color.GreenYellow
                        tempthump1.imagename1.Image = My.Resources.btn_grn
                        tempthump1.PictureBox1.Visible = False
                        tempthump1.lbsize.Text = ""
                    End If
                    Dim child As TellerImageThumpnail = CType(Panelphoto.Controls(imgnames.IndexOf(text)), TellerImageThumpnail)
                    child.BackColor = Color.FromArgb(255, 255, 192)
                    child.PictureBox1.Visible = True
                    child.lbsize.Text = "0%"
                    tempthump1 = child

                ElseIf value = 1 Then                    '150
                    If tempthump1 IsNot Nothing Then
                        tempthump1.BackColor = Color.Red
                    End If
                ElseIf value = 2 Then                    '155
                    If tempthump1 IsNot Nothing Then
                        tempthump1.BackColor = Color.FromArgb(255, 255, 192)
                    End If
                End If

            End If                                                                       '126
        Else
            If RichTextBox2.InvokeRequired Then

                Dim d As New SetTextCallback(AddressOf SetText1)

                Me.Invoke(d, New Object() {text, value})                        '125

            Else


                If value = 0 Then                           '105

                    Dim names As String
                    names = Path.GetFileName(text)
                    RichTextBox2.Text = RichTextBox2.Text + ControlChars.NewLine + names


                End If

            End If                                                                       '126
        End If
    End Sub

#End Region

#Region "#2320 SetSize of the progress bar and increment value and filesize to panel"

    ''' <summary>
    ''' Shows progress for queue 2. When filetype is 1, the shared ProgressBar1 gets the queue's
    ''' percentage; any other filetype writes value followed by % into the current thumbnail. value
    ''' is text compared with 0 as a number, so "0" changes nothing.
    ''' </summary>
    Public Sub Setsize2(ByVal value As String, ByVal filetype As Integer)         '2320

        If filetype <> 1 Then                  '2400

            ' Each branch checks InvokeRequired on the control it is about to change: the
            ' thumbnail label here, ProgressBar1 in the filetype 1 branch.
            If tempthump2.lbsize.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize2)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump2.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        ' uploadqueue passes (n+1)*100\Count, so a queue of three photos reports
                        ' 33, 66 and 100. At 100 the bar is set and at once reset to 0; a bar
                        ' already at 100 is left alone. Every queue writes the same bar, so it
                        ' shows whichever queue reported last.
                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If 'Invoke Required Exit '2930
        Else                                                '8300

            If ProgressBar1.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize2)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else                                        '8500

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump2.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If                                            '8600

        End If
    End Sub

    ''' <summary>
    ''' Same as Setsize2, for queue 3 and tempthump3.
    ''' </summary>
    Public Sub Setsize3(ByVal value As String, ByVal filetype As Integer)         '2320

        If filetype <> 1 Then                  '2400

            If tempthump3.lbsize.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize3)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump3.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If 'Invoke Required Exit '2930
        Else                                                '8300

            If ProgressBar1.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize3)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else                                        '8500

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump3.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If                                            '8600

        End If
    End Sub

    ''' <summary>
    ''' Same as Setsize2, for queue 4 and tempthump4.
    ''' </summary>
    Public Sub Setsize4(ByVal value As String, ByVal filetype As Integer)         '2320

        If filetype <> 1 Then                  '2400

            If tempthump4.lbsize.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize4)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump4.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If 'Invoke Required Exit '2930
        Else                                                '8300

            If ProgressBar1.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize4)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else                                        '8500

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump4.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If                                            '8600

        End If
    End Sub
    ''' <summary>
    ''' Same as Setsize2, for queue 5 and tempthump5.
    ''' </summary>
    Public Sub Setsize5(ByVal value As String, ByVal filetype As Integer)         '2320

        If filetype <> 1 Then                  '2400

            If tempthump5.lbsize.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize5)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump5.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If 'Invoke Required Exit '2930
        Else                                                '8300

            If ProgressBar1.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize5)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else                                        '8500

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump5.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If                                            '8600

        End If
    End Sub
    ''' <summary>
    ''' Same as Setsize2, for queue 1 and tempthump1.
    ''' </summary>
    Public Sub Setsize1(ByVal value As String, ByVal filetype As Integer)         '2320

        If filetype <> 1 Then                  '2400

            If tempthump1.lbsize.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize1)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump1.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If 'Invoke Required Exit '2930
        Else                                                '8300

            If ProgressBar1.InvokeRequired Then

                Dim d As New SetSizeCallback(AddressOf Setsize1)
                Me.Invoke(d, New Object() {value, filetype})               '2420

            Else                                        '8500

                If value <> 0 Then                '2600

                    If filetype <> 1 Then          '2700
                        tempthump1.lbsize.Text = value & "%"     ' increment the progress size
                    Else

                        If ProgressBar1.Value < 100 Then         '2900
                            ProgressBar1.Value = value
                            If ProgressBar1.Value = 100 Then
                                ProgressBar1.Value = 0
                            End If
                        End If   '2910
                    End If   '2915
                End If 'passed  '2920
            End If                                            '8600

        End If
    End Sub


#End Region

#Region "#200 Add to failed items "

    ''' <summary>
    ''' Appends a line to the Failed Items box on the UI thread. uploadqueue passes a failed file's
    ''' path, and queue 1 passes the exception message when the documents fail.
    ''' </summary>
    Private Sub faileditems(ByVal s As String)

        If RichTextBox1.InvokeRequired Then
            Dim d As New failedtext(AddressOf faileditems)

            Me.Invoke(d, New Object() {s})

        Else
            RichTextBox1.Text = RichTextBox1.Text + ControlChars.NewLine + s
        End If
    End Sub

#End Region

#Region "#2100 Compress Part for all files"
    ''' <summary>
    ''' Runs on compressdrive. Writes a re-encoded copy of each chosen image into Reduceup, deals
    ''' the copies round-robin into the five queue lists, then starts a thread for every queue that
    ''' has work. The form is dimmed to 90% opacity while this runs.
    ''' </summary>
    Public Sub compressed()
        ' k is the queue the next image goes to. With choiceno 3 and seven images, k runs
        ' 1,2,3,1,2,3,1, so queues 1 to 3 receive 3, 2 and 2 images. With choiceno 1, or 0 when
        ' Cmbnooffiles holds no number, every image stays in queue 1.
        Dim k As Integer = 1
        If sendoption = "sendall" Then

            formopacity(0.9)
            ' Send all walks every name in the folder. Images are re-encoded and queued, the
            ' listed document types go to otherforftp, and any other file is skipped.
            For i As Integer = 0 To imagenames.Count - 1

                ' compress based on each low medium high

                Dim fileInf As System.IO.FileInfo = New System.IO.FileInfo(showimagepath & "\" & imagenames(i))
                Dim filepath As String = showimagepath & "\" & imagenames(i)
                filesize = fileInf.Length
                If fileInf.Extension.ToLower = ".bmp" Or fileInf.Extension.ToLower = ".jpeg" Or fileInf.Extension.ToLower = ".jpg" Or fileInf.Extension = ".tif" Or fileInf.Extension = ".tiff" Or fileInf.Extension.ToLower = ".gif" Or fileInf.Extension.ToLower = ".png" Then
                    Dim codecs() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()

                    Dim ici As ImageCodecInfo = Nothing
                    ' The encoder used is the first installed one whose MIME type fits the
                    ' extension. If none fits, ici stays Nothing.
                    For Each codec As ImageCodecInfo In codecs
                        If System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".jpg" OrElse System.IO.Path.GetExtension(imagenames(i)).ToLower = ".jpeg" OrElse System.IO.Path.GetExtension(imagenames(i)).ToLower = ".jpe" OrElse System.IO.Path.GetExtension(imagenames(i)).ToLower = ".jfif" Then
                            If codec.MimeType = "image/jpeg" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".bmp" OrElse System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".dib" OrElse System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".rle" Then
                            If codec.MimeType = "image/bmp" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".tif" OrElse System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".tiff" Then
                            If codec.MimeType = "image/tiff" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".png" Then
                            If codec.MimeType = "image/png" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf System.IO.Path.GetExtension(imagenames(i)).ToLower() = ".gif" Then
                            If codec.MimeType = "image/gif" Then
                                ici = codec
                                Exit For
                            End If
                        End If
                    Next codec

                    ' A fresh parameter set is made for each image; slot 0 receives the quality
                    ' level chosen below.
                    ep = New EncoderParameters()
                    Dim showimagepath1 As String = showimagepath
                    Dim imagenames1 As String = imagenames(i).ToString
                    Dim fileExtn As String = System.IO.Path.GetExtension(imagenames(i))
                    Dim res As Integer
                    Dim photoimage As Image = Nothing
                    ' The outer Try, as for selected files, catches a failed fallback.
                    Try
                    Try
                        photoimage = Image.FromFile(Path.GetFullPath(showimagepath & "\" & imagenames(i)))
                        ' The vertical DPI picks the quality and also becomes part of the output
                        ' name: beach.jpg at 72 dpi is written as Reduceup\beach_72comp.jpg.
                        res = CInt(photoimage.VerticalResolution)
                        If Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup")) Then
                            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                        End If
                        filename = Application.StartupPath + "\Reduceup\" + System.IO.Path.GetFileNameWithoutExtension(imagenames(i)) & "_" & res & "comp" & System.IO.Path.GetExtension(imagenames(i))
                        Dim bmp1 As System.Drawing.Image = CType(photoimage.Clone(), System.Drawing.Image)
                        ' Quality by level and DPI. High gives ratiovalue at 200 dpi and above, 75
                        ' from 150, 85 from 50, otherwise 90. Medium gives ratiovalue from 150, 85
                        ' from 50, otherwise 90; Low gives ratiovalue from 50, otherwise 90. So a
                        ' 300 dpi scan on High uses the radh setting, while a 96 dpi image on High
                        ' gets 85.
                        If RbH.Checked = True Then
                            ' setting for compress high based on resolution
                            If (res >= 200) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                            ElseIf (res >= 150) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 75)
                            ElseIf (res >= 50) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                            Else
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                            End If
                        ElseIf RbM.Checked = True Then
                            ' setting for compress medium based on resolution
                            If ((res >= 150)) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                            ElseIf (res >= 50) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                            Else
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)

                            End If
                        ElseIf rbL.Checked = True Then
                            ' setting for compress low based on resolution
                            If (res >= 50) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                            Else
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                            End If
                        ElseIf radwithoutcompression.Checked = True Then

                        End If
                        ' Without compression the original file is copied byte for byte instead of
                        ' being encoded again.
                        If radwithoutcompression.Checked = True Then
                            System.IO.File.Copy(filepath, filename)
                        Else                                                '1500

                            photoimage.Save(Path.GetFullPath(filename), ici, ep)
                        End If
                        ' Round-robin step: the image joins queue k and that queue's chk flag is
                        ' cleared. k then moves to the next queue if that number is within
                        ' choiceno, otherwise back to 1; after queue 5 it always goes back to 1.
                        If k = 1 Then
                            chk1 = False
                            photosforftp1.Add(filename)
                            If choiceno >= 2 Then
                                k = 2

                            Else
                                k = 1
                            End If
                        ElseIf k = 2 Then
                            chk2 = False
                            photosforftp2.Add(filename)
                            If choiceno >= 3 Then
                                k = 3

                            Else
                                k = 1
                            End If
                        ElseIf k = 3 Then
                            chk3 = False
                            photosforftp3.Add(filename)
                            If choiceno >= 4 Then
                                k = 4

                            Else
                                k = 1
                            End If

                        ElseIf k = 4 Then
                            chk4 = False
                            photosforftp4.Add(filename)
                            If choiceno >= 5 Then
                                k = 5

                            Else
                                k = 1
                            End If
                        ElseIf k = 5 Then
                            chk5 = False
                            photosforftp5.Add(filename)
                            k = 1

                        End If

                        ' Image.FromFile keeps the source file locked until photoimage is disposed
                        ' here; bmp1 is a clone that is only disposed.
                        bmp1.Dispose()
                        photoimage.Dispose()
                    Catch ex As Exception
                        If Not photoimage Is Nothing Then photoimage.Dispose()

                        ' The fallback reads the whole file into memory and draws it into a new
                        ' Bitmap, so the source file is not held open. A failure in here shows a
                        ' message and the loop moves on without queuing that file.
                        Dim sourceBmp As Bitmap = CType(Image.FromStream(New MemoryStream(System.IO.File.ReadAllBytes(showimagepath & "\" & imagenames(i))), True), Bitmap)
                        ' Drawing the source into a new Bitmap of the same size gives an image
                        ' that no longer depends on the memory stream it was decoded from.
                        Dim bmpSize As New Size(sourceBmp.Width, sourceBmp.Height)
                        Dim bm As New Bitmap(sourceBmp, bmpSize)
                        res = CInt(bm.VerticalResolution)
                        If Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup")) Then
                            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                        End If
                        filename = Application.StartupPath + "\Reduceup\" + System.IO.Path.GetFileNameWithoutExtension(imagenames(i))
                        If RbH.Checked = True Then
                            ' setting for compress high based on resolution
                            If (res >= 200) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                            ElseIf (res >= 150) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 75)
                            ElseIf (res >= 50) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                            Else
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                            End If
                        ElseIf RbM.Checked = True Then
                            ' setting for compress medium based on resolution
                            If (res >= 150) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                            ElseIf (res >= 50) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                            Else
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                            End If
                        ElseIf rbL.Checked = True Then
                            ' setting for compress low based on resolution
                            If (res >= 50) Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                            Else
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                            End If
                        ElseIf radwithoutcompression.Checked = True Then
                            ' In this fallback, without compression means an encode at quality 100
                            ' rather than a file copy.
                            ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100)

                        End If
                        bm.Save(Path.GetFullPath(filename), ici, ep)
                        bm.Dispose()
                        sourceBmp.Dispose()
                        If k = 1 Then
                            chk1 = False
                            photosforftp1.Add(filename)
                            If choiceno >= 2 Then
                                k = 2

                            Else
                                k = 1
                            End If
                        ElseIf k = 2 Then
                            chk2 = False
                            photosforftp2.Add(filename)
                            If choiceno >= 3 Then
                                k = 3

                            Else
                                k = 1
                            End If
                        ElseIf k = 3 Then
                            chk3 = False
                            photosforftp3.Add(filename)
                            If choiceno >= 4 Then
                                k = 4

                            Else
                                k = 1
                            End If

                        ElseIf k = 4 Then
                            chk4 = False
                            photosforftp4.Add(filename)
                            If choiceno >= 5 Then
                                k = 5

                            Else
                                k = 1
                            End If
                        ElseIf k = 5 Then
                            chk5 = False
                            photosforftp5.Add(filename)
                            k = 1

                        End If
                    End Try
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                ElseIf fileInf.Extension.ToLower = ".pdf" Or fileInf.Extension.ToLower = ".psd" Or fileInf.Extension.ToLower = ".doc" Or fileInf.Extension.ToLower = ".docx" Or fileInf.Extension.ToLower = ".xlsx" Or fileInf.Extension.ToLower = ".xls" Or fileInf.Extension.ToLower = ".cdr" Or fileInf.Extension.ToLower = ".dwg" Then
                    ' Documents are queued by full path, and queue 1 sends them after its images
                    ' when chkuploadall is checked.
                    otherforftp.Add(fileInf.FullName)
                End If
            Next


        Else

            formopacity(0.9)
            ' Send selected walks Configuration.orgselectedarr, the original paths of the pressed
            ' thumbnails. Only image types are handled here, so otherforftp gets nothing on this
            ' path.
            For idx As Integer = 0 To Configuration.orgselectedarr.Count - 1

                ' Below loop using for to compress images 
                Dim fileInf As System.IO.FileInfo = New System.IO.FileInfo(Configuration.orgselectedarr(idx))
                filesize = fileInf.Length
                If fileInf.Extension.ToLower = ".bmp" Or fileInf.Extension.ToLower = ".jpeg" Or fileInf.Extension.ToLower = ".jpg" Or fileInf.Extension = ".tif" Or fileInf.Extension = ".tiff" Or fileInf.Extension.ToLower = ".gif" Or fileInf.Extension.ToLower = ".png" Then
                    Try
                        Dim codecs() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()

                        Dim ici As ImageCodecInfo = Nothing
                        For Each codec As ImageCodecInfo In codecs
                            If System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".jpg" OrElse System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower = ".jpeg" OrElse System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower = ".jpe" OrElse System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower = ".jfif" Then
                                If codec.MimeType = "image/jpeg" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".bmp" OrElse System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".dib" OrElse System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".rle" Then
                                If codec.MimeType = "image/bmp" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".tif" OrElse System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".tiff" Then
                                If codec.MimeType = "image/tiff" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".png" Then
                                If codec.MimeType = "image/png" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf System.IO.Path.GetExtension(Configuration.orgselectedarr(idx)).ToLower() = ".gif" Then
                                If codec.MimeType = "image/gif" Then
                                    ici = codec
                                    Exit For
                                End If
                            End If
                        Next codec

                        ep = New EncoderParameters()
                        ' compress high, medium, Low
                        Dim res As Integer
                        Dim photoimage As Image = Nothing
                        Try
                            photoimage = Image.FromFile(Path.GetFullPath(Configuration.orgselectedarr.Item(idx)))
                            res = CInt(photoimage.VerticalResolution)
                            If Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup")) Then
                                System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                            End If
                            ' Output names follow the same pattern as in send all. If the output
                            ' already exists in Reduceup it is not encoded again but is still
                            ' queued, so sending the same selection twice reuses the earlier copy
                            ' until the next load clears Reduceup.
                            filename = Application.StartupPath + "\Reduceup\" + System.IO.Path.GetFileNameWithoutExtension(Configuration.orgselectedarr.Item(idx)) & "_" & res & "comp" & System.IO.Path.GetExtension(Configuration.orgselectedarr.Item(idx))

                            If Not System.IO.File.Exists(filename) Then
                                Dim bmp1 As System.Drawing.Image = CType(photoimage.Clone(), System.Drawing.Image)
                                If RbH.Checked = True Then
                                    ' setting for compress high based on resolution
                                    If (res >= 200) Then
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                                    ElseIf (res >= 150) Then
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 75)
                                    ElseIf (res >= 50) Then
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                                    Else
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                                    End If
                                ElseIf RbM.Checked = True Then
                                    ' setting for compress medium based on resolution
                                    If (res >= 150) Then
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                                    ElseIf (res >= 50) Then
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                                    Else
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                                    End If
                                ElseIf rbL.Checked = True Then
                                    ' setting for compress low based on resolution
                                    If (res >= 50) Then
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                                    Else
                                        ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                                    End If

                                ElseIf radwithoutcompression.Checked = True Then
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100)

                                End If
                                ' On this path it is the clone bmp1 that gets encoded, and without
                                ' compression means quality 100 rather than a copy.
                                bmp1.Save(Path.GetFullPath(filename), ici, ep)

                                bmp1.Dispose()
                            End If

                            If k = 1 Then
                                chk1 = False
                                photosforftp1.Add(filename)
                                If choiceno >= 2 Then
                                    k = 2

                                Else
                                    k = 1
                                End If
                            ElseIf k = 2 Then
                                chk2 = False
                                photosforftp2.Add(filename)
                                If choiceno >= 3 Then
                                    k = 3

                                Else
                                    k = 1
                                End If
                            ElseIf k = 3 Then
                                chk3 = False
                                photosforftp3.Add(filename)
                                If choiceno >= 4 Then
                                    k = 4

                                Else
                                    k = 1
                                End If

                            ElseIf k = 4 Then
                                chk4 = False
                                photosforftp4.Add(filename)
                                If choiceno >= 5 Then
                                    k = 5

                                Else
                                    k = 1
                                End If
                            ElseIf k = 5 Then
                                chk5 = False
                                photosforftp5.Add(filename)
                                k = 1

                            End If
                            photoimage.Dispose()
                        Catch ex As Exception
                            If Not photoimage Is Nothing Then photoimage.Dispose()

                            Dim sourceBmp As Bitmap = CType(Image.FromStream(New MemoryStream(System.IO.File.ReadAllBytes(Configuration.orgselectedarr(idx))), True), Bitmap)
                            Dim bmpSize As New Size(sourceBmp.Width, sourceBmp.Height)
                            Dim bm As New Bitmap(sourceBmp, bmpSize)
                            ' This fallback takes the horizontal DPI for both the name and the
                            ' quality, and it skips the save when a file of that name is already
                            ' there.
                            res = CInt(sourceBmp.HorizontalResolution)
                            If Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup")) Then
                                System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                            End If
                            filename = Application.StartupPath + "\Reduceup\" + System.IO.Path.GetFileNameWithoutExtension(Configuration.orgselectedarr.Item(idx)) & "_" & res & "comp" & System.IO.Path.GetExtension(Configuration.orgselectedarr.Item(idx))
                            If RbH.Checked = True Then
                                ' setting for compress high based on resolution
                                If (res >= 200) Then
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                                ElseIf (res >= 150) Then
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 75)
                                ElseIf (res >= 50) Then
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                                Else
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                                End If
                            ElseIf RbM.Checked = True Then
                                ' setting for compress medium based on resolution
                                If (res >= 150) Then
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                                ElseIf (res >= 50) Then
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85)
                                Else
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                                End If
                            ElseIf rbL.Checked = True Then
                                ' setting for compress low based on resolution
                                If (res >= 50) Then
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Configuration.ratiovalue))
                                Else
                                    ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90)
                                End If
                            ElseIf radwithoutcompression.Checked = True Then
                                ep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100)

                            End If
                            If Not System.IO.File.Exists(filename) Then
                                bm.Save(Path.GetFullPath(filename), ici, ep)
                            End If
                            bm.Dispose()
                            sourceBmp.Dispose()
                            If k = 1 Then
                                chk1 = False
                                photosforftp1.Add(filename)
                                If choiceno >= 2 Then
                                    k = 2

                                Else
                                    k = 1
                                End If
                            ElseIf k = 2 Then
                                chk2 = False
                                photosforftp2.Add(filename)
                                If choiceno >= 3 Then
                                    k = 3

                                Else
                                    k = 1
                                End If
                            ElseIf k = 3 Then
                                chk3 = False
                                photosforftp3.Add(filename)
                                If choiceno >= 4 Then
                                    k = 4

                                Else
                                    k = 1
                                End If

                            ElseIf k = 4 Then
                                chk4 = False
                                photosforftp4.Add(filename)
                                If choiceno >= 5 Then
                                    k = 5

                                Else
                                    k = 1
                                End If
                            ElseIf k = 5 Then
                                chk5 = False
                                photosforftp5.Add(filename)
                                k = 1

                            End If
                        End Try
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If

            Next                                        ' reducepass


        End If

        ' Opacity returns to full once every file has been processed, before any queue starts.
        formopacity(1)

        AfterCompression()                      ' hides the compression label
        ' All queued files are counted before any queue starts (fileAnswered counts them down), and
        ' so are the queues that start, plus one that this sub lets go of once all are started.
        selectedfilescount = photosforftp1.Count + photosforftp2.Count + photosforftp3.Count + photosforftp4.Count + photosforftp5.Count
        ' If queues 1 and 2 hold files, runningqueues starts at 3, and the two queue ends plus the
        ' queueEnded call below bring it to 0. If nothing was queued it starts at 1, so the call
        ' below alone enables the controls again.
        runningqueues = 1 + If(photosforftp1.Count > 0 Or otherforftp.Count > 0, 1, 0) + If(photosforftp2.Count > 0, 1, 0) + If(photosforftp3.Count > 0, 1, 0) + If(photosforftp4.Count > 0, 1, 0) + If(photosforftp5.Count > 0, 1, 0)
        If photosforftp1.Count > 0 Or otherforftp.Count > 0 Then
            ' Queue 1 also starts when it has no images but documents are waiting, because only
            ' queue 1 sends the documents and the note.
            uploadDrive = New Thread(AddressOf uploadpart_one)
            uploadDrive.Start()
        End If

        If photosforftp2.Count > 0 Then                     '355                                  ' If Photos are there      '365
            uploaddrive2 = New Thread(AddressOf uploadpart_two)
            uploaddrive2.Start()
        End If


        If photosforftp3.Count > 0 Then
            uploaddrive3 = New Thread(AddressOf uploadpart_three)
            uploaddrive3.Start()
        End If

        If photosforftp4.Count > 0 Then
            uploaddrive4 = New Thread(AddressOf uploadpart_four)
            uploaddrive4.Start()
        End If


        If photosforftp5.Count > 0 Then                     '355                                  ' If Photos are there      '365
            uploaddrive5 = New Thread(AddressOf uploadpart_five)
            uploaddrive5.Start()
        End If


        threadflg = True
        queueEnded()
    End Sub

#End Region

#Region "#95 set the lbl text invoke "

    ''' <summary>
    ''' Sets the status label on the UI thread; queueEnded uses it to report that the upload is
    ''' complete.
    ''' </summary>
    Public Sub Setlabeltext(ByVal value As String)
        If lblstatus.InvokeRequired Then
            Dim d As New delSetlabeltext(AddressOf Setlabeltext)

            Me.Invoke(d, New Object() {value})

        Else
            lblstatus.Text = value
        End If
    End Sub

#End Region

#Region "Other Formats Non images"
    ''' <summary>
    ''' Adds a document name to the richother checklist; Allotherfiles later reads each item's
    ''' checked state by index.
    ''' </summary>
    Public Sub addrichtextbox(ByVal value As String)
        If richother.InvokeRequired Then
            Dim d As New delSetlabeltext(AddressOf addrichtextbox)

            Me.Invoke(d, New Object() {value})

        Else
            Dim k As String = value
            richother.Items.Add(k)
        End If

    End Sub
#End Region

#Region "#5 AfterCompression"

    ''' <summary>
    ''' Hides the compressing label once compressed has finished every copy.
    ''' </summary>
    Public Sub AfterCompression()

        If Me.InvokeRequired Then

            Dim d As New delAfterCompression(AddressOf AfterCompression)
            Me.Invoke(d)
        Else
            lblcompress.Visible = False

        End If
    End Sub

#End Region

#Region "66 form opacity"

    ''' <summary>
    ''' Changes the form's opacity on the UI thread; compressed dims the form to 0.9 while it works
    ''' and sets 1 afterwards.
    ''' </summary>
    Public Sub formopacity(ByVal f As Single)

        If Me.InvokeRequired Then

            Dim d As New delformopacity(AddressOf formopacity)
            Me.Invoke(d, New Object() {f})
        Else
            Me.Opacity = f
        End If
    End Sub

#End Region

#Region "Files are compressed and ready to send"
    ''' <summary>
    ''' Offers one file to receiverId over the chat socket instead of by FTP. The offer carries a
    ''' client id made of the own login id followed by a random number, state "0", the name, path,
    ''' caption folder, total file count and size. It is written with BinaryFormatter through a
    ''' buffered secure stream on the shared socket. The caller holds the socket lock for the whole
    ''' call, including the three-second pause afterwards.
    ''' </summary>
    Private Sub sendFilewithoutip(ByVal filename As String, ByVal filepath As String, ByVal filecount As Integer, ByVal filesize As String)
        Try
            frmMain.transferForm = Me
            Dim groupchatid As String = Telrotix.general.getRandomNumber
            Dim senderid As String = Telrotix.general.getSelfLoginID
            Dim clientid As String = senderid + groupchatid

            Dim ftconf As TellerChatLibrary.chatlibrary.FTConfirmationClient = New TellerChatLibrary.chatlibrary.FTConfirmationClient(clientid, "0", filename, filepath, receiverId, upfolder, filecount, filesize)
            Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim bs As New System.IO.BufferedStream(New Org.Mentalis.Security.Ssl.SecureNetworkStream(Telrotix.general.getSocket))
            bf.Serialize(bs, ftconf)
            bs.Flush()
            Thread.Sleep(3000)
        Catch ex As Exception

            If ex.Message.StartsWith("The input stream is not a valid binary") Or ex.Message.StartsWith("Exception of type 'System.OutOfMemoryException'") Then
                ' Either of these two failures sends the offer again, built from actualfilename,
                ' actualfilepath and the current selectedfilescount.
                sendFilewithoutip(actualfilename, actualfilepath, selectedfilescount, filesize)

            ElseIf Not TypeOf ex Is ThreadAbortException Then
                ' A stopped service ("Value does not fall within the expected range") or any
                ' other failure, such as a closed socket, stops the sending.
                MsgBox("Connection Failed........Please Try After sometime")
                ' uploadDrive is queue 1's thread, so when queue 1 is the caller this aborts the
                ' current thread.
                uploadDrive.Abort()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Streams one accepted file as records that all carry the same key: "0" opens the transfer,
    ''' one "1" record per block of bytes follows, and "2" closes it. A "4" record comes after that
    ''' when this was the last file answered. fileAnswered calls this while holding the socket lock,
    ''' so the records of two files do not interleave.
    ''' </summary>
    Public Sub sendFileBytes(ByVal sendfilename As String, ByVal key As String, Optional ByVal retries As Integer = 0)
        Dim fs As FileStream = Nothing
        Try
            Dim fileInf As FileInfo = New FileInfo(sendfilename)
            filesize = fileInf.Length.ToString
            fs = fileInf.OpenRead()                      '2380
            ' bufferSize 1023 makes a 1024-byte array, and each read asks for at most 1023 bytes.
            ' A block of k bytes is copied into an array of exactly k bytes, so no bytes left over
            ' from the previous block are sent. A 2500-byte file normally goes as blocks of 1023,
            ' 1023 and 454.
            Dim bufferSize As Integer = 1023
            Dim buffer(bufferSize) As Byte

            ' The key is stored before anything is sent, so that fileAnswered can still close the
            ' transfer with it if the final answer is a decline.
            SetKey(key)
            Dim customFile1 As TellerChatLibrary.chatlibrary.CustomFile
            Dim customFile2 As TellerChatLibrary.chatlibrary.CustomFile
            ' The opening "0" record carries no bytes.
            customFile1 = New TellerChatLibrary.chatlibrary.CustomFile(key, "0", Nothing, receiverId)
            Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim bs As New System.IO.BufferedStream(New Org.Mentalis.Security.Ssl.SecureNetworkStream(Telrotix.general.getSocket))
            bf.Serialize(bs, customFile1)
            SendByteCount = 0
            Dim buffer1() As Byte

            Dim k As Integer = fs.Read(buffer, 0, buffer.Length - 1)   '2388

            Do While k > 0                             '2389

                ' fileTransferStarted stays true while blocks are going out and becomes false once
                ' the "2" record is written.
                setFileTransferStarted(True)             '2395

                If (k < 1024) Then
                    ReDim buffer1(k - 1) ' buffer is 1024 byte in size
                    Array.Copy(buffer, buffer1, k)
                    customFile1 = New TellerChatLibrary.chatlibrary.CustomFile(key, "1", buffer1, receiverId)
                    SendByteCount = SendByteCount + k
                Else
                    customFile1 = New TellerChatLibrary.chatlibrary.CustomFile(key, "1", buffer, receiverId)
                End If

                bf.Serialize(bs, customFile1)
                ' A 30 ms pause follows each block, so the 2500-byte example spends at least 90 ms
                ' in pauses.
                Thread.Sleep(30)
                k = fs.Read(buffer, 0, buffer.Length - 1)

            Loop
            ' The closing "2" record also carries no bytes. The buffered stream writes through
            ' whenever its buffer fills and is flushed explicitly after this record.
            customFile2 = New TellerChatLibrary.chatlibrary.CustomFile(key, "2", Nothing, receiverId)
            bf.Serialize(bs, customFile2)
            setFileTransferStarted(False)
            bs.Flush()                                    '2417

            fs.Close()
            ' fileAnswered raised this flag when the count of answers reached zero; it is lowered
            ' again once the "4" record has gone out.
            If sendcompletefilesflg Then

                Dim customFile3 As TellerChatLibrary.chatlibrary.CustomFile
                customFile3 = New TellerChatLibrary.chatlibrary.CustomFile(key, "4", Nothing, receiverId)
                bf.Serialize(bs, customFile3)
                bs.Flush()
                sendcompletefilesflg = False

            End If

        Catch ex As Exception
            ' The file stream is closed first, so the retry can open the file again.
            If Not fs Is Nothing Then fs.Close()
            If ex.Message.StartsWith("An I/O exception occurred.") And retries < 3 Then

                ' The retry repeats the whole call, up to three times: the file is read again from
                ' byte zero and a new "0" message is sent.
                sendFileBytes(sendfilename, key, retries + 1)
            ElseIf Not TypeOf ex Is ThreadAbortException Then
                ' A stopped service ("Value does not fall within the expected range") or any
                ' other failure stops the sending with a message.
                MsgBox("Connection Failed........Please Try After sometime")
                uploadDrive.Abort()
            End If

        End Try
    End Sub


#End Region

#Region "#7 check the status of Ft completing"

    ''' <summary>
    ''' Closes the form on the UI thread; FormClosed then aborts the compression and queue threads.
    ''' fileAnswered calls this when the last answer is a decline.
    ''' </summary>
    Public Sub checkFTCompleteStatus()                      '213

        If Me.InvokeRequired Then
            Dim d As New delcloseform(AddressOf checkFTCompleteStatus)
            Me.Invoke(d)
        Else                                            '208
            Me.Close()
        End If

    End Sub
#End Region

#Region "14 check the ftpstatus and set FT STarted"
    ''' <summary>
    ''' Tells whether sendFileBytes is in the middle of sending blocks.
    ''' </summary>
    Public Function getFileTransferStarted() As Boolean

        Return fileTransferStarted
    End Function

    Public Sub setFileTransferStarted(ByVal transferStarted As Boolean)

        fileTransferStarted = transferStarted
    End Sub
#End Region

#Region "#8 set key "
    Public Sub SetKey(ByVal Key As String)

        Me.Key = Key
    End Sub
#End Region

#Region "15   status of connect 3 "

    Public Function getBlnStop() As Boolean

        Return blnStop
    End Function

    Public Sub setBlnStop(ByVal blnStop As Boolean)                 ' test1 

        Me.blnStop = blnStop

    End Sub



#End Region

#Region "E Files to FTP Server connecting and uploading files to the server"

    ''' <summary>
    ''' Each call logs in afresh, walks down the folder chain (client name, then date, then caption
    ''' parts) creating any folder it needs, reports the file name, and then uploads the file. bool1
    ''' is passed to UploadFile1 unchanged.
    ''' </summary>
    Public Sub webfileupload(ByVal name As String, ByVal bool1 As Boolean)

        ' The date folder name is the two-digit day, the short month name and the two-digit year
        ' joined by underscores, taken from the local clock for every file.
        Dim foldercreate As String = Format(Now, "dd_MMM_yy")                     ' name of the date folder on the server
        ' A new connection object is made for every file, on port 21, with publicIP passed for
        ' both host arguments. It is local, so queues that upload at the same time don't share one.
        Dim ff As New clsftp(publicIP, publicIP, userName, pwd, 21)
        Dim loggedin As Boolean = ff.Login
        If loggedin Then                                             ' checking the ftp login condition
            ' Both branches change into the folder, so when the create returns False for a folder
            ' that already exists, the upload still ends up inside it.
            If (ff.CreateDirectory(clientusername)) Then                                  ' 
                ff.ChangeDirectory(clientusername)                                        ' creates the new folder in the server and change the folder
            Else
                ff.ChangeDirectory(clientusername)                 ' changes the folder if the folder present
            End If
            If ff.CreateDirectory(foldercreate) Then
                ff.ChangeDirectory(foldercreate)
            Else
                ff.ChangeDirectory(foldercreate)
            End If
            Dim filen As String()                                ' splitting the caption into folder names
            ' Only the first separator found is used, tested in the order ; then \ then , then /.
            ' So "Orders;Shop/A" splits into Orders and Shop/A. Parts are trimmed and blank ones
            ' skipped, so "Orders; ;Shop" gives the folder Orders with Shop nested inside it.
            If upfolder.Contains(";") Then
                filen = upfolder.Split(";")                                                  ' spliting the name to different index
            ElseIf upfolder.Contains("\") Then
                filen = upfolder.Split("\")                                                  ' spliting the name to different index
            ElseIf upfolder.Contains(",") Then
                filen = upfolder.Split(",")
            ElseIf upfolder.Contains("/") Then
                filen = upfolder.Split("/")                                                  ' spliting the name to different index
            Else
                ReDim filen(0)

                filen(0) = upfolder
            End If


            For k As Integer = 0 To filen.Length - 1                                                  ' looping the each filenames for creating the folder in server
                If Trim(filen(k)) <> "" Then                                               ' condition to check weather the filename is empty not            
                    If ff.CreateDirectory(Trim(filen(k))) Then
                        ff.ChangeDirectory(Trim(filen(k)))
                    Else
                        ff.ChangeDirectory(Trim(filen(k)))
                    End If
                End If
            Next

        End If

        Dim path As String
        ' Takes the part after the last backslash: ...\Reduceup\beach_72comp.jpg gives
        ' beach_72comp.jpg, which the next step turns into beach.jpg.
        path = name.Substring(name.LastIndexOf("\") + 1)

        ' SetText1 receives the bare file name without the "_<dpi>comp" that compressed added, which
        ' matches how imgnames stores names. Every upload made here reports through queue 1's
        ' thumbnail slot, whichever thread calls it.
        SetText1(System.Text.RegularExpressions.Regex.Replace(path, "_\d+comp(?=\.[^.]*$)", ""), 0)

        ' Without a login there is no folder to upload into, so the file is marked and listed as failed.
        If Not loggedin Then Throw New Exception("FTP login failed")
        ff.UploadFile1(name, bool1)                                   ' this part for the uploading the files
    End Sub                                                 '151
#End Region


#Region "#6 Delete Files"

    ''' <summary>
    ''' Empties Reduceup and the files inside each Reduce subfolder, leaving the folders in place.
    ''' Any failure ends the cleanup silently, and the remaining files stay.
    ''' </summary>
    Public Sub deletefiles()

        Try
            For Each sFile As String In System.IO.Directory.GetFiles(Application.StartupPath & "\Reduceup\")
                System.IO.File.Delete(sFile)
            Next

            For Each sFolder As String In System.IO.Directory.GetDirectories(Application.StartupPath & "\Reduce\")
                Dim sFile As String
                For Each sFile In System.IO.Directory.GetFiles(sFolder)
                    System.IO.File.Delete(sFile)
                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Empties Reduceup\Text; the load creates that folder just before calling this.
    ''' </summary>
    Public Sub deletetextfiles()
        For Each sFile As String In System.IO.Directory.GetFiles(Application.StartupPath & "\Reduceup\Text")
            System.IO.File.Delete(sFile)
        Next
    End Sub
    ''' <summary>
    ''' Only queue 1 is aborted here. The Close that follows raises FormClosed, which aborts the
    ''' compression thread and every queue.
    ''' </summary>
    Private Sub ButClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                            Handles ButClose.Click
        ' uploadDrive is Nothing when queue 1 got no files, so it is checked as well as threadflg.
        If threadflg AndAlso uploadDrive IsNot Nothing Then
            uploadDrive.Abort()
        End If
        Me.Close()                                                                         '8800

    End Sub

#Region "Send Selected, Send All and the upload queues"

    Private runningqueues As Integer

    ''' <summary>
    ''' Send selected needs at least one pressed thumbnail. orgselectedarr is emptied each time a
    ''' new folder is scanned, so a selection never spans two folders.
    ''' </summary>
    Private Sub ButSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Configuration.orgselectedarr.Count = 0 Then
            MsgBox("Please select an image")
            Exit Sub
        End If
        startsend("sendselected")
    End Sub

    ''' <summary>
    ''' Send all needs no selection and queues every supported file of the folder being shown.
    ''' </summary>
    Private Sub ButUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        startsend("sendall")
    End Sub

    ''' <summary>
    ''' choiceno is the number after the last "-" of Cmbnooffiles, so "Three -3" gives 3.
    ''' </summary>
    Private Sub startsend(ByVal s As String)
        sendoption = s
        ' Val reads the leading number of the text after the last dash, so "Five -5" gives 5. Text
        ' without a dash is read whole: "3" gives 3, while "Three" gives 0 and sends everything
        ' through queue 1.
        choiceno = CInt(Val(Mid(Cmbnooffiles.Text, InStrRev(Cmbnooffiles.Text, "-") + 1)))
        ' The controls are disabled before compression starts, so no second send and no new folder
        ' can begin while this one runs.
        setButtonValue(False)
        CallAfterServerResponse()
    End Sub

    ''' <summary>
    ''' Queue 1 passes first = True, which makes it send the documents and the note after its
    ''' images.
    ''' </summary>
    Private Sub uploadpart_one()
        uploadqueue(photosforftp1, AddressOf SetText1, AddressOf Setsize1, True)
    End Sub

    Private Sub uploadpart_two()
        uploadqueue(photosforftp2, AddressOf SetText2, AddressOf Setsize2, False)
    End Sub

    Private Sub uploadpart_three()
        uploadqueue(photosforftp3, AddressOf SetText3, AddressOf Setsize3, False)
    End Sub

    Private Sub uploadpart_four()
        uploadqueue(photosforftp4, AddressOf SetText4, AddressOf Setsize4, False)
    End Sub

    Private Sub uploadpart_five()
        uploadqueue(photosforftp5, AddressOf SetText5, AddressOf Setsize5, False)
    End Sub

    ''' <summary>
    ''' Sends one queue: by FTP when publicIP is set (a file that fails turns red and goes to the
    ''' Failed Items box; an abort when the window closes just ends it), else as offers over the
    ''' chat connection. The first queue then sends the
    ''' checked files of other formats and the note, by FTP.
    ''' </summary>
    Private Sub uploadqueue(ByVal photos As ArrayList, ByVal settext As SetTextCallback, ByVal setsize As SetSizeCallback, ByVal first As Boolean)
        ' For each file: without publicIP, the offer goes out under the socket lock it shares with
        ' fileAnswered. With publicIP, the FTP upload runs without any lock, alongside the other
        ' queues.
        For n As Integer = 0 To photos.Count - 1
            Dim photo As String = photos(n)
            If publicIP = "" Then
                SyncLock Telrotix.general.getSocket()
                    actualfilename = Path.GetFileName(photo)
                    actualfilepath = photo
                    sendFilewithoutip(actualfilename, actualfilepath, selectedfilescount, New FileInfo(photo).Length.ToString())
                End SyncLock
            Else
                Try
                    webfileupload(photo, False)
                Catch ex As Exception When Not TypeOf ex Is ThreadAbortException
                    ' A failed upload turns the queue's current thumbnail red and lists the file's
                    ' full path under Failed Items; the loop then carries on with the next file.
                    settext(photo, 1)
                    faileditems(photo)
                End Try
            End If
            ' After each file the queue's share is shown: file 2 of 4 gives 2*100\4 = 50, and
            ' integer division makes the last value exactly 100.
            setsize(CStr((n + 1) * 100 \ photos.Count), 1)
        Next
        ' The queue is cleared so a later send starts from an empty list, because compressed only
        ' ever appends.
        photos.Clear()
        ' Documents and the note are only sent on the FTP path; on the chat path queue 1 ends
        ' after its offers.
        If first And publicIP <> "" Then
            If chkuploadall.Checked Then
                Try
                    Allotherfiles()
                Catch ex As Exception When Not TypeOf ex Is ThreadAbortException
                    faileditems(ex.Message)
                End Try
            End If
            otherforftp.Clear()
            ' The note goes last, so RichTextBox2 by then lists every name reported so far.
            setRichText(Format(Now, "HHmmss"))
        End If
        queueEnded()
    End Sub

    ''' <summary>
    ''' The last queue to end brings the controls back.
    ''' </summary>
    Private Sub queueEnded()
        ' The decrement and the test happen under one lock, so only the caller that brings the
        ' count to 0 goes on to enable the controls.
        SyncLock photosforftp1
            runningqueues = runningqueues - 1
            If runningqueues > 0 Then Exit Sub
        End SyncLock
        setButtonValue(True)
        Setlabeltext("Upload completed")
    End Sub

    ''' <summary>
    ''' MainForm1 calls this on a worker thread when the contact answers a file offered by
    ''' sendFilewithoutip; the last answer, whatever it is, ends the transfer.
    ''' </summary>
    Public Sub fileAnswered(ByVal sendfilename As String, ByVal key As String, ByVal accepted As Boolean)
        ' Holding the socket lock keeps this answer's records from mixing with offers that the
        ' queues are still sending.
        SyncLock Telrotix.general.getSocket()
            ' With three files offered, the answers bring the count to 2, 1 and 0, and only the
            ' third answer raises sendcompletefilesflg.
            selectedfilescount = selectedfilescount - 1
            If selectedfilescount = 0 Then sendcompletefilesflg = True
            If accepted Then
                sendFileBytes(sendfilename, key)
            ElseIf sendcompletefilesflg And Me.Key <> "" Then
                ' The last answer declined: the "4" record goes with the last accepted file's key.
                Telrotix.general.sendObject(New TellerChatLibrary.chatlibrary.CustomFile(Me.Key, "4", Nothing, receiverId))
                sendcompletefilesflg = False
            End If
        End SyncLock
        ' No file was accepted, so no FTCompleteStatusClient comes: the window closes now.
        If sendcompletefilesflg And Not accepted Then checkFTCompleteStatus()
    End Sub

#End Region

#Region "#260 met  before proceed Other format file transfer "

    Public Delegate Sub DelCallAfterServerResponse()
    ''' <summary>
    ''' On the UI thread, shows the compressing label and sets upfolder from the caption box, or to
    ''' "Caption" when it is empty. It then starts compressed on compressdrive, so the form stays
    ''' responsive during encoding.
    ''' </summary>
    Public Sub CallAfterServerResponse()
        If Me.InvokeRequired Then
            Dim del As New DelCallAfterServerResponse(AddressOf CallAfterServerResponse)
            Me.Invoke(del)
        Else
            lblcompress.Visible = True

            If txt_caption.Text <> "" Then                    '495
                upfolder = txt_caption.Text
            Else
                upfolder = "Caption"

            End If
            compressdrive = New Thread(AddressOf compressed)
            compressdrive.Start()

        End If

    End Sub

#End Region


#Region "445 Panel visible added"

    ''' <summary>
    ''' Shows or hides the loading panel, Panel1, from showprgphoto's thread.
    ''' </summary>
    Private Sub pnlvisible(ByVal x As Boolean)
        If (Me.InvokeRequired) Then
            Dim d As New pnlvisiblecallback(AddressOf pnlvisible)

            Me.Invoke(d, New Object() {x})
        Else
            Panel1.Visible = x
        End If
    End Sub

#End Region


#Region "#430 Showprgphoto "

    ''' <summary>
    ''' Runs on prgphotothread for the folder in varselpath. It resets the name lists and the
    ''' selection, caches a reduced copy of each image under Reduce\&lt;folder index&gt;, and shows
    ''' each newly cached image in prgphoto. It then records a new folder in foldername.txt and
    ''' starts copyimages to build the thumbnails.
    ''' </summary>
    Public Sub showprgphoto()

        Try
            ' show current photo to the panel area
            '---------------------------------------- 440 --------------------------------------------------'
            showimagepath = varselpath
            showprgphotostate = 1
            threadrunning = 1
            imagenames.Clear()
            imgnames.Clear()
            Configuration.orgselectedarr.Clear()
            '-----------------------------------------------------------------------------------------------'

            If foldernames.Contains(varselpath) = False Then
                ' A new folder takes the next free index: with two known folders it gets 2, the
                ' index it will hold once it is appended below.
                foldername = foldernames.Count
            Else
                foldername = foldernames.IndexOf(varselpath)
            End If

            Dim imgs As String() = System.IO.Directory.GetFiles(varselpath)
            Dim f As String


            For Each f In imgs

                Dim fileInf As System.IO.FileInfo = New System.IO.FileInfo(f)
                Dim imgname = System.IO.Path.GetFileName(f)
                imagenames.Add(imgname)
                ' Contains on the whole name decides which list a file joins; the cache step below
                ' tests the exact extension instead.
                If imgname.ToLower.Contains(".bmp") Or imgname.ToLower.Contains(".jpeg") Or imgname.ToLower.Contains(".jpg") Or imgname.ToLower.Contains(".tif") Or imgname.ToLower.Contains(".tiff") Then
                    imgnames.Add(imgname)

                ElseIf imgname.ToLower.Contains(".pdf") Or imgname.ToLower.Contains(".psd") Or imgname.ToLower.Contains(".doc") Or imgname.ToLower.Contains(".docx") Or imgname.ToLower.Contains(".xlsx") Or imgname.ToLower.Contains(".xls") Or imgname.ToLower.Contains(".cdr") Or imgname.ToLower.Contains(".dwg") Then
                    addrichtextbox(imgname)
                End If


                If fileInf.Extension.ToLower = ".bmp" Or fileInf.Extension.ToLower = ".jpeg" Or fileInf.Extension.ToLower = ".jpg" Or fileInf.Extension.ToLower = ".tif" Or fileInf.Extension.ToLower = ".tiff" Then
                    If Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduce\" & foldername)) Then
                        System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduce\" & foldername)
                    End If



                    ' Only images not yet in the cache are processed, and only then is the loading
                    ' panel shown.
                    If Not System.IO.File.Exists(Application.StartupPath & "\Reduce\" & foldername & "\" & imgname) Then
                        If Not Panel1.Visible Then
                            pnlvisible(True)
                        End If
                        ' A file under 512 KB is copied into the cache unchanged; a larger one
                        ' goes through imgreduce with factor 0.33. So a 400,000-byte photo is
                        ' copied and a 2,000,000-byte one is reduced.
                        If CheckSize(fileInf.Length, "Reduce") Or fileInf.Extension.ToLower = ".pdf" Then

                            Configuration.syncfilecopy(fileInf.FullName, Application.StartupPath & "\Reduce\" & foldername & "\" & imgname)
                        Else

                            imgreduce.reducefile(fileInf.FullName, Application.StartupPath & "\Reduce\" & foldername & "\" & imgname, 0.33)

                        End If

                        ' The cached copy is read into memory so the preview does not hold the
                        ' cache file open; prgphoto shows a clone of the decoded bitmap.
                        ms = New MemoryStream(System.IO.File.ReadAllBytes(Application.StartupPath & "\Reduce\" & foldername & "\" & imgname))
                        If fileInf.Extension.ToLower = ".pdf" Then

                        Else
                            temfile = CType(Image.FromStream(ms), Bitmap)
                            prgphoto.Image = CType(temfile.Clone(), Bitmap)
                        End If
                    End If
                Else

                End If

            Next

            pnlvisible(False)

            no = imagenames.Count
            ' An empty folder stops here, so it is never recorded and no thumbnails are built for
            ' it.
            If imagenames.Count = 0 Then
                Exit Sub
            End If

            If foldernames.Contains(varselpath) = False Then
                ' The folder is appended to foldername.txt only after scanning, and its new index
                ' equals the cache subfolder number chosen above.
                fs1 = New FileStream(Application.StartupPath & "\foldername.txt", FileMode.Append, FileAccess.Write)
                Dim sr1 As StreamWriter = New StreamWriter(fs1)
                sr1.WriteLine(varselpath)
                sr1.Close()
                fs1.Close()
                foldernames.Add(varselpath)
            End If
            thumbcopy = New Thread(AddressOf copyimages)
            thumbcopy.Start()
            showprgphotostate = 0
            threadrunning = 0

        Catch ex As Exception
            ' A file that can't be cached ends the loading with a message; an abort for the next
            ' folder ends it quietly.
            If Not TypeOf ex Is ThreadAbortException Then
                pnlvisible(False)
                MsgBox(ex.Message)
            End If
        End Try

    End Sub

#End Region

#Region "#575 copy thumbimages"

    ''' <summary>
    ''' Runs on thumbcopy. The state flags let a new tree selection abort it while thumbnails are
    ''' still being added.
    ''' </summary>
    Public Sub copyimages()
        threadrunning = 1
        thumbcopystate = 1
        showimage(imagenames, showimagepath)
        threadrunning = 0
        thumbcopystate = 0

    End Sub

#End Region

#Region "#420 show image "

    ''' <summary>
    ''' Builds a thumbnail control for each image name from its cached copy in Reduce\&lt;index of
    ''' fldpath&gt;, wires its press and hover events, and adds it to Panelphoto on the UI thread.
    ''' Any failure ends the loop silently, keeping the thumbnails added so far.
    ''' </summary>
    Private Sub showimage(ByVal imgnames As ArrayList, ByVal fldpath As String)
        Try

            panelphotoclear()                                 '190
            newx = 10
            newy = 5
            count = 0

            For i As Integer = 0 To imgnames.Count - 1
                If imgnames(i).ToString.ToLower.Contains(".bmp") Or imgnames(i).ToString.ToLower.Contains(".jpeg") Or imgnames(i).ToString.ToLower.Contains(".jpg") Or imgnames(i).ToString.ToLower.Contains(".tif") Or imgnames(i).ToString.ToLower.Contains(".tiff") Then

                    Dim child As New TellerImageThumpnail
                    ' The current scroll offsets are subtracted because a control's Location on a
                    ' scrolled panel is measured from the panel's visible area.
                    child.Location = New Point((newx - Panelphoto.HorizontalScroll.Value), (newy - Panelphoto.VerticalScroll.Value))    '210-2
                    child.PictureName = getactualimagename(imgnames(i))
                    'current directiory(Application.StartupPath) + reduce folder +  foldername of selected folder + "\" + imagename(eg jpg ,gif)
                    ms = New MemoryStream(System.IO.File.ReadAllBytes(Application.StartupPath & "\Reduce\" & foldernames.IndexOf(fldpath) & "\" & imgnames(i)))  ' read the text to bytes and save to memory stream

                    temfile = CType(Image.FromStream(ms), Bitmap)                                                            ' convert memory stream to temfile
                    orginal = CType(temfile.Clone(), Bitmap)
                    child.Picture = orginal

                    AddHandler child.Press, AddressOf TellerImageThumpnail_Press
                    AddHandler child.over, AddressOf TellerImageThumpnail_over


                    ' Long names are shortened for display: a base name over 20 characters keeps
                    ' its first 18 characters plus .. and the extension, so
                    ' abcdefghijklmnopqrstuvwxy.jpg shows as abcdefghijklmnopqr...jpg. PictureName
                    ' keeps the full name.
                    If System.IO.Path.GetFileNameWithoutExtension(getactualimagename(imgnames(i))).Length > 20 Then
                        child.PictureName1 = System.IO.Path.GetFileNameWithoutExtension(getactualimagename(imgnames(i))).Substring(0, 18) + ".." + System.IO.Path.GetExtension(getactualimagename(imgnames(i)))
                    Else
                        child.PictureName1 = getactualimagename(imgnames(i))

                    End If
                    child.PictureName1 = child.PictureName1.ToLower
                    addtothumbnailpanel(child)            '220-2

                    count = count + 1


                    ' Five thumbnails fit per row. With 100-pixel-wide controls, x runs 10, 120,
                    ' 230, 340, 450, and the sixth starts a new row at x 10, one control height
                    ' plus 10 lower.
                    If count = 5 Then
                        newx = 10
                        newy = newy + child.Height + 10
                        count = 0
                    Else
                        newx = newx + child.Width + 10
                        newy = newy
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub                                                            '450

#End Region

#Region "#305 TellerthambNAIL PRESS"

    ''' <summary>
    ''' Pressing a thumbnail toggles its file in the two shared selection lists: selectedarr holds
    ''' the cached copy and orgselectedarr holds the original, which send selected compresses.
    ''' Presses are ignored while a send is running.
    ''' </summary>
    Private Sub TellerImageThumpnail_Press(ByVal uc As TellerImageThumpnail, ByVal Selected As Boolean, ByVal Text As String, ByVal newname As String)

        If Configuration.processstart = True Then

        Else

            If Selected = True Then  ' photos are selected

                ' index records the position the new entry takes in selectedarr.
                index = Configuration.selectedarr.Count
                Configuration.selectedarr.Add(Application.StartupPath & "\Reduce\" & foldernames.IndexOf(showimagepath) & "\" & Text)
                Configuration.orgselectedarr.Add(showimagepath & "\" & Text)

            Else


                ' ArrayList.Remove drops the first equal path and does nothing when the path is
                ' absent.
                Configuration.selectedarr.Remove(Application.StartupPath & "\Reduce\" & foldernames.IndexOf(showimagepath) & "\" & Text)
                Configuration.orgselectedarr.Remove(showimagepath & "\" & Text)
            End If
        End If
    End Sub

#End Region

#Region "#310 TellerthambNAIL OveR"

    ''' <summary>
    ''' Hovering shows the original file's name, folder, pixel size, creation and change times, byte
    ''' size and extension, and stores the name in Configuration.selectimg. The whole original is
    ''' decoded only to read its dimensions, then disposed.
    ''' </summary>
    Private Sub TellerImageThumpnail_over(ByVal Text As String)

        ms = New MemoryStream(System.IO.File.ReadAllBytes(showimagepath & "\" & Text))
        temfile = CType(Image.FromStream(ms), Bitmap)
        Dim fileInf As System.IO.FileInfo = New System.IO.FileInfo(showimagepath & "\" & Text)

        lblimgname.Text = "" & ControlChars.CrLf & "ImageName : " & Text & ControlChars.CrLf
        lblimgname.Text = lblimgname.Text & "Location: " & showimagepath & "" & ControlChars.CrLf
        lblimgname.Text = lblimgname.Text & "Dimension : " & temfile.Width & " X " & temfile.Height & "" & ControlChars.CrLf
        lblimgname.Text = lblimgname.Text & "Created On : " & fileInf.CreationTime & "" & ControlChars.CrLf
        lblimgname.Text = lblimgname.Text & "Last Modified : " & fileInf.LastWriteTime & "" & ControlChars.CrLf
        lblimgname.Text = lblimgname.Text & "Size : " & fileInf.Length & " bytes" & ControlChars.CrLf
        lblimgname.Text = lblimgname.Text & "Type : " & fileInf.Extension & ""
        Configuration.selectimg = Text
        temfile.Dispose()


    End Sub

#End Region

    ''' <summary>
    ''' Returns the text after the last backslash: InStrRev's 1-based position is the 0-based index
    ''' of the next character. C:\a\b.jpg gives b.jpg, and a name without a backslash comes back
    ''' whole.
    ''' </summary>
    Public Function getactualimagename(ByVal s As String) As String

        orginalname = s.Substring(InStrRev(s, "\"), s.Length - InStrRev(s, "\"))

        Return orginalname

    End Function

#Region "#445 Add to thumpnainpanel "

    ''' <summary>
    ''' Adds one finished thumbnail to Panelphoto on the UI thread for showimage, which runs on the
    ''' thumbnail thread.
    ''' </summary>
    Private Sub addtothumbnailpanel(ByVal child As TellerImageThumpnail)
        If Panelphoto.InvokeRequired Then
            Dim d As New addtopanelthumbnailcallback(AddressOf addtothumbnailpanel)

            Me.Invoke(d, New Object() {child})

        Else
            Panelphoto.Controls.Add(child)
        End If
    End Sub

#End Region

#Region "#383 explortree select invoke and using to select folder "

    ''' <summary>
    ''' Ignored while a send is running. Otherwise it stops any loader, empties the thumbnails and
    ''' the document list, and for any node except Desktop starts showprgphoto on a new thread with
    ''' a default caption.
    ''' </summary>
    Private Sub ExpTree1_ExpTreeNodeSelected(ByVal SelPath As String, ByVal Item As ExplorerControls.CShItem) Handles ExpTree1.ExpTreeNodeSelected
        If Configuration.processstart = True Then

        Else

            ' A loader still scanning the previous folder, or still building its thumbnails, is
            ' aborted before the panel is cleared.
            If showprgphotostate = 1 Then
                prgphotothread.Abort()
            End If
            If thumbcopystate = 1 Then
                thumbcopy.Abort()
            End If
            Panelphoto.Controls.Clear()
            richother.Items.Clear()

            '------------------------------------------ 400  -----------------------------------------------'
            If SelPath = "Desktop" Then

            Else

                varselpath = SelPath
                ' The default caption is the node's name plus the hour and minute, without
                ' padding: a folder named Holiday chosen at 9:05 gives Holiday_9_5.
                txt_caption.Text = Item.DisplayName & "_" & DateTime.Now.Hour & "_" & DateTime.Now.Minute
                prgphotothread = New Thread(AddressOf showprgphoto)
                prgphotothread.Start()


            End If

        End If
    End Sub

#End Region

#Region "#53 Checking filesize with the Source File"

    ''' <summary>
    ''' Returns True for a file under 512 KB (524288 bytes) when checkfor is "Reduce", otherwise for
    ''' one under 1 MB (1048576 bytes). A file of exactly 524288 bytes therefore counts as too large
    ''' for the "Reduce" check.
    ''' </summary>
    Private Function CheckSize(ByVal fileLength As Integer, ByVal checkfor As String) As Boolean

        If checkfor = "Reduce" Then
            If fileLength < 524288 Then                                                          ' less than 512 KB file size
                Return True
            Else
                Return False
            End If
        Else
            If fileLength < 1048576 Then                                                             ' less than 1 MB file size
                Return True
            Else
                Return False
            End If
        End If

    End Function

#End Region


#Region "#70 Compress levels and Checked event"

    ''' <summary>
    ''' Each level's radio button reads its quality from the app settings (radh, radm or radl) into
    ''' Configuration.ratiovalue, which compressed uses for the top DPI band of that level. The
    ''' setting must be numeric text or CInt throws, and AppSettingsReader.GetValue throws when the
    ''' key is missing.
    ''' </summary>
    Private Sub RbH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbH.CheckedChanged
        ' using application setting to get the quality used for high compression

        Dim settings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader()
        Dim quality As Object    ' it is like string value
        quality = settings.GetValue("radh", GetType(System.String))
        Configuration.ratiovalue = CInt(quality.ToString)


    End Sub

    ''' <summary>
    ''' Same as RbH_CheckedChanged, reading the radm setting for the medium level.
    ''' </summary>
    Private Sub RbM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbM.CheckedChanged
        ' using application setting to get the quality used for medium compression

        Dim settings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader()
        Dim quality As Object    ' it is like string value
        quality = settings.GetValue("radm", GetType(System.String))
        Configuration.ratiovalue = CInt(quality.ToString)

    End Sub

    ''' <summary>
    ''' Same as RbH_CheckedChanged, reading the radl setting for the low level.
    ''' </summary>
    Private Sub rbL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbL.CheckedChanged
        ' using application setting to get the quality used for low compression
        Dim settings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader()
        Dim quality As Object    ' it is like string value
        quality = settings.GetValue("radl", GetType(System.String))
        Configuration.ratiovalue = CInt(quality.ToString)

    End Sub

#End Region

#Region "4 Click event in lblcompress"

    Private Sub lblcompress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                                               lblcompress.Click

    End Sub

#End Region


    Private Sub ExpTree1_StartUpDirectoryChanged(ByVal newVal As ExplorerControls.ExpTree.StartDir) Handles ExpTree1.StartUpDirectoryChanged

    End Sub

    Private Sub Panelphoto_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panelphoto.Paint

    End Sub


    Private Sub Label10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label10.Click

    End Sub

End Class
