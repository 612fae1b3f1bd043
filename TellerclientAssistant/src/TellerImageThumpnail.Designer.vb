Partial Class TellerImageThumpnail
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageBox As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TellerImageThumpnail))
        Me.ImageName = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ImageBox = New System.Windows.Forms.PictureBox
        Me.imagename1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lbsize = New System.Windows.Forms.Label
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageName
        '
        Me.ImageName.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ImageName.ForeColor = System.Drawing.SystemColors.Control
        Me.ImageName.Location = New System.Drawing.Point(0, 136)
        Me.ImageName.Name = "ImageName"
        Me.ImageName.Size = New System.Drawing.Size(142, 22)
        Me.ImageName.TabIndex = 1
        Me.ImageName.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(0, 137)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(142, 20)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.Visible = False
        '
        'ImageBox
        '
        Me.ImageBox.BackColor = System.Drawing.Color.White
        Me.ImageBox.Location = New System.Drawing.Point(13, 13)
        Me.ImageBox.Name = "ImageBox"
        Me.ImageBox.Size = New System.Drawing.Size(117, 97)
        Me.ImageBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImageBox.TabIndex = 0
        Me.ImageBox.TabStop = False
        '
        'imagename1
        '
        Me.imagename1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.imagename1.Location = New System.Drawing.Point(-1, 138)
        Me.imagename1.Name = "imagename1"
        Me.imagename1.Size = New System.Drawing.Size(142, 20)
        Me.imagename1.TabIndex = 2
        Me.imagename1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(1, 136)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(23, 22)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'lbsize
        '
        Me.lbsize.AutoSize = True
        Me.lbsize.Location = New System.Drawing.Point(0, 122)
        Me.lbsize.Name = "lbsize"
        Me.lbsize.Size = New System.Drawing.Size(0, 13)
        Me.lbsize.TabIndex = 5
        '
        'TellerImageThumpnail
        '
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Controls.Add(Me.lbsize)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ImageBox)
        Me.Controls.Add(Me.imagename1)
        Me.Controls.Add(Me.ImageName)
        Me.Controls.Add(Me.TextBox1)
        Me.DoubleBuffered = True
        Me.Name = "TellerImageThumpnail"
        Me.Size = New System.Drawing.Size(142, 158)
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents imagename1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lbsize As System.Windows.Forms.Label
    Friend WithEvents ImageName As System.Windows.Forms.Label

End Class
