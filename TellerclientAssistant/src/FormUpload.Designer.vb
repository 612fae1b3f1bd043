<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUpload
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
        Me.components = New System.ComponentModel.Container
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Lblupload = New System.Windows.Forms.Label
        Me.txt_caption = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkuploadall = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Cmbnooffiles = New System.Windows.Forms.ComboBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblstatus = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox
        Me.ExpTree1 = New ExplorerControls.ExpTree
        Me.txt_noofcopy = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmb_ordertype = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ButSelected = New System.Windows.Forms.Button
        Me.ButUpload = New System.Windows.Forms.Button
        Me.ButClose = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.radwithoutcompression = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me.rbL = New System.Windows.Forms.RadioButton
        Me.RbM = New System.Windows.Forms.RadioButton
        Me.RbH = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblimgname = New System.Windows.Forms.RichTextBox
        Me.Panelphoto = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.prgphoto = New System.Windows.Forms.PictureBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblcompress = New System.Windows.Forms.Label
        Me.richother = New System.Windows.Forms.CheckedListBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.prgphoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lblupload
        '
        Me.Lblupload.AutoSize = True
        Me.Lblupload.Location = New System.Drawing.Point(6, 591)
        Me.Lblupload.Name = "Lblupload"
        Me.Lblupload.Size = New System.Drawing.Size(50, 13)
        Me.Lblupload.TabIndex = 15
        Me.Lblupload.Text = "Caption"
        '
        'txt_caption
        '
        Me.txt_caption.Location = New System.Drawing.Point(100, 588)
        Me.txt_caption.Name = "txt_caption"
        Me.txt_caption.Size = New System.Drawing.Size(115, 20)
        Me.txt_caption.TabIndex = 16
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.chkuploadall)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Cmbnooffiles)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.ProgressBar1)
        Me.GroupBox1.Controls.Add(Me.lblstatus)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.ExpTree1)
        Me.GroupBox1.Controls.Add(Me.txt_noofcopy)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.cmb_ordertype)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txt_caption)
        Me.GroupBox1.Controls.Add(Me.ButSelected)
        Me.GroupBox1.Controls.Add(Me.ButUpload)
        Me.GroupBox1.Controls.Add(Me.Lblupload)
        Me.GroupBox1.Controls.Add(Me.ButClose)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.Panelphoto)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(992, 706)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        '
        'chkuploadall
        '
        Me.chkuploadall.AutoSize = True
        Me.chkuploadall.Location = New System.Drawing.Point(5, 667)
        Me.chkuploadall.Name = "chkuploadall"
        Me.chkuploadall.Size = New System.Drawing.Size(147, 17)
        Me.chkuploadall.TabIndex = 57
        Me.chkuploadall.Text = "Upload other Formats"
        Me.chkuploadall.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 630)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 13)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "No of files at a time"
        '
        'Cmbnooffiles
        '
        Me.Cmbnooffiles.FormattingEnabled = True
        Me.Cmbnooffiles.Items.AddRange(New Object() {"One    -1", "Two    -2", "Three -3", "Four   -4", "Five    -5"})
        Me.Cmbnooffiles.Location = New System.Drawing.Point(133, 627)
        Me.Cmbnooffiles.Name = "Cmbnooffiles"
        Me.Cmbnooffiles.Size = New System.Drawing.Size(87, 21)
        Me.Cmbnooffiles.TabIndex = 55
        Me.Cmbnooffiles.Text = "Three -3"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.richother)
        Me.GroupBox5.Location = New System.Drawing.Point(784, 574)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(173, 120)
        Me.GroupBox5.TabIndex = 54
        Me.GroupBox5.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(562, 544)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(389, 23)
        Me.ProgressBar1.TabIndex = 50
        '
        'lblstatus
        '
        Me.lblstatus.Location = New System.Drawing.Point(506, -31)
        Me.lblstatus.Name = "lblstatus"
        Me.lblstatus.Size = New System.Drawing.Size(428, 29)
        Me.lblstatus.TabIndex = 26
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RichTextBox1)
        Me.GroupBox6.Controls.Add(Me.Label10)
        Me.GroupBox6.Location = New System.Drawing.Point(5, 446)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(215, 93)
        Me.GroupBox6.TabIndex = 49
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Failed Items"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(4, 15)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(202, 69)
        Me.RichTextBox1.TabIndex = 47
        Me.RichTextBox1.Text = ""
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(1, 71)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(66, 13)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "OrderType"
        Me.Label10.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RichTextBox2)
        Me.GroupBox4.Location = New System.Drawing.Point(562, 574)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(213, 120)
        Me.GroupBox4.TabIndex = 46
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Note"
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Location = New System.Drawing.Point(6, 14)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(203, 96)
        Me.RichTextBox2.TabIndex = 34
        Me.RichTextBox2.Text = ""
        '
        'ExpTree1
        '
        Me.ExpTree1.AllowDrop = True
        Me.ExpTree1.AllowFolderRename = False
        Me.ExpTree1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExpTree1.Location = New System.Drawing.Point(9, 11)
        Me.ExpTree1.Name = "ExpTree1"
        Me.ExpTree1.ShowRootLines = False
        Me.ExpTree1.Size = New System.Drawing.Size(211, 278)
        Me.ExpTree1.StartUpDirectory = ExplorerControls.ExpTree.StartDir.Desktop
        Me.ExpTree1.TabIndex = 45
        '
        'txt_noofcopy
        '
        Me.txt_noofcopy.Location = New System.Drawing.Point(92, 502)
        Me.txt_noofcopy.Name = "txt_noofcopy"
        Me.txt_noofcopy.Size = New System.Drawing.Size(69, 20)
        Me.txt_noofcopy.TabIndex = 41
        Me.txt_noofcopy.Visible = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 505)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 20)
        Me.Label13.TabIndex = 40
        Me.Label13.Text = "No of Copies"
        Me.Label13.Visible = False
        '
        'cmb_ordertype
        '
        Me.cmb_ordertype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ordertype.FormattingEnabled = True
        Me.cmb_ordertype.Location = New System.Drawing.Point(92, 506)
        Me.cmb_ordertype.Name = "cmb_ordertype"
        Me.cmb_ordertype.Size = New System.Drawing.Size(128, 21)
        Me.cmb_ordertype.TabIndex = 34
        Me.cmb_ordertype.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(721, 751)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(0, 13)
        Me.Label7.TabIndex = 33
        '
        'ButSelected
        '
        Me.ButSelected.Location = New System.Drawing.Point(444, 552)
        Me.ButSelected.Name = "ButSelected"
        Me.ButSelected.Size = New System.Drawing.Size(80, 35)
        Me.ButSelected.TabIndex = 28
        Me.ButSelected.Text = "Send Selected "
        Me.ButSelected.UseVisualStyleBackColor = True
        '
        'ButUpload
        '
        Me.ButUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButUpload.Location = New System.Drawing.Point(444, 603)
        Me.ButUpload.Name = "ButUpload"
        Me.ButUpload.Size = New System.Drawing.Size(80, 35)
        Me.ButUpload.TabIndex = 26
        Me.ButUpload.Text = "Send All"
        Me.ButUpload.UseVisualStyleBackColor = True
        '
        'ButClose
        '
        Me.ButClose.Location = New System.Drawing.Point(444, 649)
        Me.ButClose.Name = "ButClose"
        Me.ButClose.Size = New System.Drawing.Size(80, 35)
        Me.ButClose.TabIndex = 27
        Me.ButClose.Text = "Close"
        Me.ButClose.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.radwithoutcompression)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.rbL)
        Me.GroupBox2.Controls.Add(Me.RbM)
        Me.GroupBox2.Controls.Add(Me.RbH)
        Me.GroupBox2.Location = New System.Drawing.Point(226, 545)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(191, 149)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Compression Level"
        '
        'radwithoutcompression
        '
        Me.radwithoutcompression.AutoSize = True
        Me.radwithoutcompression.Location = New System.Drawing.Point(9, 86)
        Me.radwithoutcompression.Name = "radwithoutcompression"
        Me.radwithoutcompression.Size = New System.Drawing.Size(144, 17)
        Me.radwithoutcompression.TabIndex = 27
        Me.radwithoutcompression.Text = "Without Compression"
        Me.radwithoutcompression.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 115)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(168, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "* Select Your Photos Quality"
        '
        'rbL
        '
        Me.rbL.AutoSize = True
        Me.rbL.Location = New System.Drawing.Point(9, 65)
        Me.rbL.Name = "rbL"
        Me.rbL.Size = New System.Drawing.Size(48, 17)
        Me.rbL.TabIndex = 24
        Me.rbL.Text = "Low"
        Me.rbL.UseVisualStyleBackColor = True
        '
        'RbM
        '
        Me.RbM.AutoSize = True
        Me.RbM.Location = New System.Drawing.Point(9, 44)
        Me.RbM.Name = "RbM"
        Me.RbM.Size = New System.Drawing.Size(68, 17)
        Me.RbM.TabIndex = 24
        Me.RbM.Text = "Medium"
        Me.RbM.UseVisualStyleBackColor = True
        '
        'RbH
        '
        Me.RbH.AutoSize = True
        Me.RbH.Checked = True
        Me.RbH.Location = New System.Drawing.Point(9, 20)
        Me.RbH.Name = "RbH"
        Me.RbH.Size = New System.Drawing.Size(55, 17)
        Me.RbH.TabIndex = 23
        Me.RbH.TabStop = True
        Me.RbH.Text = "High "
        Me.RbH.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblimgname)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 295)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(214, 145)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Details"
        '
        'lblimgname
        '
        Me.lblimgname.Location = New System.Drawing.Point(6, 15)
        Me.lblimgname.Name = "lblimgname"
        Me.lblimgname.Size = New System.Drawing.Size(203, 122)
        Me.lblimgname.TabIndex = 47
        Me.lblimgname.Text = ""
        '
        'Panelphoto
        '
        Me.Panelphoto.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panelphoto.AutoScroll = True
        Me.Panelphoto.BackColor = System.Drawing.SystemColors.Menu
        Me.Panelphoto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panelphoto.Location = New System.Drawing.Point(226, 6)
        Me.Panelphoto.Name = "Panelphoto"
        Me.Panelphoto.Size = New System.Drawing.Size(760, 528)
        Me.Panelphoto.TabIndex = 44
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel1.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel1.Controls.Add(Me.prgphoto)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Location = New System.Drawing.Point(506, 197)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(206, 186)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Visible = False
        '
        'prgphoto
        '
        Me.prgphoto.Location = New System.Drawing.Point(52, 49)
        Me.prgphoto.Name = "prgphoto"
        Me.prgphoto.Size = New System.Drawing.Size(113, 89)
        Me.prgphoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.prgphoto.TabIndex = 2
        Me.prgphoto.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(23, 17)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(172, 18)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Image Loading..........."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(506, 1)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 20)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "File Transfer"
        '
        'lblcompress
        '
        Me.lblcompress.AutoSize = True
        Me.lblcompress.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcompress.Location = New System.Drawing.Point(403, 287)
        Me.lblcompress.Name = "lblcompress"
        Me.lblcompress.Size = New System.Drawing.Size(402, 24)
        Me.lblcompress.TabIndex = 23
        Me.lblcompress.Text = "Processing Started Please Wait................."
        Me.lblcompress.Visible = False
        '
        'richother
        '
        Me.richother.FormattingEnabled = True
        Me.richother.Location = New System.Drawing.Point(11, 16)
        Me.richother.Name = "richother"
        Me.richother.Size = New System.Drawing.Size(156, 94)
        Me.richother.TabIndex = 0
        '
        'FormUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1016, 733)
        Me.Controls.Add(Me.lblcompress)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.Name = "FormUpload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upload"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.prgphoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Lblupload As System.Windows.Forms.Label
    Friend WithEvents txt_caption As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RbM As System.Windows.Forms.RadioButton
    Friend WithEvents RbH As System.Windows.Forms.RadioButton
    Friend WithEvents ButClose As System.Windows.Forms.Button
    Friend WithEvents ButSelected As System.Windows.Forms.Button
    Friend WithEvents ButUpload As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmb_ordertype As System.Windows.Forms.ComboBox
    Friend WithEvents txt_noofcopy As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Panelphoto As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents ExpTree1 As ExplorerControls.ExpTree
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblimgname As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents prgphoto As System.Windows.Forms.PictureBox
    Friend WithEvents lblcompress As System.Windows.Forms.Label
    Friend WithEvents rbL As System.Windows.Forms.RadioButton
    Friend WithEvents lblstatus As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents radwithoutcompression As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Cmbnooffiles As System.Windows.Forms.ComboBox
    Friend WithEvents chkuploadall As System.Windows.Forms.CheckBox
    Friend WithEvents richother As System.Windows.Forms.CheckedListBox

End Class
