Namespace Telrotix
Partial Class ReceiverForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents msgLabel As System.Windows.Forms.Label
    Friend WithEvents progressBar1 As System.Windows.Forms.ProgressBar
    Private WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents lblmsgDoYouWantToReceive As System.Windows.Forms.Label
    Friend WithEvents lblmsgFileTransferRequestFromUser As System.Windows.Forms.Label
    Friend WithEvents lblmsgReceiving As System.Windows.Forms.Label
    Friend WithEvents lblmsgFile As System.Windows.Forms.Label
    Friend WithEvents lblmsgReceivedSuccessfully As System.Windows.Forms.Label
    Friend WithEvents lblmsgFileTransferAbortedByTheOtherEnd As System.Windows.Forms.Label
    Friend WithEvents lblFileTransfer As System.Windows.Forms.Label
    Friend WithEvents lblReceived As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbloutof As System.Windows.Forms.Label
    Friend WithEvents lblFileTransferAborted As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReceiverForm))
        Me.lblState = New System.Windows.Forms.Label()
        Me.progressBar1 = New System.Windows.Forms.ProgressBar()
        Me.msgLabel = New System.Windows.Forms.Label()
        Me.lblmsgDoYouWantToReceive = New System.Windows.Forms.Label()
        Me.lblmsgFileTransferRequestFromUser = New System.Windows.Forms.Label()
        Me.lblmsgReceiving = New System.Windows.Forms.Label()
        Me.lblmsgFile = New System.Windows.Forms.Label()
        Me.lblmsgReceivedSuccessfully = New System.Windows.Forms.Label()
        Me.lblmsgFileTransferAbortedByTheOtherEnd = New System.Windows.Forms.Label()
        Me.lblFileTransfer = New System.Windows.Forms.Label()
        Me.lblReceived = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblFileTransferAborted = New System.Windows.Forms.Label()
        Me.lbloutof = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        ' 
        '    lblState
        ' 
        resources.ApplyResources(Me.lblState, "lblState")
        Me.lblState.BackColor = System.Drawing.Color.Transparent
        Me.lblState.Name = "lblState"
        ' 
        '    progressBar1
        ' 
        Me.progressBar1.BackColor = System.Drawing.Color.FromArgb((CInt((CByte(168)))), (CInt((CByte(210)))), (CInt((CByte(235)))))
        Me.progressBar1.ForeColor = System.Drawing.Color.FromArgb((CInt((CByte(238)))), (CInt((CByte(245)))), (CInt((CByte(251)))))
        resources.ApplyResources(Me.progressBar1, "progressBar1")
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        ' 
        '    msgLabel
        ' 
        resources.ApplyResources(Me.msgLabel, "msgLabel")
        Me.msgLabel.BackColor = System.Drawing.Color.Transparent
        Me.msgLabel.Name = "msgLabel"
        ' 
        '    lblmsgDoYouWantToReceive
        ' 
        resources.ApplyResources(Me.lblmsgDoYouWantToReceive, "lblmsgDoYouWantToReceive")
        Me.lblmsgDoYouWantToReceive.Name = "lblmsgDoYouWantToReceive"
        ' 
        '    lblmsgFileTransferRequestFromUser
        ' 
        resources.ApplyResources(Me.lblmsgFileTransferRequestFromUser, "lblmsgFileTransferRequestFromUser")
        Me.lblmsgFileTransferRequestFromUser.Name = "lblmsgFileTransferRequestFromUser"
        ' 
        '    lblmsgReceiving
        ' 
        resources.ApplyResources(Me.lblmsgReceiving, "lblmsgReceiving")
        Me.lblmsgReceiving.Name = "lblmsgReceiving"
        ' 
        '    lblmsgFile
        ' 
        resources.ApplyResources(Me.lblmsgFile, "lblmsgFile")
        Me.lblmsgFile.Name = "lblmsgFile"
        ' 
        '    lblmsgReceivedSuccessfully
        ' 
        resources.ApplyResources(Me.lblmsgReceivedSuccessfully, "lblmsgReceivedSuccessfully")
        Me.lblmsgReceivedSuccessfully.Name = "lblmsgReceivedSuccessfully"
        ' 
        '    lblmsgFileTransferAbortedByTheOtherEnd
        ' 
        resources.ApplyResources(Me.lblmsgFileTransferAbortedByTheOtherEnd, "lblmsgFileTransferAbortedByTheOtherEnd")
        Me.lblmsgFileTransferAbortedByTheOtherEnd.Name = "lblmsgFileTransferAbortedByTheOtherEnd"
        ' 
        '    lblFileTransfer
        ' 
        resources.ApplyResources(Me.lblFileTransfer, "lblFileTransfer")
        Me.lblFileTransfer.Name = "lblFileTransfer"
        ' 
        '    lblReceived
        ' 
        resources.ApplyResources(Me.lblReceived, "lblReceived")
        Me.lblReceived.Name = "lblReceived"
        ' 
        '    Panel1
        ' 
        Me.Panel1.BackColor = System.Drawing.Color.Lavender
        Me.Panel1.Controls.Add(Me.lblFileTransferAborted)
        Me.Panel1.Controls.Add(Me.lbloutof)
        Me.Panel1.Controls.Add(Me.lblmsgDoYouWantToReceive)
        Me.Panel1.Controls.Add(Me.lblmsgReceivedSuccessfully)
        Me.Panel1.Controls.Add(Me.lblmsgFileTransferAbortedByTheOtherEnd)
        Me.Panel1.Controls.Add(Me.lblmsgFileTransferRequestFromUser)
        Me.Panel1.Controls.Add(Me.lblmsgReceiving)
        Me.Panel1.Controls.Add(Me.lblmsgFile)
        Me.Panel1.Controls.Add(Me.lblFileTransfer)
        Me.Panel1.Controls.Add(Me.lblReceived)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        ' 
        '    lblFileTransferAborted
        ' 
        resources.ApplyResources(Me.lblFileTransferAborted, "lblFileTransferAborted")
        Me.lblFileTransferAborted.Name = "lblFileTransferAborted"
        ' 
        '    lbloutof
        ' 
        resources.ApplyResources(Me.lbloutof, "lbloutof")
        Me.lbloutof.Name = "lbloutof"
        ' 
        '    $this
        ' 
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb((CInt((CByte(168)))), (CInt((CByte(210)))), (CInt((CByte(235)))))
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.progressBar1)
        Me.Controls.Add(Me.msgLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ReceiverForm"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
