<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ratio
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
        Me.sixty = New System.Windows.Forms.RadioButton()
        Me.seventy = New System.Windows.Forms.RadioButton()
        Me.eighty = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.sixtyfive = New System.Windows.Forms.RadioButton()
        Me.seventyfive = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'sixty
        '
        Me.sixty.AutoSize = True
        Me.sixty.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sixty.Location = New System.Drawing.Point(4, 32)
        Me.sixty.Name = "sixty"
        Me.sixty.Size = New System.Drawing.Size(56, 29)
        Me.sixty.TabIndex = 0
        Me.sixty.TabStop = True
        Me.sixty.Text = "60"
        Me.sixty.UseVisualStyleBackColor = True
        '
        'seventy
        '
        Me.seventy.AutoSize = True
        Me.seventy.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.seventy.Location = New System.Drawing.Point(161, 32)
        Me.seventy.Name = "seventy"
        Me.seventy.Size = New System.Drawing.Size(56, 29)
        Me.seventy.TabIndex = 0
        Me.seventy.TabStop = True
        Me.seventy.Text = "70"
        Me.seventy.UseVisualStyleBackColor = True
        '
        'eighty
        '
        Me.eighty.AutoSize = True
        Me.eighty.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eighty.Location = New System.Drawing.Point(312, 32)
        Me.eighty.Name = "eighty"
        Me.eighty.Size = New System.Drawing.Size(56, 29)
        Me.eighty.TabIndex = 0
        Me.eighty.TabStop = True
        Me.eighty.Text = "80"
        Me.eighty.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(41, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(286, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Press 'Esc' key to hide this window"
        '
        'sixtyfive
        '
        Me.sixtyfive.AutoSize = True
        Me.sixtyfive.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sixtyfive.Location = New System.Drawing.Point(83, 32)
        Me.sixtyfive.Name = "sixtyfive"
        Me.sixtyfive.Size = New System.Drawing.Size(56, 29)
        Me.sixtyfive.TabIndex = 0
        Me.sixtyfive.TabStop = True
        Me.sixtyfive.Text = "65"
        Me.sixtyfive.UseVisualStyleBackColor = True
        '
        'seventyfive
        '
        Me.seventyfive.AutoSize = True
        Me.seventyfive.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.seventyfive.Location = New System.Drawing.Point(240, 32)
        Me.seventyfive.Name = "seventyfive"
        Me.seventyfive.Size = New System.Drawing.Size(56, 29)
        Me.seventyfive.TabIndex = 0
        Me.seventyfive.TabStop = True
        Me.seventyfive.Text = "75"
        Me.seventyfive.UseVisualStyleBackColor = True
        '
        'Ratio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(373, 156)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.eighty)
        Me.Controls.Add(Me.seventyfive)
        Me.Controls.Add(Me.seventy)
        Me.Controls.Add(Me.sixtyfive)
        Me.Controls.Add(Me.sixty)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Ratio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ratio"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sixty As System.Windows.Forms.RadioButton
    Friend WithEvents seventy As System.Windows.Forms.RadioButton
    Friend WithEvents eighty As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents sixtyfive As System.Windows.Forms.RadioButton
    Friend WithEvents seventyfive As System.Windows.Forms.RadioButton
End Class
