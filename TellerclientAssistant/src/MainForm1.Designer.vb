<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLoginID = New System.Windows.Forms.Label()
        Me.txtLoginID = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.cmbCompanies = New System.Windows.Forms.ComboBox()
        Me.trBuddies = New System.Windows.Forms.TreeView()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.FileTransferButton = New System.Windows.Forms.ToolStripButton()
        Me.RetrieveButton = New System.Windows.Forms.ToolStripButton()
        Me.RatioButton = New System.Windows.Forms.ToolStripButton()
        Me.VoiceButton = New System.Windows.Forms.ToolStripButton()
        Me.LogoutButton = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLoginID
        '
        Me.lblLoginID.Location = New System.Drawing.Point(20, 50)
        Me.lblLoginID.Name = "lblLoginID"
        Me.lblLoginID.Size = New System.Drawing.Size(80, 20)
        Me.lblLoginID.Text = "Login ID"
        '
        'txtLoginID
        '
        Me.txtLoginID.Location = New System.Drawing.Point(100, 48)
        Me.txtLoginID.Name = "txtLoginID"
        Me.txtLoginID.Size = New System.Drawing.Size(160, 20)
        Me.txtLoginID.TabIndex = 0
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(20, 80)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(80, 20)
        Me.lblPassword.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(100, 78)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(160, 20)
        Me.txtPassword.TabIndex = 1
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(100, 110)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(80, 26)
        Me.btnLogin.TabIndex = 2
        Me.btnLogin.Text = "Login"
        '
        'cmbCompanies
        '
        Me.cmbCompanies.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCompanies.Location = New System.Drawing.Point(10, 35)
        Me.cmbCompanies.Name = "cmbCompanies"
        Me.cmbCompanies.Size = New System.Drawing.Size(320, 21)
        Me.cmbCompanies.Visible = False
        '
        'trBuddies
        '
        Me.trBuddies.Location = New System.Drawing.Point(10, 62)
        Me.trBuddies.Name = "trBuddies"
        Me.trBuddies.Size = New System.Drawing.Size(320, 340)
        Me.trBuddies.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Enabled = False
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileTransferButton, Me.RetrieveButton, Me.RatioButton, Me.VoiceButton, Me.LogoutButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(340, 25)
        '
        'FileTransferButton
        '
        Me.FileTransferButton.Name = "FileTransfer"
        Me.FileTransferButton.Text = "Send Photos"
        '
        'RetrieveButton
        '
        Me.RetrieveButton.Name = "Retrieve"
        Me.RetrieveButton.Text = "Retrieve"
        '
        'RatioButton
        '
        Me.RatioButton.Name = "Ratio"
        Me.RatioButton.Text = "Ratio"
        '
        'VoiceButton
        '
        Me.VoiceButton.Enabled = False
        Me.VoiceButton.Name = "Voice"
        Me.VoiceButton.Text = "Voice"
        '
        'LogoutButton
        '
        Me.LogoutButton.Name = "Logout"
        Me.LogoutButton.Text = "Logout"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 410)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(340, 22)
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Text = "Not logged in"
        '
        'MainForm1
        '
        Me.AcceptButton = Me.btnLogin
        Me.ClientSize = New System.Drawing.Size(340, 432)
        Me.Controls.Add(Me.lblLoginID)
        Me.Controls.Add(Me.txtLoginID)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.cmbCompanies)
        Me.Controls.Add(Me.trBuddies)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "MainForm1"
        Me.Text = "Teller client Assistant"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLoginID As System.Windows.Forms.Label
    Friend WithEvents txtLoginID As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents cmbCompanies As System.Windows.Forms.ComboBox
    Friend WithEvents trBuddies As System.Windows.Forms.TreeView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents FileTransferButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RetrieveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RatioButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents VoiceButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LogoutButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
