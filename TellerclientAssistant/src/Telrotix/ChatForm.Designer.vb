Namespace Telrotix
Partial Class ChatForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents BlinkWindowTimer As System.Windows.Forms.Timer
	Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
	Friend WithEvents chatFormToolBar As System.Windows.Forms.ToolBar
	Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
	Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
	Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
	Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Private WithEvents chkEnableAlarm As System.Windows.Forms.CheckBox
	Private WithEvents webBrowser As AxSHDocVw.AxWebBrowser
    Friend WithEvents txtMessageInput As System.Windows.Forms.TextBox
    Private WithEvents txtMessageOutput As System.Windows.Forms.RichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChatForm))
		Me.txtMessageOutput = New System.Windows.Forms.RichTextBox
		Me.chkEnableAlarm = New System.Windows.Forms.CheckBox
		Me.txtMessageInput = New System.Windows.Forms.TextBox
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.BlinkWindowTimer = New System.Windows.Forms.Timer(Me.components)
		Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
		Me.chatFormToolBar = New System.Windows.Forms.ToolBar
		Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
		Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
		Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
		Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.PictureBox2 = New System.Windows.Forms.PictureBox
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.webBrowser = New AxSHDocVw.AxWebBrowser
		Me.Panel1.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.webBrowser, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'txtMessageOutput
		'
		resources.ApplyResources(Me.txtMessageOutput, "txtMessageOutput")
		Me.txtMessageOutput.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.txtMessageOutput.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtMessageOutput.Name = "txtMessageOutput"
		Me.txtMessageOutput.ReadOnly = True
		'
		'chkEnableAlarm
		'
		resources.ApplyResources(Me.chkEnableAlarm, "chkEnableAlarm")
		Me.chkEnableAlarm.BackColor = System.Drawing.Color.Transparent
		Me.chkEnableAlarm.Name = "chkEnableAlarm"
		Me.chkEnableAlarm.UseVisualStyleBackColor = False
		'
		'txtMessageInput
		'
		resources.ApplyResources(Me.txtMessageInput, "txtMessageInput")
		Me.txtMessageInput.BackColor = System.Drawing.SystemColors.Menu
		Me.txtMessageInput.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtMessageInput.Name = "txtMessageInput"
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageList1.Images.SetKeyName(0, "")
		Me.ImageList1.Images.SetKeyName(1, "")
		Me.ImageList1.Images.SetKeyName(2, "")
		Me.ImageList1.Images.SetKeyName(3, "")
		Me.ImageList1.Images.SetKeyName(4, "")
		Me.ImageList1.Images.SetKeyName(5, "")
		Me.ImageList1.Images.SetKeyName(6, "")
		'
		'Panel1
		'
		resources.ApplyResources(Me.Panel1, "Panel1")
		Me.Panel1.BackColor = System.Drawing.SystemColors.Menu
		Me.Panel1.Controls.Add(Me.txtMessageInput)
		Me.Panel1.Name = "Panel1"
		'
		'BlinkWindowTimer
		'
		Me.BlinkWindowTimer.Interval = 2000
		'
		'ToolBarButton1
		'
		resources.ApplyResources(Me.ToolBarButton1, "ToolBarButton1")
		Me.ToolBarButton1.Name = "ToolBarButton1"
		'
		'chatFormToolBar: the buttons act by image index (0 file transfer, 3 stop bell,
		'4 remote desktop, 5 disconnect, 6 connect)
		'
		Me.chatFormToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
		Me.chatFormToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4, Me.ToolBarButton5})
		Me.chatFormToolBar.ImageList = Me.ImageList1
		Me.chatFormToolBar.Name = "chatFormToolBar"
		Me.chatFormToolBar.ShowToolTips = True
		Me.ToolBarButton2.ImageIndex = 3
		Me.ToolBarButton2.ToolTipText = "Stop Bell"
		Me.ToolBarButton3.ImageIndex = 4
		Me.ToolBarButton3.ToolTipText = "Remote Desktop"
		Me.ToolBarButton4.ImageIndex = 5
		Me.ToolBarButton4.ToolTipText = "Disconnect Remote Desktop"
		Me.ToolBarButton5.ImageIndex = 6
		Me.ToolBarButton5.ToolTipText = "Connect Remote Desktop"
		'
		'PictureBox1
		'
		resources.ApplyResources(Me.PictureBox1, "PictureBox1")
		Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
		Me.PictureBox1.BackgroundImage = My.Resources.Resources.gren
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.TabStop = False
		Me.ToolTip1.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
		'
		'PictureBox2
		'
		resources.ApplyResources(Me.PictureBox2, "PictureBox2")
		Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
		Me.PictureBox2.BackgroundImage = My.Resources.Resources.btn_red
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.TabStop = False
		'
		'ToolTip1
		'
		Me.ToolTip1.ShowAlways = True
		'
		'webBrowser
		'
		resources.ApplyResources(Me.webBrowser, "webBrowser")
		Me.webBrowser.OcxState = CType(resources.GetObject("webBrowser.OcxState"), System.Windows.Forms.AxHost.State)
		'
		'ChatForm
		'
		resources.ApplyResources(Me, "$this")
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(235, Byte), Integer))
		Me.BackgroundImage = My.Resources.Resources.chat_window
		Me.Controls.Add(Me.chatFormToolBar)
		Me.Controls.Add(Me.PictureBox2)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.webBrowser)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.chkEnableAlarm)
		Me.Controls.Add(Me.txtMessageOutput)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.Name = "ChatForm"
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.webBrowser, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
