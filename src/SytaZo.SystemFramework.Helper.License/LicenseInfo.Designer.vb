<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPurchase As System.Windows.Forms.Button
    Friend WithEvents txtDaysLeft As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseInfo))
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblTrial = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPurchase = New System.Windows.Forms.Button
        Me.btnUnlock = New System.Windows.Forms.Button
        Me.txtDaysLeft = New System.Windows.Forms.TextBox
        Me.sytaZoHeader1 = New SytaZo.SystemFramework.UserControls.SytaZoHeader
        Me.linkAbout = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLevel = New System.Windows.Forms.TextBox
        Me.txtExpiry = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblUserID = New System.Windows.Forms.Label
        Me.lblUser = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(12, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(174, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "License Level"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTrial
        '
        Me.lblTrial.BackColor = System.Drawing.Color.Transparent
        Me.lblTrial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblTrial.Location = New System.Drawing.Point(9, 251)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(131, 24)
        Me.lblTrial.TabIndex = 5
        Me.lblTrial.Text = "Trial Days remaining"
        Me.lblTrial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnClose.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(447, 296)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 30)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnPurchase
        '
        Me.btnPurchase.BackColor = System.Drawing.SystemColors.Control
        Me.btnPurchase.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnPurchase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnPurchase.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPurchase.Location = New System.Drawing.Point(299, 296)
        Me.btnPurchase.Name = "btnPurchase"
        Me.btnPurchase.Size = New System.Drawing.Size(142, 30)
        Me.btnPurchase.TabIndex = 1
        Me.btnPurchase.Text = "Purchase Unlock Key"
        Me.btnPurchase.UseVisualStyleBackColor = False
        '
        'btnUnlock
        '
        Me.btnUnlock.BackColor = System.Drawing.SystemColors.Control
        Me.btnUnlock.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnUnlock.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnUnlock.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUnlock.Location = New System.Drawing.Point(151, 296)
        Me.btnUnlock.Name = "btnUnlock"
        Me.btnUnlock.Size = New System.Drawing.Size(142, 30)
        Me.btnUnlock.TabIndex = 0
        Me.btnUnlock.Text = "Unlock Program"
        Me.btnUnlock.UseVisualStyleBackColor = False
        '
        'txtDaysLeft
        '
        Me.txtDaysLeft.BackColor = System.Drawing.SystemColors.Window
        Me.txtDaysLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDaysLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDaysLeft.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDaysLeft.Location = New System.Drawing.Point(199, 251)
        Me.txtDaysLeft.Name = "txtDaysLeft"
        Me.txtDaysLeft.ReadOnly = True
        Me.txtDaysLeft.Size = New System.Drawing.Size(65, 23)
        Me.txtDaysLeft.TabIndex = 51
        Me.txtDaysLeft.Text = "30"
        Me.txtDaysLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sytaZoHeader1
        '
        Me.sytaZoHeader1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sytaZoHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.sytaZoHeader1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sytaZoHeader1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.sytaZoHeader1.Location = New System.Drawing.Point(0, 0)
        Me.sytaZoHeader1.Name = "sytaZoHeader1"
        Me.sytaZoHeader1.Size = New System.Drawing.Size(556, 61)
        Me.sytaZoHeader1.TabIndex = 74
        '
        'linkAbout
        '
        Me.linkAbout.AutoSize = True
        Me.linkAbout.Location = New System.Drawing.Point(374, 262)
        Me.linkAbout.Name = "linkAbout"
        Me.linkAbout.Size = New System.Drawing.Size(158, 13)
        Me.linkAbout.TabIndex = 76
        Me.linkAbout.TabStop = True
        Me.linkAbout.Text = "About SytaZo Editions"
        Me.linkAbout.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(11, 101)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 24)
        Me.Label1.TabIndex = 77
        Me.Label1.Text = "License Subscription Expiry"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLevel
        '
        Me.txtLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLevel.Location = New System.Drawing.Point(220, 74)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.ReadOnly = True
        Me.txtLevel.Size = New System.Drawing.Size(312, 23)
        Me.txtLevel.TabIndex = 0
        Me.txtLevel.TabStop = False
        Me.txtLevel.Text = "SytaZo Trial"
        Me.txtLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtExpiry
        '
        Me.txtExpiry.BackColor = System.Drawing.SystemColors.Window
        Me.txtExpiry.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExpiry.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExpiry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExpiry.Location = New System.Drawing.Point(220, 103)
        Me.txtExpiry.Name = "txtExpiry"
        Me.txtExpiry.ReadOnly = True
        Me.txtExpiry.Size = New System.Drawing.Size(312, 23)
        Me.txtExpiry.TabIndex = 1
        Me.txtExpiry.TabStop = False
        Me.txtExpiry.Text = "--"
        Me.txtExpiry.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(10, 175)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(522, 63)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = resources.GetString("Label3.Text")
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(11, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(174, 21)
        Me.Label4.TabIndex = 80
        Me.Label4.Text = "Please Note"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUserID
        '
        Me.lblUserID.BackColor = System.Drawing.Color.Transparent
        Me.lblUserID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblUserID.Location = New System.Drawing.Point(217, 129)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(315, 24)
        Me.lblUserID.TabIndex = 81
        Me.lblUserID.Text = "UserID"
        Me.lblUserID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblUserID.Visible = False
        '
        'lblUser
        '
        Me.lblUser.BackColor = System.Drawing.Color.Transparent
        Me.lblUser.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblUser.Location = New System.Drawing.Point(11, 127)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(192, 24)
        Me.lblUser.TabIndex = 82
        Me.lblUser.Text = "User"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblUser.Visible = False
        '
        'LicenseInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(556, 338)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.lblUserID)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtExpiry)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.linkAbout)
        Me.Controls.Add(Me.txtDaysLeft)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPurchase)
        Me.Controls.Add(Me.btnUnlock)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLevel)
        Me.Controls.Add(Me.lblTrial)
        Me.Controls.Add(Me.sytaZoHeader1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicenseInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SytaZo License Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents sytaZoHeader1 As SytaZo.SystemFramework.UserControls.SytaZoHeader
    Friend WithEvents linkAbout As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtExpiry As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents btnUnlock As System.Windows.Forms.Button
End Class
