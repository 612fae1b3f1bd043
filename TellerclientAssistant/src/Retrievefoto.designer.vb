<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Retrievefoto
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TellerImageThumpnail12 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail11 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail10 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail9 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail8 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail7 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail6 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail5 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail4 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail3 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail2 = New Teller_clientAssistant.TellerImageThumpnail
        Me.TellerImageThumpnail1 = New Teller_clientAssistant.TellerImageThumpnail
        Me.DirListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.Lblorgreso = New System.Windows.Forms.Label
        Me.Buttbrowse = New System.Windows.Forms.Button
        Me.Textpath = New System.Windows.Forms.TextBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Panellt = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtAll = New System.Windows.Forms.Button
        Me.Panelrt = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Buttcancel = New System.Windows.Forms.Button
        Me.Buttsave = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Panel1.SuspendLayout()
        Me.Panellt.SuspendLayout()
        Me.Panelrt.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail12)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail11)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail10)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail9)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail8)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail7)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail6)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail5)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail4)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail3)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail2)
        Me.Panel1.Controls.Add(Me.TellerImageThumpnail1)
        Me.Panel1.Location = New System.Drawing.Point(350, 68)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(597, 488)
        Me.Panel1.TabIndex = 0
        '
        'TellerImageThumpnail12
        '
        Me.TellerImageThumpnail12.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail12.Location = New System.Drawing.Point(451, 327)
        Me.TellerImageThumpnail12.Name = "TellerImageThumpnail12"
        Me.TellerImageThumpnail12.PictureName1 = ""
        Me.TellerImageThumpnail12.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail12.TabIndex = 11
        '
        'TellerImageThumpnail11
        '
        Me.TellerImageThumpnail11.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail11.Location = New System.Drawing.Point(298, 327)
        Me.TellerImageThumpnail11.Name = "TellerImageThumpnail11"
        Me.TellerImageThumpnail11.PictureName1 = ""
        Me.TellerImageThumpnail11.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail11.TabIndex = 10
        '
        'TellerImageThumpnail10
        '
        Me.TellerImageThumpnail10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail10.Location = New System.Drawing.Point(150, 327)
        Me.TellerImageThumpnail10.Name = "TellerImageThumpnail10"
        Me.TellerImageThumpnail10.PictureName1 = ""
        Me.TellerImageThumpnail10.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail10.TabIndex = 9
        '
        'TellerImageThumpnail9
        '
        Me.TellerImageThumpnail9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail9.Location = New System.Drawing.Point(3, 328)
        Me.TellerImageThumpnail9.Name = "TellerImageThumpnail9"
        Me.TellerImageThumpnail9.PictureName1 = ""
        Me.TellerImageThumpnail9.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail9.TabIndex = 8
        '
        'TellerImageThumpnail8
        '
        Me.TellerImageThumpnail8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail8.Location = New System.Drawing.Point(451, 165)
        Me.TellerImageThumpnail8.Name = "TellerImageThumpnail8"
        Me.TellerImageThumpnail8.PictureName1 = ""
        Me.TellerImageThumpnail8.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail8.TabIndex = 7
        '
        'TellerImageThumpnail7
        '
        Me.TellerImageThumpnail7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail7.Location = New System.Drawing.Point(300, 165)
        Me.TellerImageThumpnail7.Name = "TellerImageThumpnail7"
        Me.TellerImageThumpnail7.PictureName1 = ""
        Me.TellerImageThumpnail7.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail7.TabIndex = 6
        '
        'TellerImageThumpnail6
        '
        Me.TellerImageThumpnail6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail6.Location = New System.Drawing.Point(153, 166)
        Me.TellerImageThumpnail6.Name = "TellerImageThumpnail6"
        Me.TellerImageThumpnail6.PictureName1 = ""
        Me.TellerImageThumpnail6.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail6.TabIndex = 5
        '
        'TellerImageThumpnail5
        '
        Me.TellerImageThumpnail5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail5.Location = New System.Drawing.Point(3, 167)
        Me.TellerImageThumpnail5.Name = "TellerImageThumpnail5"
        Me.TellerImageThumpnail5.PictureName1 = ""
        Me.TellerImageThumpnail5.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail5.TabIndex = 4
        '
        'TellerImageThumpnail4
        '
        Me.TellerImageThumpnail4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail4.Location = New System.Drawing.Point(452, 2)
        Me.TellerImageThumpnail4.Name = "TellerImageThumpnail4"
        Me.TellerImageThumpnail4.PictureName1 = ""
        Me.TellerImageThumpnail4.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail4.TabIndex = 3
        '
        'TellerImageThumpnail3
        '
        Me.TellerImageThumpnail3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail3.Location = New System.Drawing.Point(300, 3)
        Me.TellerImageThumpnail3.Name = "TellerImageThumpnail3"
        Me.TellerImageThumpnail3.PictureName1 = ""
        Me.TellerImageThumpnail3.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail3.TabIndex = 2
        '
        'TellerImageThumpnail2
        '
        Me.TellerImageThumpnail2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail2.Location = New System.Drawing.Point(153, 4)
        Me.TellerImageThumpnail2.Name = "TellerImageThumpnail2"
        Me.TellerImageThumpnail2.PictureName1 = ""
        Me.TellerImageThumpnail2.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail2.TabIndex = 1
        '
        'TellerImageThumpnail1
        '
        Me.TellerImageThumpnail1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TellerImageThumpnail1.Location = New System.Drawing.Point(3, 4)
        Me.TellerImageThumpnail1.Name = "TellerImageThumpnail1"
        Me.TellerImageThumpnail1.PictureName1 = ""
        Me.TellerImageThumpnail1.Size = New System.Drawing.Size(142, 158)
        Me.TellerImageThumpnail1.TabIndex = 0
        '
        'DirListBox1
        '
        Me.DirListBox1.FormattingEnabled = True
        Me.DirListBox1.IntegralHeight = False
        Me.DirListBox1.Location = New System.Drawing.Point(9, 52)
        Me.DirListBox1.Name = "DirListBox1"
        Me.DirListBox1.Size = New System.Drawing.Size(203, 163)
        Me.DirListBox1.TabIndex = 1
        '
        'Lblorgreso
        '
        Me.Lblorgreso.AutoSize = True
        Me.Lblorgreso.Location = New System.Drawing.Point(885, 350)
        Me.Lblorgreso.Name = "Lblorgreso"
        Me.Lblorgreso.Size = New System.Drawing.Size(0, 13)
        Me.Lblorgreso.TabIndex = 3
        '
        'Buttbrowse
        '
        Me.Buttbrowse.Font = New System.Drawing.Font("Bookman Old Style", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Buttbrowse.Location = New System.Drawing.Point(219, 19)
        Me.Buttbrowse.Name = "Buttbrowse"
        Me.Buttbrowse.Size = New System.Drawing.Size(35, 23)
        Me.Buttbrowse.TabIndex = 23
        Me.Buttbrowse.Text = "..."
        Me.Buttbrowse.UseVisualStyleBackColor = True
        '
        'Textpath
        '
        Me.Textpath.Location = New System.Drawing.Point(8, 22)
        Me.Textpath.Name = "Textpath"
        Me.Textpath.Size = New System.Drawing.Size(203, 20)
        Me.Textpath.TabIndex = 24
        Me.Textpath.Text = "D:\Photos"
        '
        'Panellt
        '
        Me.Panellt.Controls.Add(Me.Label1)
        Me.Panellt.Location = New System.Drawing.Point(280, 441)
        Me.Panellt.Name = "Panellt"
        Me.Panellt.Size = New System.Drawing.Size(64, 115)
        Me.Panellt.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 55)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "<"
        '
        'ButtAll
        '
        Me.ButtAll.Location = New System.Drawing.Point(350, 582)
        Me.ButtAll.Name = "ButtAll"
        Me.ButtAll.Size = New System.Drawing.Size(81, 31)
        Me.ButtAll.TabIndex = 28
        Me.ButtAll.Text = "Select  All"
        Me.ButtAll.UseVisualStyleBackColor = True
        '
        'Panelrt
        '
        Me.Panelrt.Controls.Add(Me.Label2)
        Me.Panelrt.Location = New System.Drawing.Point(946, 440)
        Me.Panelrt.Name = "Panelrt"
        Me.Panelrt.Size = New System.Drawing.Size(59, 116)
        Me.Panelrt.TabIndex = 25
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 55)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = ">"
        '
        'Buttcancel
        '
        Me.Buttcancel.Location = New System.Drawing.Point(561, 582)
        Me.Buttcancel.Name = "Buttcancel"
        Me.Buttcancel.Size = New System.Drawing.Size(81, 31)
        Me.Buttcancel.TabIndex = 31
        Me.Buttcancel.Text = "Close"
        Me.Buttcancel.UseVisualStyleBackColor = True
        '
        'Buttsave
        '
        Me.Buttsave.Enabled = False
        Me.Buttsave.Location = New System.Drawing.Point(451, 582)
        Me.Buttsave.Name = "Buttsave"
        Me.Buttsave.Size = New System.Drawing.Size(81, 31)
        Me.Buttsave.TabIndex = 37
        Me.Buttsave.Text = "Save "
        Me.Buttsave.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Textpath)
        Me.GroupBox1.Controls.Add(Me.Buttbrowse)
        Me.GroupBox1.Controls.Add(Me.DirListBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(54, 68)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 224)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "image  files(*.jpg,*.bmp,*.tiff,*.jpeg)|*.jpg;*.bmp;*.tiff;*.jpeg"
        '
        'Retrievefoto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(214, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1009, 637)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Buttsave)
        Me.Controls.Add(Me.ButtAll)
        Me.Controls.Add(Me.Buttcancel)
        Me.Controls.Add(Me.Panellt)
        Me.Controls.Add(Me.Panelrt)
        Me.Controls.Add(Me.Lblorgreso)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Retrievefoto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Retrieve Photo"
        Me.Panel1.ResumeLayout(False)
        Me.Panellt.ResumeLayout(False)
        Me.Panellt.PerformLayout()
        Me.Panelrt.ResumeLayout(False)
        Me.Panelrt.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DirListBox1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
    Friend WithEvents Lblorgreso As System.Windows.Forms.Label
    Friend WithEvents TellerImageThumpnail8 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail7 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail6 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail5 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail4 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail3 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail2 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail1 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents Buttbrowse As System.Windows.Forms.Button
    Friend WithEvents Textpath As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TellerImageThumpnail12 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail11 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail10 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents TellerImageThumpnail9 As Teller_clientAssistant.TellerImageThumpnail
    Friend WithEvents Panelrt As System.Windows.Forms.Panel
    Friend WithEvents Panellt As System.Windows.Forms.Panel
    Friend WithEvents ButtAll As System.Windows.Forms.Button
    Friend WithEvents Buttcancel As System.Windows.Forms.Button
    Friend WithEvents Buttsave As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
