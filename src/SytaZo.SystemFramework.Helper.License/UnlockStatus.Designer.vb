Partial Class UnlockStatus
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Private WithEvents sytaZoHeader1 As SytaZo.SystemFramework.UserControls.SytaZoHeader
    Friend WithEvents linkAbout As System.Windows.Forms.LinkLabel
    Friend WithEvents linkExtend As System.Windows.Forms.LinkLabel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Friend WithEvents TrialPeriodDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents TrialText As System.Windows.Forms.Label
    Friend WithEvents UsedTrialBar As System.Windows.Forms.PictureBox
    Friend WithEvents unregbutton As System.Windows.Forms.Button
    Friend WithEvents unlockbutton As System.Windows.Forms.Button
    Friend WithEvents buybutton As System.Windows.Forms.Button
    Friend WithEvents exitbutton As System.Windows.Forms.Button

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UnlockStatus))
        Me.TrialPeriodDisplay = New System.Windows.Forms.PictureBox()
        Me.TrialText = New System.Windows.Forms.Label()
        Me.UsedTrialBar = New System.Windows.Forms.PictureBox()
        Me.unregbutton = New System.Windows.Forms.Button()
        Me.unlockbutton = New System.Windows.Forms.Button()
        Me.buybutton = New System.Windows.Forms.Button()
        Me.exitbutton = New System.Windows.Forms.Button()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.sytaZoHeader1 = New SytaZo.SystemFramework.UserControls.SytaZoHeader()
        Me.linkAbout = New System.Windows.Forms.LinkLabel()
        Me.linkExtend = New System.Windows.Forms.LinkLabel()
        CType(Me.TrialPeriodDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UsedTrialBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TrialPeriodDisplay
        '
        Me.TrialPeriodDisplay.BackColor = System.Drawing.Color.Transparent
        Me.TrialPeriodDisplay.Image = CType(resources.GetObject("TrialPeriodDisplay.Image"), System.Drawing.Image)
        Me.TrialPeriodDisplay.Location = New System.Drawing.Point(12, 171)
        Me.TrialPeriodDisplay.Name = "TrialPeriodDisplay"
        Me.TrialPeriodDisplay.Size = New System.Drawing.Size(609, 32)
        Me.TrialPeriodDisplay.TabIndex = 0
        Me.TrialPeriodDisplay.TabStop = False
        '
        'TrialText
        '
        Me.TrialText.BackColor = System.Drawing.Color.Transparent
        Me.TrialText.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TrialText.ForeColor = System.Drawing.Color.Black
        Me.TrialText.Location = New System.Drawing.Point(9, 146)
        Me.TrialText.Name = "TrialText"
        Me.TrialText.Size = New System.Drawing.Size(624, 22)
        Me.TrialText.TabIndex = 3
        Me.TrialText.Text = "You have 30 days remaining to evaluate this fetaure."
        Me.TrialText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsedTrialBar
        '
        Me.UsedTrialBar.BackColor = System.Drawing.Color.Transparent
        Me.UsedTrialBar.Image = CType(resources.GetObject("UsedTrialBar.Image"), System.Drawing.Image)
        Me.UsedTrialBar.Location = New System.Drawing.Point(307, 171)
        Me.UsedTrialBar.Name = "UsedTrialBar"
        Me.UsedTrialBar.Size = New System.Drawing.Size(314, 32)
        Me.UsedTrialBar.TabIndex = 4
        Me.UsedTrialBar.TabStop = False
        '
        'unregbutton
        '
        Me.unregbutton.BackColor = System.Drawing.SystemColors.Control
        Me.unregbutton.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.unregbutton.ForeColor = System.Drawing.Color.Black
        Me.unregbutton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.unregbutton.Location = New System.Drawing.Point(486, 271)
        Me.unregbutton.Name = "unregbutton"
        Me.unregbutton.Size = New System.Drawing.Size(135, 30)
        Me.unregbutton.TabIndex = 6
        Me.unregbutton.Text = "Continue Trial"
        Me.unregbutton.UseVisualStyleBackColor = False
        '
        'unlockbutton
        '
        Me.unlockbutton.BackColor = System.Drawing.SystemColors.Control
        Me.unlockbutton.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.unlockbutton.ForeColor = System.Drawing.Color.Black
        Me.unlockbutton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.unlockbutton.Location = New System.Drawing.Point(153, 271)
        Me.unlockbutton.Name = "unlockbutton"
        Me.unlockbutton.Size = New System.Drawing.Size(135, 30)
        Me.unlockbutton.TabIndex = 7
        Me.unlockbutton.Text = "Unlock Program"
        Me.unlockbutton.UseVisualStyleBackColor = False
        '
        'buybutton
        '
        Me.buybutton.BackColor = System.Drawing.SystemColors.Control
        Me.buybutton.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.buybutton.ForeColor = System.Drawing.Color.Black
        Me.buybutton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.buybutton.Location = New System.Drawing.Point(12, 271)
        Me.buybutton.Name = "buybutton"
        Me.buybutton.Size = New System.Drawing.Size(135, 30)
        Me.buybutton.TabIndex = 8
        Me.buybutton.Text = "Purchase Unlock Key"
        Me.buybutton.UseVisualStyleBackColor = False
        '
        'exitbutton
        '
        Me.exitbutton.BackColor = System.Drawing.SystemColors.Control
        Me.exitbutton.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.exitbutton.ForeColor = System.Drawing.Color.Black
        Me.exitbutton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.exitbutton.Location = New System.Drawing.Point(395, 271)
        Me.exitbutton.Name = "exitbutton"
        Me.exitbutton.Size = New System.Drawing.Size(85, 30)
        Me.exitbutton.TabIndex = 9
        Me.exitbutton.Text = "Close"
        Me.exitbutton.UseVisualStyleBackColor = False
        '
        'lblCaption
        '
        Me.lblCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblCaption.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.ForeColor = System.Drawing.Color.Black
        Me.lblCaption.Location = New System.Drawing.Point(9, 68)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(616, 47)
        Me.lblCaption.TabIndex = 11
        Me.lblCaption.Text = "In order to continue to use this feature of SytaZo beyond the evaluation perio" & _
            "d you must purchase an unlock key."
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sytaZoHeader1
        '
        Me.sytaZoHeader1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sytaZoHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.sytaZoHeader1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sytaZoHeader1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.sytaZoHeader1.Location = New System.Drawing.Point(0, 0)
        Me.sytaZoHeader1.Name = "sytaZoHeader1"
        Me.sytaZoHeader1.Size = New System.Drawing.Size(634, 50)
        Me.sytaZoHeader1.TabIndex = 75
        '
        'linkAbout
        '
        Me.linkAbout.AutoSize = True
        Me.linkAbout.Location = New System.Drawing.Point(463, 215)
        Me.linkAbout.Name = "linkAbout"
        Me.linkAbout.Size = New System.Drawing.Size(158, 13)
        Me.linkAbout.TabIndex = 76
        Me.linkAbout.TabStop = True
        Me.linkAbout.Text = "About SytaZo Editions"
        '
        'linkExtend
        '
        Me.linkExtend.AutoSize = True
        Me.linkExtend.Location = New System.Drawing.Point(476, 231)
        Me.linkExtend.Name = "linkExtend"
        Me.linkExtend.Size = New System.Drawing.Size(145, 13)
        Me.linkExtend.TabIndex = 77
        Me.linkExtend.TabStop = True
        Me.linkExtend.Text = "Extend your Trial Period"
        Me.linkExtend.Visible = False
        '
        'UnlockStatus
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(634, 313)
        Me.ControlBox = False
        Me.Controls.Add(Me.linkExtend)
        Me.Controls.Add(Me.linkAbout)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.exitbutton)
        Me.Controls.Add(Me.buybutton)
        Me.Controls.Add(Me.unlockbutton)
        Me.Controls.Add(Me.unregbutton)
        Me.Controls.Add(Me.UsedTrialBar)
        Me.Controls.Add(Me.TrialText)
        Me.Controls.Add(Me.TrialPeriodDisplay)
        Me.Controls.Add(Me.sytaZoHeader1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnlockStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Unlock"
        CType(Me.TrialPeriodDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UsedTrialBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
