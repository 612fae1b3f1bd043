Namespace Telrotix
Partial Class LogoutForm
	Inherits System.Windows.Forms.Form
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogoutForm))
		Me.lblMsg = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'lblMsg
		'
		Me.lblMsg.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.lblMsg, "lblMsg")
		Me.lblMsg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMsg.Name = "lblMsg"
		'
		'$this
		'
		resources.ApplyResources(Me, "$this")
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(168,Byte),Integer), CType(CType(210,Byte),Integer), CType(CType(235,Byte),Integer))
		Me.ControlBox = false
		Me.Controls.Add(Me.lblMsg)
		Me.ForeColor = System.Drawing.SystemColors.HotTrack
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = false
		Me.Name = "LogoutForm"
		Me.ResumeLayout(false)
	End Sub
	Private WithEvents lblMsg As System.Windows.Forms.Label
End Class
End Namespace
