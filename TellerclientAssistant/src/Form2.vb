' Lets the user pick photos as thumbnails, re-encodes the picked files into Reduceup, then sends
' them by FTP or over the chat socket. A thumbnail press adds paths to
' Configuration.orgselectedarr. CallAfterServerResponse runs compressed on compressdrive, which
' fills photosforftp and then starts uploadpart on uploadDrive. uploadpart either uploads each
' file by FTP or offers it with a serialized FTConfirmationClient. Each answer arrives through
' fileAnswered, and an accepted file is streamed by sendFileBytes as a "0" record, "1" data
' records and a "2" record, plus a "4" record after the last answer. These worker-thread steps
' share selectedfilescount, sendcompletefilesflg and transferKey under a SyncLock on the socket
' object, and closing the form aborts uploadDrive.
Imports TellerChatLibrary.chatlibrary
Imports System.Threading
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Org.Mentalis.Security.Ssl
Imports System.Drawing.Imaging

''' <summary>
''' Re-encodes the chosen images into Reduceup and sends them either by FTP or as chunked records
''' over the chat socket. Uploads run on the uploadDrive thread.
''' </summary>
Public Class Form2

    ''' <summary>
    ''' Lets checkFTCompleteStatus re-invoke itself on the UI thread so that Close runs there.
    ''' </summary>
    Public Delegate Sub delcloseform()

    Private img As Image
    Private imgFormat As Imaging.ImageFormat
    Private ftpserver As String
    Private fldname As String
    ''' <summary>
    ''' A new FTP client is built for every webfileupload call, so no FTP session outlives one file.
    ''' </summary>
    Private ff As clsftp
    Private filename As String
    ''' <summary>
    ''' CallAfterServerResponse fixes this before compression. webfileupload splits it into nested
    ''' FTP folders, and it travels in each FTConfirmationClient offer.
    ''' </summary>
    Private upfolder As String
    Private flg As Boolean
    Private domainname As String
    Private type1 As String
    Private optionid As String
    ''' <summary>
    ''' Runs uploadpart. FormClosed aborts it, and so do the send failures in sendFilewithoutip and
    ''' sendFileBytes.
    ''' </summary>
    Public uploadDrive As System.Threading.Thread
    Public compressdrive As System.Threading.Thread
    ''' <summary>
    ''' Picks the transport in uploadpart: an empty value (or Nothing, which VB compares equal to
    ''' "") means the chat socket; any other value is the FTP host.
    ''' </summary>
    Public publicIP As String
    Public userName As String
    Public pwd As String
    Public clientusername As String
    Public receiverId As String
    ''' <summary>
    ''' Name and path of the file most recently offered; the retry in sendFilewithoutip resends from
    ''' these fields rather than from its parameters.
    ''' </summary>
    Private actualfilename As String
    Private actualfilepath As String
    Public frmMain As MainForm1
    ''' <summary>
    ''' True from the first data chunk until the "2" record is serialized; an exception inside the
    ''' chunk loop leaves it True.
    ''' </summary>
    Private fileTransferStarted As Boolean
    ''' <summary>
    ''' Key of the last file streamed by sendFileBytes; fileAnswered sends the closing "4" record
    ''' with it when the final answer is a decline.
    ''' </summary>
    Private transferKey As String
    ''' <summary>
    ''' Reset per file and summed from each chunk length, so after a 2500-byte file it holds 2500.
    ''' </summary>
    Private SendByteCount As Integer
    Private blnStop As Boolean
    Private typeoffilesent As Boolean = False
    Private filesize As String
    ''' <summary>
    ''' uploadpart sets it to the number of files offered, and each fileAnswered call lowers it by
    ''' one; zero marks the last answer.
    ''' </summary>
    Private selectedfilescount As Integer
    Private selectedfilename As String
    Private selectedfilepath As String
    Public Delegate Sub DelPostLogin(ByVal Ex As Exception)
    Public Delegate Sub DelCallAfterServerResponse()
    Public Delegate Sub DelPanelPhotoClear()
    ''' <summary>
    ''' Raised by fileAnswered on the last answer so that sendFileBytes appends a "4" record after
    ''' that file; cleared once the "4" is sent.
    ''' </summary>
    Dim sendcompletefilesflg As Boolean = False
    'Declare array
    Private codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
    Private ici As ImageCodecInfo = Nothing
    Private ep As EncoderParameters
    Dim threadflg As Boolean = False
    Dim showprgphotostate As Integer = 0
    Dim threadrunning As Integer = 0
    ''' <summary>
    ''' File names relative to showimagepath, read only by the "sendall" branch of compressed.
    ''' </summary>
    Dim imagenames As New ArrayList
    Private thumbcopy As Thread
    Private prgphotothread As Thread
    Dim imgreduce As reduce = New reduce()
    Dim foldername As String
    Private ms As MemoryStream
    Private temfile As Bitmap
    Dim orginal As Bitmap
    Dim bmp As Bitmap
    ''' <summary>
    ''' One entry per line of foldername.txt; an entry's position becomes the Reduce subfolder
    ''' number in TellerImageThumpnail_Press.
    ''' </summary>
    Dim foldernames As New ArrayList
    Dim fs1 As FileStream
    Dim showimagepath As String
    Dim thumbcopystate As Integer = 0
    Dim thumb(1) As TellerImageThumpnail
    Dim newx As Integer
    Dim newy As Integer
    Dim count As Integer = 0
    Dim copypath As String
    Dim orginalname As String
    ''' <summary>
    ''' Output of compressed and input of uploadpart, which clears it after the last file.
    ''' </summary>
    Dim photosforftp As New ArrayList
    ''' <summary>
    ''' "sendall" makes compressed read imagenames; any other value makes it read
    ''' Configuration.orgselectedarr.
    ''' </summary>
    Dim sendoption As String
    Dim imgselected As Boolean
    Private imgpath As String
    Private index As Integer
    Dim spareCounter As Integer = 0
    'global variable
    Public Delegate Sub commoncallback()
    Delegate Sub commoncallback1(ByVal i As Integer)
    Delegate Sub removefilelistcallback()
    Public Delegate Sub delAfterCompression()

    Public Delegate Sub failedtext(ByVal s As String)

    Public Delegate Sub buttonenable(ByVal s As Boolean)
    Public Delegate Sub delformopacity(ByVal f As Single)


    Public Delegate Sub refreshcallback()
    Delegate Sub delSetlabeltext(ByVal value As String)
    Public Delegate Sub setButtonEnabled(ByVal value As Boolean)
    Public Delegate Sub SetRichTextCallback(ByVal time As String)
    Public Delegate Sub SetSizeCallback(ByVal value As String)
    Public Delegate Sub SetTextCallback(ByVal text As String, ByVal value As Integer)

    ''' <summary>
    ''' Stores the FTP or chat credentials and the receiver. frmmain arrives as Object and is
    ''' assigned to the MainForm1 field, so an object of another type fails at that assignment.
    ''' </summary>
    Public Sub New(ByVal _publicip As String, ByVal _username As String, ByVal _pwd As String, ByVal _ctname As String, ByVal rid As String, ByVal frmmain As Object)
        publicIP = _publicip
        userName = _username
        pwd = _pwd
        clientusername = _ctname
        receiverId = rid
        Me.frmMain = frmmain
        InitializeComponent()
        ' Button1 is wired here rather than with Handles, so each constructor adds the handler
        ' itself; a constructor without this line would leave the button inert.
        AddHandler Button1.Click, AddressOf Button1_Click
    End Sub

    ''' <summary>
    ''' Only the client name is set; publicIP stays Nothing, which uploadpart treats like "" and so
    ''' takes the chat branch.
    ''' </summary>
    Public Sub New(ByVal ctname As String)
        clientusername = ctname
        InitializeComponent()
        AddHandler Button1.Click, AddressOf Button1_Click
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler Button1.Click, AddressOf Button1_Click
    End Sub
    ''' <summary>
    ''' Only uploadDrive is aborted; a compressdrive run still in progress keeps going and will
    ''' start a new uploadDrive when it finishes.
    ''' </summary>
    Private Sub Form2_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If uploadDrive IsNot Nothing Then
            uploadDrive.Abort()
        End If
    End Sub
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing processstart lets TellerImageThumpnail_Press record selections.
        Configuration.processstart = False

        If (Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduce"))) Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduce")
        End If
        ' OpenOrCreate means a missing list file yields an empty foldernames list instead of an
        ' exception.
        fs1 = New FileStream(Application.StartupPath & "\foldername.txt", FileMode.OpenOrCreate, FileAccess.Read)
        Dim reader As StreamReader = New StreamReader(fs1)
        While (Not (reader.EndOfStream))
            Dim line As String = reader.ReadLine
            foldernames.Add(line)
        End While


        reader.Close()
        fs1.Close()
        flg = True

        ' Creating Reduceup\Text also creates Reduceup, which both cleanup calls below expect.
        If (Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup\Text"))) Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup\Text")
        End If
        ' deletefiles swallows its errors, but deletetextfiles has no Try, so it depends on the
        ' folder created just above.
        deletefiles()
        deletetextfiles()
    End Sub

    ''' <summary>
    ''' Runs on compressdrive. Each supported image is re-saved through the encoder for its
    ''' extension into Reduceup, and the new path is appended to photosforftp. Only after the loop
    ''' does it start uploadpart, so the upload never sees a partly filled list.
    ''' </summary>
    Public Sub compressed()
        If sendoption = "sendall" Then
            For i As Integer = 0 To imagenames.Count - 1 Step 1
                Dim imageInfo As System.IO.FileInfo = New System.IO.FileInfo(showimagepath & "\" & imagenames(i))
                filesize = imageInfo.Length
                ' .bmp, .jpeg, .jpg, .gif and .png are matched in any letter case, while .tif and
                ' .tiff must already be lowercase; other files are skipped silently.
                If imageInfo.Extension.ToLower() = ".bmp" Or imageInfo.Extension.ToLower() = ".jpeg" Or imageInfo.Extension.ToLower() = ".jpg" Or imageInfo.Extension = ".tif" Or imageInfo.Extension = ".tiff" Or imageInfo.Extension.ToLower() = ".gif" Or imageInfo.Extension.ToLower() = ".png" Then
                    Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
                    Dim ici As ImageCodecInfo = Nothing
                    ' Takes the first installed encoder whose MIME type fits the extension. If
                    ' none fits, ici stays Nothing when it is passed to Save.
                    For Each codec As ImageCodecInfo In codecs
                        Dim extension As String = IO.Path.GetExtension(imagenames(i)).ToLower()
                        If extension = ".jpg" OrElse extension = ".jpeg" OrElse extension = ".jpe" OrElse extension = ".jfif" Then
                            If codec.MimeType = "image/jpeg" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf extension = ".bmp" OrElse extension = ".dib" OrElse extension = ".rle" Then
                            If codec.MimeType = "image/bmp" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf extension = ".tif" OrElse extension = ".tiff" Then
                            If codec.MimeType = "image/tiff" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf extension = ".png" Then
                            If codec.MimeType = "image/png" Then
                                ici = codec
                                Exit For
                            End If
                        ElseIf extension = ".gif" Then
                            If codec.MimeType = "image/gif" Then
                                ici = codec
                                Exit For
                            End If
                        End If
                    Next

                    ' An empty parameter set, so each encoder uses its default settings.
                    ep = New EncoderParameters(0)

                    Dim dirPath As String = showimagepath
                    Dim imageFileName = imagenames(i).ToString()
                    Dim filexExtension As String = IO.Path.GetExtension(imagenames(i))

                    Dim img As Image = Nothing, img2 As Image = Nothing
                    Try
                        img = Image.FromFile(showimagepath & "\" & imagenames(i))
                        ' The rounded vertical dpi becomes part of the output name; a 72 dpi
                        ' "a.jpg" turns into "Reduceup\a_72comp.jpg" under the startup folder.
                        Dim value As Integer = Math.Round(img.VerticalResolution)
                        If (Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup"))) Then
                            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                        End If
                        filename = Application.StartupPath & "\Reduceup\" & System.IO.Path.GetFileNameWithoutExtension(imagenames(i)) & "_" & value & "comp" & System.IO.Path.GetExtension(imagenames(i))
                        img2 = img.Clone
                        img.Save(filename, ici, ep)
                        photosforftp.Add(filename)
                        img2.Dispose()
                        img.Dispose()
                    Catch ex As Exception
                        If Not img2 Is Nothing Then img2.Dispose()
                        If Not img Is Nothing Then img.Dispose()
                        Dim mybitmap1 As Bitmap = Image.FromStream(New MemoryStream(File.ReadAllBytes(showimagepath & "\" & imagenames(i))), True)
                        Dim original As Bitmap = New Bitmap(mybitmap1, New Size(mybitmap1.Width, mybitmap1.Height))
                        Dim value As Integer = Math.Round(original.VerticalResolution)
                        If (Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup"))) Then
                            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                        End If
                        filename = Application.StartupPath & "\Reduceup\" & System.IO.Path.GetFileNameWithoutExtension(imagenames(i)) & "_" & value & "comp" & System.IO.Path.GetExtension(imagenames(i))
                        original.Save(Path.GetFullPath(filename), ici, ep)
                        original.Dispose()
                        mybitmap1.Dispose()
                        photosforftp.Add(filename)
                    End Try

                End If
            Next


        Else
            ' Reads the full original paths that the thumbnail presses collected.
            For index As Integer = 0 To Configuration.orgselectedarr.Count - 1 Step 1
                Dim imageInfo As System.IO.FileInfo = New System.IO.FileInfo(Configuration.orgselectedarr(index))
                filesize = imageInfo.Length
                If imageInfo.Extension.ToLower() = ".bmp" Or imageInfo.Extension.ToLower() = ".jpeg" Or imageInfo.Extension.ToLower() = ".jpg" Or imageInfo.Extension = ".tif" Or imageInfo.Extension = ".tiff" Or imageInfo.Extension.ToLower() = ".gif" Or imageInfo.Extension.ToLower() = ".png" Then
                    Try
                        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()


                        Dim ici As ImageCodecInfo = Nothing
                        For Each codec As ImageCodecInfo In codecs
                            Dim extension As String = IO.Path.GetExtension(Configuration.orgselectedarr(index)).ToLower()
                            If extension = ".jpg" OrElse extension = ".jpeg" OrElse extension = ".jpe" OrElse extension = ".jfif" Then
                                If codec.MimeType = "image/jpeg" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf extension = ".bmp" OrElse extension = ".dib" OrElse extension = ".rle" Then
                                If codec.MimeType = "image/bmp" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf extension = ".tif" OrElse extension = ".tiff" Then
                                If codec.MimeType = "image/tiff" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf extension = ".png" Then
                                If codec.MimeType = "image/png" Then
                                    ici = codec
                                    Exit For
                                End If
                            ElseIf extension = ".gif" Then
                                If codec.MimeType = "image/gif" Then
                                    ici = codec
                                    Exit For
                                End If
                            End If
                        Next

                        ep = New EncoderParameters(0)
                        Dim img As Image = Nothing, img2 As Image = Nothing
                        Try
                            img = Image.FromFile(Path.GetFullPath(Configuration.orgselectedarr(index)))
                            Dim value As Integer = Math.Round(img.VerticalResolution)
                            If (Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup"))) Then
                                System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                            End If
                            filename = Application.StartupPath & "\Reduceup\" & System.IO.Path.GetFileNameWithoutExtension(Configuration.orgselectedarr(index)) & "_" & value & "comp" & System.IO.Path.GetExtension(Configuration.orgselectedarr(index))
                            ' An output that already exists from an earlier run is not rewritten,
                            ' but it is still queued for sending.
                            If (Not (System.IO.File.Exists(filename))) Then
                                img2 = img.Clone
                                img2.Save(Path.GetFullPath(filename), ici, ep)
                                img2.Dispose()
                            End If
                            photosforftp.Add(filename)
                            img.Dispose()
                        Catch ex As Exception
                            If Not img2 Is Nothing Then img2.Dispose()
                            If Not img Is Nothing Then img.Dispose()
                            Dim mybitmap1 As Bitmap = Image.FromStream(New MemoryStream(File.ReadAllBytes(Configuration.orgselectedarr(index))), True)
                            Dim original As Bitmap = New Bitmap(mybitmap1, New Size(mybitmap1.Width, mybitmap1.Height))
                            ' This fallback names the file from the horizontal dpi, so a source
                            ' whose two resolutions differ can get a different name than on the
                            ' first path.
                            Dim value As Integer = Math.Round(mybitmap1.HorizontalResolution)
                            If (Not (System.IO.Directory.Exists(Application.StartupPath & "\Reduceup"))) Then
                                System.IO.Directory.CreateDirectory(Application.StartupPath & "\Reduceup")
                            End If
                            filename = Application.StartupPath & "\Reduceup\" & System.IO.Path.GetFileNameWithoutExtension(Configuration.orgselectedarr(index)) & "_" & value & "comp" & System.IO.Path.GetExtension(Configuration.orgselectedarr(index))
                            If (Not (System.IO.File.Exists(filename))) Then
                                original.Save(Path.GetFullPath(filename), ici, ep)
                            End If
                            original.Dispose()
                            mybitmap1.Dispose()
                            photosforftp.Add(filename)
                        End Try

                    Catch ex As Exception
                        MsgBox(ex.Message)

                    End Try
                End If
            Next
        End If
        ' threadflg marks that an upload thread has been started.
        uploadDrive = New Thread(AddressOf uploadpart)
        threadflg = True
        uploadDrive.Start()
    End Sub
    ''' <summary>
    ''' Offers one file. The confirmation id is the own login id followed by a random number. The
    ''' offer is serialized as an FTConfirmationClient through a buffered secure stream on the
    ''' shared chat socket. uploadpart calls it inside its SyncLock on the socket.
    ''' </summary>
    Private Sub sendFilewithoutip(ByVal filename As String, ByVal filepath As String, ByVal filecount As Integer, ByVal filesize As String)
        Try
            frmMain.transferForm = Me


            Dim rant As String = Telrotix.general.getRandomNumber()
            Dim sloginid As String = Telrotix.general.getSelfLoginID
            Dim cid As String = sloginid + rant
            Dim ftconf As FTConfirmationClient = New FTConfirmationClient(cid, "0", filename, filepath, receiverId, upfolder, filecount, filesize)
            Dim formatter As BinaryFormatter = New BinaryFormatter()
            Dim bs As BufferedStream = New BufferedStream((New SecureNetworkStream(Telrotix.general.getSocket())))
            formatter.Serialize(bs, ftconf)
            bs.Flush()
            ' The three-second pause happens while uploadpart still holds the socket lock, so
            ' fileAnswered cannot start streaming during it.
            System.Threading.Thread.Sleep(3000)

        Catch ex As Exception
            ' These two messages resend the offer recursively with no retry limit. The parameter
            ' filesize shadows the field, so the same size string is passed again.
            If ex.Message.StartsWith("The input stream is not a valid binary") Or ex.Message.StartsWith("Exception of type 'System.OutOfMemoryException'") Then
                sendFilewithoutip(actualfilename, actualfilepath, selectedfilescount, filesize)
            ElseIf Not TypeOf ex Is ThreadAbortException Then
                ' A stopped service ("Value does not fall within the expected range") or any
                ' other failure, such as a closed socket, stops the sending.
                MsgBox("Connection Failed........Please Try After sometime")
                uploadDrive.Abort()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sends one accepted file as a "0" record, then one "1" record per chunk, then a "2" record,
    ''' all carrying the same key and receiverId. A "4" record follows when this is the last
    ''' answered file. The retries parameter counts the restarts after an I/O failure.
    ''' </summary>
    Public Sub sendFileBytes(ByVal sendfilename As String, ByVal key As String, Optional ByVal retries As Integer = 0)
        Dim fs As FileStream = Nothing
        Try
            Dim fileInf As System.IO.FileInfo
            Dim cf1, cf2, cf3, cf4 As CustomFile
            Dim bf As BinaryFormatter
            Dim bs As BufferedStream
            Dim bytesToSend As Integer
            fileInf = New System.IO.FileInfo(sendfilename)
            filesize = fileInf.Length.ToString()
            fs = fileInf.OpenRead()
            ' VB array bounds are inclusive, so the buffer holds 1024 bytes. Each Read asks for at
            ' most 1023 of them.
            bytesToSend = 1023
            Dim instructionBuffer(bytesToSend) As Byte
            ' Recording the key lets fileAnswered send the "4" record later, even if the last file
            ' is declined.
            SetKey(key)
            cf1 = New CustomFile(key, "0", Nothing, receiverId)

            bf = New BinaryFormatter()
            bs = New BufferedStream(New SecureNetworkStream(Telrotix.general.getSocket()))
            bf.Serialize(bs, cf1)
            SendByteCount = 0
            ' A 2500-byte file reads as 1023, 1023 and 454 bytes, giving three "1" records.
            Dim readfromstream As Integer = fs.Read(instructionBuffer, 0, instructionBuffer.Length - 1)
            While (readfromstream > 0)
                setFileTransferStarted(True)
                ' Every read returns 1023 bytes or fewer, so each chunk is copied into an array of
                ' its exact length before it is wrapped.
                If readfromstream < 1024 Then
                    Dim newSendBuffer(readfromstream - 1) As Byte
                    Array.Copy(instructionBuffer, newSendBuffer, readfromstream)
                    cf2 = New CustomFile(key, "1", newSendBuffer, receiverId)
                    SendByteCount = SendByteCount + readfromstream
                Else
                    cf2 = New CustomFile(key, "1", instructionBuffer, receiverId)
                End If
                bf.Serialize(bs, cf2)
                ' A 30 ms pause between chunks spaces the records out on the socket.
                System.Threading.Thread.Sleep(30)
                readfromstream = fs.Read(instructionBuffer, 0, instructionBuffer.Length - 1)
            End While
            cf3 = New CustomFile(key, "2", Nothing, receiverId)
            bf.Serialize(bs, cf3)
            setFileTransferStarted(False)
            ' Records may still sit in the BufferedStream until this Flush, which pushes out the
            ' "2" record and everything before it.
            bs.Flush()
            fs.Close()

            ' Only the file answered last reaches this step with the flag set, so the "4" record
            ' goes out once per batch.
            If sendcompletefilesflg = True Then
                cf4 = New CustomFile(key, "4", Nothing, receiverId)
                bf.Serialize(bs, cf4)
                bs.Flush()
                sendcompletefilesflg = False

            End If
        Catch ex As Exception
            ' The file is closed before any retry so the recursive call can reopen it.
            If Not fs Is Nothing Then fs.Close()
            ' An I/O failure starts the whole file over from the first chunk, including a new
            ' type "0" record, up to three times.
            If ex.Message.StartsWith("An I/O exception occurred.") And retries < 3 Then
                sendFileBytes(sendfilename, key, retries + 1)
            ElseIf Not TypeOf ex Is ThreadAbortException Then
                ' A stopped service ("Value does not fall within the expected range") or any
                ' other failure stops the sending with a message.
                MsgBox("Connection Failed........Please Try After sometime")


                uploadDrive.Abort()
            End If
        End Try
    End Sub

    Public Sub checkFTCompleteStatus()
        ' Invoke waits until the UI thread has closed the form. Closing raises FormClosed, which
        ' aborts uploadDrive.
        If Me.InvokeRequired = True Then
            Me.Invoke(New delcloseform(AddressOf checkFTCompleteStatus))
        Else

            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reports fileTransferStarted; see that field for when it is set and cleared.
    ''' </summary>
    Public Function getFileTransferStarted() As Boolean
        Return fileTransferStarted
    End Function

    Public Sub setFileTransferStarted(ByVal transferStarted As Boolean)
        fileTransferStarted = transferStarted
    End Sub

    Public Sub SetKey(ByVal Key As String)
        Me.transferKey = Key
    End Sub

    Public Function getBlnStop() As Boolean
        Return blnStop
    End Function

    Public Sub setBlnStop(ByVal blnStop As Boolean)
        Me.blnStop = blnStop
    End Sub

    ''' <summary>
    ''' Logs in on port 21, using publicIP as both host arguments. It then walks into
    ''' clientusername, then a folder named from today's date as
    ''' day_abbreviated-month_two-digit-year, then each part of upfolder, and uploads the file into
    ''' the deepest folder. Both outcomes of CreateDirectory enter the folder, so existing folders
    ''' are reused.
    ''' </summary>
    Public Sub webfileupload(ByVal name As String, ByVal bool1 As Boolean)
        Dim month As String = Format(Now, "dd_MMM_yy")
        ff = New clsftp(publicIP, publicIP, userName, pwd, 21)
        If ff.Login Then
            Dim folderexist As Boolean
            folderexist = ff.CreateDirectory(clientusername)
            If folderexist = True Then
                ff.ChangeDirectory(clientusername)
            Else
                ff.ChangeDirectory(clientusername)
            End If
            folderexist = ff.CreateDirectory(month)
            If folderexist = True Then
                ff.ChangeDirectory(month)
            Else
                ff.ChangeDirectory(month)
            End If

            Dim uf() As String
            ' Only the first separator found, tried in the order ; \ , /, is used. "a;b\c" becomes
            ' "a" and "b\c", and "b\c" is then sent as one folder name.
            If upfolder.Contains(";") Then
                uf = upfolder.Split(";"c)
            ElseIf upfolder.Contains("\") Then
                uf = upfolder.Split("\"c)
            ElseIf upfolder.Contains(",") Then
                uf = upfolder.Split(","c)
            ElseIf upfolder.Contains("/") Then
                uf = upfolder.Split("/"c)
            Else
                ReDim uf(0)
                uf(0) = upfolder
            End If

            For i As Integer = 0 To uf.Length - 1 Step 1
                ' Blank parts, as from "a;;b" or a trailing separator, create no folder.
                If Trim(uf(i)) <> "" Then
                    folderexist = ff.CreateDirectory(Trim(uf(i)))
                    If folderexist = True Then
                        ff.ChangeDirectory(Trim(uf(i)))
                    Else
                        ff.ChangeDirectory(Trim(uf(i)))
                    End If
                End If

            Next
        Else
            ' Without a login there is no folder to upload into.
            Throw New Exception("FTP login failed")
        End If
        ff.UploadFile1(name, bool1)
    End Sub

    ''' <summary>
    ''' Removes the files directly in Reduceup (Reduceup\Text is left to deletetextfiles) and the
    ''' files inside each Reduce subfolder. Any error ends the cleanup silently.
    ''' </summary>
    Sub deletefiles()
        Try
            For Each foldname As String In System.IO.Directory.GetFiles(Application.StartupPath & "\Reduceup\")
                System.IO.File.Delete(foldname)
            Next
            For Each folders As String In System.IO.Directory.GetDirectories(Application.StartupPath & "\Reduce\")
                For Each files As String In System.IO.Directory.GetFiles(folders)
                    System.IO.File.Delete(files)
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Empties Reduceup\Text; unlike deletefiles, any error here reaches the caller.
    ''' </summary>
    Sub deletetextfiles()
        Dim filenames As String
        For Each filenames In System.IO.Directory.GetFiles(Application.StartupPath & "\Reduceup\Text")
            System.IO.File.Delete(filenames)
        Next

    End Sub


    ''' <summary>
    ''' Sends the photos picked in the upload window's thumbnails (Configuration.orgselectedarr).
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CallAfterServerResponse()
    End Sub

    ''' <summary>
    ''' As in FormUpload: upfolder is fixed first (there is no caption here, so it is FormUpload's
    ''' default for an empty one), then compressed runs on compressdrive and starts uploadpart.
    ''' </summary>
    Public Sub CallAfterServerResponse()
        upfolder = "Caption"
        compressdrive = New Thread(AddressOf compressed)
        compressdrive.Start()
    End Sub

    ''' <summary>
    ''' Offers each compressed photo over the chat connection when publicIP is empty, else uploads
    ''' it by FTP. All files are counted before the first offer, for fileAnswered.
    ''' </summary>
    Private Sub uploadpart()
        ' The count is taken before the first offer because answers can arrive, and decrement it,
        ' while later files are still being offered.
        selectedfilescount = photosforftp.Count
        For Each photo As String In photosforftp
            If publicIP = "" Then
                ' Holding the socket lock keeps each offer from interleaving with the chunk
                ' records that fileAnswered writes under the same lock.
                SyncLock Telrotix.general.getSocket()
                    actualfilename = Path.GetFileName(photo)
                    actualfilepath = photo
                    sendFilewithoutip(actualfilename, actualfilepath, selectedfilescount, New FileInfo(photo).Length.ToString())
                End SyncLock
            Else
                Try
                    ' An FTP failure is shown, and the loop goes on with the next photo.
                    webfileupload(photo, False)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        Next
        ' Clearing the list lets the next compression run start from an empty queue.
        photosforftp.Clear()
    End Sub

    ''' <summary>
    ''' MainForm1 calls this on a worker thread when the contact answers a file offered by
    ''' sendFilewithoutip; the last answer, whatever it is, ends the transfer.
    ''' </summary>
    Public Sub fileAnswered(ByVal sendfilename As String, ByVal key As String, ByVal accepted As Boolean)
        SyncLock Telrotix.general.getSocket()
            ' With three files the answers bring the count to 2, 1 and 0; only the third answer
            ' raises sendcompletefilesflg.
            selectedfilescount = selectedfilescount - 1
            If selectedfilescount = 0 Then sendcompletefilesflg = True
            If accepted Then
                sendFileBytes(sendfilename, key)
            ElseIf sendcompletefilesflg And transferKey <> "" Then
                ' The last answer declined: the "4" record goes with the last accepted file's key.
                Telrotix.general.sendObject(New CustomFile(transferKey, "4", Nothing, receiverId))
                sendcompletefilesflg = False
            End If
        End SyncLock
        ' No file was accepted, so no FTCompleteStatusClient comes: the window closes now.
        If sendcompletefilesflg And Not accepted Then checkFTCompleteStatus()
    End Sub
    ''' <summary>
    ''' Records a selection only while processstart is False. Selecting adds the Reduce copy path
    ''' and the original path; deselecting removes the first equal entry from each list.
    ''' </summary>
    Private Sub TellerImageThumpnail_Press(ByVal uc As TellerImageThumpnail, ByVal Selected As Boolean, ByVal Text As String, ByVal newname As String)
        If Configuration.processstart = False Then
            If Selected Then
                ' The position the new entry is about to take in selectedarr.
                index = Configuration.selectedarr.Count
                ' If showimagepath is the third line of foldername.txt, the copy path is
                ' Reduce\2\<name>; a folder missing from the list gives Reduce\-1\<name>.
                Configuration.selectedarr.Add(Application.StartupPath & "\Reduce\" & foldernames.IndexOf(showimagepath) & "\" & Text)
                Configuration.orgselectedarr.Add(showimagepath & "\" & Text)
            Else
                Configuration.selectedarr.Remove(Application.StartupPath & "\Reduce\" & foldernames.IndexOf(showimagepath) & "\" & Text)
                Configuration.orgselectedarr.Remove(showimagepath & "\" & Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' InStrRev returns the 1-based position of the last backslash, which equals the 0-based start
    ''' of the name after it. A string without a backslash gives 0 and is returned whole. The result
    ''' is also stored in orginalname.
    ''' </summary>
    Public Function getactualimagename(ByVal s As String) As String
        '############################################################################################################################################################################
        '#Function Name : getactualimagename
        '#Purpose       : It takes the complete path of image file as arguement and return the original name of the image file i.e.with extension
        '############################################################################################################################################################################
        'sample adress coming 
        'c:\imagefolder\1.jpg

        'the name should be 1.jpg

        orginalname = s.Substring(InStrRev(s, "\"), s.Length - InStrRev(s, "\"))
        Return orginalname

    End Function


    ''' <summary>
    ''' "Reduce" allows sizes below 512 KiB (524288 bytes); any other value allows sizes below 1 MiB
    ''' (1048576 bytes). A 600000-byte file fails the first limit and passes the second.
    ''' </summary>
    Private Function CheckSize(ByVal sizeInBytes As Integer, ByVal checkfor As String) As Boolean
        If checkfor = "Reduce" Then
            If sizeInBytes < 524288 Then
                Return True
            Else
                Return False
            End If
        Else
            If sizeInBytes < 1048576 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

End Class
