' Receives one incoming file from a sender and shows its progress in a skinned form whose buttons
' are hit-tested regions of the background image. The user accepts or rejects, and the reply goes
' out as a BinaryFormatter-serialized object on the shared socket from general.getSocket().
' OpenFile must run before AppendFile and CloseFile, because it creates the target path and opens
' the write stream they use. After the chunks, completeStatusFile tells the sender the transfer
' finished. Abort paths close the stream, delete the partial file and set FTAborted so later
' chunks are dropped, and closing the window only hides it.
Imports System.Net.Sockets
Imports Org.Mentalis.Security.Ssl
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing
Imports Microsoft.Win32
Imports System.IO.File
Imports System.Math
Imports System.IO.FileStream
Imports System.ComponentModel

Namespace Telrotix
Public Class ReceiverForm

    Private fileName As String
    Private filecount As Integer
    Private SenderId As String
    Private foldername As String
    ''' <summary>
    ''' Identifies this transfer when the form asks the main form to drop it through
    ''' RemoveReceiverForm.
    ''' </summary>
    Private Key As String
    Private Status As String
    Private frmMain As MainForm1
    ''' <summary>
    ''' Opened by OpenFile in append mode and used by AppendFile, CloseFile and both abort methods;
    ''' it stays Nothing until OpenFile succeeds, which the abort methods check for.
    ''' </summary>
    Private fwriteStream As System.IO.FileStream
    Private fByte As Byte()
    Private downloadComplete As Boolean
    Private fileAborted As Boolean
    Private ReceiveByteCount As Integer
    Private ProgressBarCount As Integer
    Private dummy As Object
    ''' <summary>
    ''' Once True, AppendFile ignores further chunks and CloseFile skips closing the stream and
    ''' re-stamping the image.
    ''' </summary>
    Private FTAborted As Boolean
    ''' <summary>
    ''' Holds the full path actually written, after GetNewFileName has picked a free name, not just
    ''' the sender's file name.
    ''' </summary>
    Private receivefilename As String
    ''' <summary>
    ''' Folder that ended up holding the file, opened by the Open Folder region.
    ''' </summary>
    Private folderpath As String
    Private filesize As String
    Private receivefilesize As String

    Public Sub New(ByVal SenderId As String, ByVal frmMain As MainForm1, ByVal fldname As String, ByVal fcount As Integer)
        MyBase.New()
        Me.fileName = Me.fileName

        Me.filecount = fcount
        Me.SenderId = SenderId
        Me.frmMain = frmMain
        foldername = fldname

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        dummy = New Object
    End Sub

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        dummy = New Object
    End Sub

    ''' <summary>
    ''' Fills in the transfer details on a form made with the parameterless constructor; fsize is
    ''' only stored for OpenFile to copy.
    ''' </summary>
    Public Sub setvalues(ByVal fileName As String, ByVal SenderId As String, ByVal frmMain As MainForm1, ByVal fldname As String, ByVal fcount As Integer, ByVal fsize As String)
        Me.fileName = fileName
        filesize = fsize
        Me.filecount = fcount
        Me.SenderId = SenderId
        Me.frmMain = frmMain
        foldername = fldname
    End Sub

    Public Function GetSenderID() As String
        Return SenderId
    End Function

    Public Sub setKey(ByVal Key As String)
        Try
            Me.Key = Key
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Public Function isDownloadComplete() As Boolean
        Dim result As Boolean

        Try
            result = downloadComplete
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try

        Return result
    End Function

    Public Sub setDownloadComplete(ByVal downloaded As Boolean)
        Try
            downloadComplete = downloaded
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Delegate Sub DelEnableClose()
    Delegate Sub DelInitializeScreen2()
    Delegate Sub DelProgressbar(ByVal progresscount As Integer)

    Public Sub InitializeScreen1()

        Try
            ' lblState records which screen is showing: 1 while asking, 2 after accepting, 3 when
            ' finished or closable.
            msgLabel.Text = "Receiving Files from    " & SenderId
            progressBar1.Visible = True
            Me.ControlBox = True
            Me.MinimizeBox = True
            Me.MaximizeBox = False
            lblState.Text = "1"

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub ShowProgressBar()

        Try
            progressBar1.Visible = True
            Me.ControlBox = True
            Me.MinimizeBox = True
            Me.MaximizeBox = False
            lblState.Text = "2"

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub InitializeScreen2()

        Try
            ' Swaps the skin to the finished layout and moves the label and bar to fit it;
            ' completeStatusFile queues this through the main form's BeginInvoke so the control
            ' changes run on that form's UI thread.
            Me.BackgroundImage = My.Resources.receive_opn_file
            Me.msgLabel.Location = New Point(48, 229)
            msgLabel.Text = "  Files   " & lblmsgReceivedSuccessfully.Text
            Me.progressBar1.Location = New Point(42, 310)
            Me.ControlBox = True
            Me.MinimizeBox = True
            Me.MaximizeBox = False
            lblState.Text = "3"

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub EnableClose()
        Try
            Me.ControlBox = True
            Me.MinimizeBox = True
            Me.MaximizeBox = False
            lblState.Text = "3"
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub BtnYesClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Status = "1"
            ' Status "1" is the accept reply; the No handler sends "0" for the same key.
            ResponseFileTransfer(Key, Status, SenderId, fileName)
            ShowProgressBar()
        Catch ex As Exception

            ' Only this one failure message is treated as a stopped service that forces a logout;
            ' other errors have already been shown by ResponseFileTransfer and are dropped here.
            If ex.Message.StartsWith("Value does not fall within the expected range") Then
                MsgBox("Service has been Stopped")
                ' The FormClosing handler cancels closes, so this hides the form rather than
                ' destroying it.
                Me.Close()
                frmMain.Logout()
            End If
        End Try
    End Sub

    Public Sub ResponseFileTransfer(ByVal Key As String, ByVal Status As String, ByVal SenderId As String, ByVal filepath As String)
        Try
            Dim objFTAcceptStatusClient As New TellerChatLibrary.chatlibrary.FTAcceptStatusClient(Key, Status, SenderId, filepath)
            Dim objBinaryFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' The buffered wrapper collects the serialized bytes, and the Flush below pushes them
            ' onto the secure stream over the shared socket.
            Dim objBufferedStream As New BufferedStream(New SecureNetworkStream(general.getSocket()))
            objBinaryFormatter.Serialize(objBufferedStream, objFTAcceptStatusClient)
            objBufferedStream.Flush()
        Catch ex As Exception
            MessageBox.Show("Error occured in ResponseFileTransfer()" & ex.ToString())
            ' The callers log out on a stopped service and go no further when no reply was sent.
            Throw
        End Try
    End Sub

    Private Sub BtnNoClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Status = "0"
            ResponseFileTransfer(Key, Status, SenderId, fileName)
            ' Rejecting frees the form outright with Dispose, since Close would only hide it.
            Me.Dispose()
            frmMain.RemoveReceiverForm(Key)
        Catch ex As Exception
            If ex.Message.StartsWith("Value does not fall within the expected range") Then
                MsgBox("Service has been Stopped")
                Me.Close()
                frmMain.Logout()
            End If
        End Try
    End Sub

    Public Sub OpenFile()
        Try
            Configuration.openfileflg = True
            receivefilename = fileName
            receivefilesize = filesize
            ProgressBarCount = 0
            Dim DateFolderName As String
            ' Received files are grouped by day under the sender's folder, as
            ' DownloadPath\SenderId\dd-MMM-yy.
            DateFolderName = Format(Now, "dd-MMM-yy")
            Dim FileStorePath As String = general.GetDownloadPath()
            Dim Rootpath As New IO.DirectoryInfo(FileStorePath)
            Dim Subdirarray() As String
            Dim curraryIndex As Integer
            ' The sender's folder may be nested; for "docs\2" the segments docs and 2 are created
            ' in turn under the date folder.
            If foldername.Contains("\") Then
                Subdirarray = foldername.Split("\"c)
            Else
                ReDim Subdirarray(0)
                Subdirarray(0) = foldername
            End If

            FileStorePath = String.Concat(FileStorePath, "\", SenderId, "\", DateFolderName)
            Dim SenderDatePath As String = FileStorePath
            Directory.CreateDirectory(SenderDatePath)
            For curraryIndex = 0 To Subdirarray.Length - 1
                ' Empty segments, such as the one before a leading backslash, are skipped so no
                ' doubled separators are added.
                If Subdirarray(curraryIndex) <> "" Then
                    FileStorePath = FileStorePath & "\" & Subdirarray(curraryIndex)
                    ' Each segment is checked once it is appended, so a segment such as ".." in
                    ' "..\x" resolves outside the sender's date folder and the transfer is
                    ' refused.
                    If Not IsInsideFolder(SenderDatePath, FileStorePath) Then
                        Throw New UnauthorizedAccessException()
                    End If
                    If Not Directory.Exists(FileStorePath) Then
                        Directory.CreateDirectory(FileStorePath)
                    End If
                End If
            Next
            folderpath = FileStorePath
            FileStorePath = FileStorePath & "\" & receivefilename
            ' The file name is checked too, since a name containing separators or ".." could also
            ' leave the date folder.
            If Not IsInsideFolder(SenderDatePath, FileStorePath) Then
                Throw New UnauthorizedAccessException()
            End If
            receivefilename = GetNewFileName(FileStorePath)
            ' GetNewFileName returns the same path both times because nothing is created between
            ' the two calls, so the stream writes to receivefilename.
            fwriteStream = New IO.FileStream(GetNewFileName(FileStorePath), IO.FileMode.Append, IO.FileAccess.Write)
            setDownloadComplete(False)
            FTAborted = False
        Catch ex As Exception
            ' Any failure here, including a refused path, cancels the transfer, tells the sender
            ' and hides the form.
            FTAborted = True
            frmMain.RemoveReceiverForm(Key)
            FileSendAbort(Key, SenderId, "1")
            Me.Close()
            MessageBox.Show("You do not have sufficient privileges" & " in " & general.GetDownloadPath)
        End Try
    End Sub

    Private Shared Function IsInsideFolder(ByVal baseFolder As String, ByVal candidate As String) As Boolean
        ' The trailing separator keeps a sibling such as C:\a\bc from matching the root C:\a\b;
        ' GetFullPath resolves ".." before the comparison.
        Dim root As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(candidate)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub AppendFile(ByVal fByte As Byte())
        Try
            If FTAborted = False Then
                fwriteStream.Write(fByte, 0, fByte.Length)
                fwriteStream.Flush()
                ' Each chunk clears the complete flag, so only CloseFile can set it back to True.
                setDownloadComplete(False)
                ReceiveByteCount += 1023

                If Configuration.openfileflg = True Then

                    ' The bar does not track the file size; it climbs one step per chunk and
                    ' wraps, so after 99 chunks it shows 99 and the 100th chunk sends it back to
                    ' 0.
                    ProgressBarCount += 1
                    If ProgressBarCount >= 100 Then ProgressBarCount = 0
                    invokeProgressBar(ProgressBarCount)
                End If
            End If
        Catch ex As Exception
            ' A write failure is handled as a local abort, which deletes the partial file and
            ' notifies the sender.
            AbortFile(1)
            MessageBox.Show("You do not have sufficient privileges" & " in " & general.GetDownloadPath)
        End Try
    End Sub

    Public Sub CloseFile()
        Try
            If FTAborted = False Then
                fwriteStream.Close()
                Dim fileinfo As New System.IO.FileInfo(receivefilename)
                Dim filename1 As String = fileinfo.Name
                ' Only bitmap, JPEG and TIFF names are considered, and only those with an
                ' underscore have a resolution read from the name.
                If fileinfo.Extension.ToLower = ".bmp" Or fileinfo.Extension.ToLower = ".jpeg" Or fileinfo.Extension.ToLower = ".jpg" Or fileinfo.Extension.ToLower = ".tif" Or fileinfo.Extension.ToLower = ".tiff" Then
                    Dim resolution As String
                    If filename1.Contains("_") Then

                        ' InStrRev gives the 1-based position of the last underscore, which is
                        ' also the 0-based start of the text after it. For "scan_300c.jpg" this
                        ' yields "300c.jpg", then "300c" after the dot split and "300" after the
                        ' split on c; a non-numeric result falls back to 250.
                        resolution = filename1.Substring(InStrRev(filename1, "_"), filename1.Length - InStrRev(filename1, "_"))
                        Dim sp1() As String = resolution.Split("."c)
                        Dim sp2() As String = sp1(0).Split("c"c)
                        If IsNumeric(sp2(0)) Then
                            resolution = sp2(0)
                        Else
                            resolution = "250"
                        End If
                        ' The image is loaded from an in-memory copy of the bytes so the file is
                        ' not held open by the Bitmap when Save overwrites it below.
                        Dim byteArray As Byte() = IO.File.ReadAllBytes(receivefilename)
                        Dim ms As New IO.MemoryStream(byteArray)
                        Dim img As System.Drawing.Bitmap = CType(System.Drawing.Bitmap.FromStream(ms), System.Drawing.Bitmap)
                        img.SetResolution(CSng(resolution), CSng(resolution))

                        ' The image is re-encoded as JPEG under its original path whatever its
                        ' extension, with the DPI set from the name.
                        img.Save(Path.GetFullPath(receivefilename), Imaging.ImageFormat.Jpeg)
                        img.Dispose()
                        ms.Dispose()
                    End If

                End If
            End If
            ' This runs even when FTAborted is set, so isDownloadComplete reports True after an
            ' aborted transfer as well.
            setDownloadComplete(True)
        Catch ex As Exception
            MessageBox.Show("Error occured in CloseFile()" & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' requestEnd 0 means the sender aborted: the form shows a message and becomes closable. A
    ''' value of 1 means the abort started here: the sender is told and the form is disposed.
    ''' Nothing happens if OpenFile never opened a stream.
    ''' </summary>
    Public Sub AbortFile(ByVal requestEnd As Integer)
        Try
            If Not fwriteStream Is Nothing Then
                FTAborted = True
                fwriteStream.Close()
                Dim DownloadPath As String = general.GetDownloadPath()
                If File.Exists(receivefilename) Then
                    File.Delete(receivefilename)
                End If
                frmMain.RemoveReceiverForm(Key)

                If requestEnd = 0 Then
                    msgLabel.Text = lblmsgFileTransferAbortedByTheOtherEnd.Text
                    frmMain.BeginInvoke(New DelEnableClose(AddressOf EnableClose))
                ElseIf requestEnd = 1 Then
                    FileSendAbort(Key, SenderId, "1")
                    Me.Dispose()

                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error occured in AbortFile()" & ex.ToString())
        End Try
    End Sub

    Public Sub completeStatusFile()

        ' Forces the bar full regardless of where the wrapping counter stood.
        ProgressBarCount = 100
        invokeProgressBar(ProgressBarCount)
        frmMain.BeginInvoke(New DelInitializeScreen2(AddressOf InitializeScreen2))
        FileSendComplete(Key, SenderId)
        ' Clearing the flag stops later AppendFile calls from moving the bar.
        Configuration.openfileflg = False

    End Sub

    ''' <summary>
    ''' Unlike AbortFile, this neither removes the form from the main form nor notifies the sender;
    ''' it only discards the file and shows the aborted text.
    ''' </summary>
    Public Sub ManuallyAbortFileTransfer()
        Try
            If Not fwriteStream Is Nothing Then
                ' Chunks still arriving are ignored, as after any abort.
                FTAborted = True
                fwriteStream.Close()
                If File.Exists(receivefilename) Then
                    File.Delete(receivefilename)

                End If
            End If
            msgLabel.Text = lblFileTransferAborted.Text
            frmMain.BeginInvoke(New DelEnableClose(AddressOf EnableClose))

        Catch ex As Exception
            MessageBox.Show("Error occured in ManuallyAbortFile() " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns the path unchanged when it is free; otherwise it adds " (n)" before the extension
    ''' until an unused name is found. Each try builds on the previous candidate: if a.txt and a
    ''' (1).txt exist, the next try is a (1) (2).txt. It returns Nothing after showing an error.
    ''' </summary>
    Public Function GetNewFileName(ByVal fileFullName As String) As String
        Dim newFileName As System.IO.FileInfo
        Dim Tempname As String
        Try
            If File.Exists(fileFullName) = False Then
                Return fileFullName
            End If


            newFileName = New System.IO.FileInfo(fileFullName)
            Dim copyIndex As Integer = 1
            Do
                Tempname = newFileName.Name.Substring(0, newFileName.Name.Length - newFileName.Extension.Length) & " (" & CStr(copyIndex) & ")" & newFileName.Extension

                newFileName = New System.IO.FileInfo(newFileName.DirectoryName + "\" + Tempname)
                copyIndex = copyIndex + 1
            Loop Until File.Exists(newFileName.FullName) = False
            Return newFileName.FullName
        Catch ex As Exception
            MessageBox.Show("Exception thrown in method GetNewFileName()" & ex.ToString())
        End Try
        Return Nothing
    End Function

    Public Sub FileSendAbort(ByVal Key As String, ByVal SenderId As String, ByVal Status As String)

    End Sub

    ''' <summary>
    ''' Same send pattern as ResponseFileTransfer, but failures are only shown and not rethrown, so
    ''' completeStatusFile carries on.
    ''' </summary>
    Public Sub FileSendComplete(ByVal Key As String, ByVal SenderId As String)
        Try
            Dim objFTCompleteStatusClient As New TellerChatLibrary.chatlibrary.FTCompleteStatusClient(Key, SenderId)
            Dim objBinaryFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Dim objBufferedStream As New BufferedStream(New SecureNetworkStream(general.getSocket()))
            objBinaryFormatter.Serialize(objBufferedStream, objFTCompleteStatusClient)
            objBufferedStream.Flush()
        Catch ex As Exception
            MessageBox.Show("Exception thrown in method FileSendComplete()" & ex.ToString())
        End Try
    End Sub

    Private Sub BtnOpenFolderClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            ' The folder path is quoted so spaces in sender or folder names survive the Explorer
            ' command line.
            Shell("explorer.exe """ & folderpath & """", AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("Exception thrown in method BtnOpenFolderClick()" & ex.ToString())
        End Try
    End Sub

    Private Sub BtnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            frmMain.RemoveReceiverForm(Key)
            ' When a stream is open, AbortFile(1) deletes the partial file, notifies the sender
            ' and disposes the form; the Close after it is cancelled into a hide by FormClosing.
            AbortFile(1)
            Me.Close()

        Catch ex As Exception
            MessageBox.Show("Error in BtnCancelClick()" & ex.ToString())
        End Try
    End Sub

    Private Sub BtnCloseClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            frmMain.RemoveReceiverForm(Key)
            frmMain.receiverfrmshowflg = False
            Me.Hide()
        Catch ex As Exception
            MessageBox.Show("Error in BtnCloseClick()" & ex.ToString())
        End Try
    End Sub

    Private Sub BtnOpenFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim proc As New Process
            ' With ErrorDialog set, Windows can show its own dialog when no program is registered
            ' for the file type.
            proc.StartInfo.ErrorDialog = True
            proc.StartInfo.FileName = receivefilename
            proc.Start()
        Catch ex As Exception
            MessageBox.Show("The System could not find an editor for this file type")
        End Try
    End Sub
    Public Sub invokeProgressBar(ByVal progresscount As Integer)
        ' Chunks arrive off the UI thread, so the call re-posts itself through BeginInvoke; on the
        ' UI thread it sets the bar from the ProgressBarCount field.
        If progressBar1.InvokeRequired Then
            BeginInvoke(New DelProgressbar(AddressOf invokeProgressBar), progresscount)
        Else
            progressBar1.Value = ProgressBarCount
        End If
    End Sub
    Private Sub BtnOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmMain.receiverfrmshowflg = False
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Every close, whether by the user or by Me.Close elsewhere in this form, is cancelled and
    ''' turned into a hide, so the form survives until it is disposed.
    ''' </summary>
    Private Sub ReceiverForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        frmMain.receiverfrmshowflg = False
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub ReceiverForm_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick

        'Yes
        If Configuration.IsInsideRect(e.X, e.Y, 42, 321, 70, 27) Then
            BtnYesClick(Me, e)
            'No
        ElseIf Configuration.IsInsideRect(e.X, e.Y, 190, 321, 70, 27) Then
            BtnNoClick(Me, e)


            'open file
        ElseIf Configuration.IsInsideRect(e.X, e.Y, 19, 39, 70, 27) Then
            BtnOpenFileClick(Me, e)


            'open folder
        ElseIf Configuration.IsInsideRect(e.X, e.Y, 117, 39, 70, 27) Then
            BtnOpenFolderClick(Me, e)

            'close
        ElseIf Configuration.IsInsideRect(e.X, e.Y, 206, 39, 73, 27) Then
            BtnCloseClick(Me, e)
            'Ok
        ElseIf Configuration.IsInsideRect(e.X, e.Y, 120, 324, 73, 27) Then
            BtnOkClick(Me, e)

        End If

    End Sub
End Class
End Namespace
