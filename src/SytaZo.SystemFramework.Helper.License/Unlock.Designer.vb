Partial Class Unlock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Public WithEvents txtRegCode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPurchase As System.Windows.Forms.Button
    Friend WithEvents btnUnlock As System.Windows.Forms.Button
    Private WithEvents sytaZoHeader1 As SytaZo.SystemFramework.UserControls.SytaZoHeader
    Friend WithEvents linkAbout As System.Windows.Forms.LinkLabel
    Friend WithEvents linkExtend As System.Windows.Forms.LinkLabel
    Friend WithEvents lblError As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Unlock))
        Me.txtRegCode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblError = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPurchase = New System.Windows.Forms.Button
        Me.btnUnlock = New System.Windows.Forms.Button
        Me.sytaZoHeader1 = New SytaZo.SystemFramework.UserControls.SytaZoHeader
        Me.linkAbout = New System.Windows.Forms.LinkLabel
        Me.linkExtend = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'txtRegCode
        '
        Me.txtRegCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtRegCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRegCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRegCode.Location = New System.Drawing.Point(26, 135)
        Me.txtRegCode.Multiline = True
        Me.txtRegCode.Name = "txtRegCode"
        Me.txtRegCode.Size = New System.Drawing.Size(440, 53)
        Me.txtRegCode.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(23, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(443, 31)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Please enter the information you were provided with upon registration into the bo" & _
            "xes below. "
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(23, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(215, 24)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Unlock Code"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.Transparent
        Me.lblError.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblError.Location = New System.Drawing.Point(26, 226)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(440, 32)
        Me.lblError.TabIndex = 13
        Me.lblError.Text = "The code you have entered appears to be incorrect. Please ensure that all info" & _
            "rmation is as it appears on your registration information."
        Me.lblError.Visible = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnClose.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(381, 296)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 30)
        Me.btnClose.TabIndex = 50
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnPurchase
        '
        Me.btnPurchase.BackColor = System.Drawing.SystemColors.Control
        Me.btnPurchase.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnPurchase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnPurchase.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPurchase.Location = New System.Drawing.Point(228, 296)
        Me.btnPurchase.Name = "btnPurchase"
        Me.btnPurchase.Size = New System.Drawing.Size(147, 30)
        Me.btnPurchase.TabIndex = 49
        Me.btnPurchase.Text = "Purchase Unlock Key"
        Me.btnPurchase.UseVisualStyleBackColor = False
        '
        'btnUnlock
        '
        Me.btnUnlock.BackColor = System.Drawing.SystemColors.Control
        Me.btnUnlock.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnUnlock.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnUnlock.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUnlock.Location = New System.Drawing.Point(78, 296)
        Me.btnUnlock.Name = "btnUnlock"
        Me.btnUnlock.Size = New System.Drawing.Size(147, 30)
        Me.btnUnlock.TabIndex = 48
        Me.btnUnlock.Text = "Unlock Program"
        Me.btnUnlock.UseVisualStyleBackColor = False
        '
        'sytaZoHeader1
        '
        Me.sytaZoHeader1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sytaZoHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.sytaZoHeader1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sytaZoHeader1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.sytaZoHeader1.Location = New System.Drawing.Point(0, 0)
        Me.sytaZoHeader1.Name = "sytaZoHeader1"
        Me.sytaZoHeader1.Size = New System.Drawing.Size(492, 50)
        Me.sytaZoHeader1.TabIndex = 74
        '
        'linkAbout
        '
        Me.linkAbout.AutoSize = True
        Me.linkAbout.Location = New System.Drawing.Point(308, 114)
        Me.linkAbout.Name = "linkAbout"
        Me.linkAbout.Size = New System.Drawing.Size(158, 13)
        Me.linkAbout.TabIndex = 75
        Me.linkAbout.TabStop = True
        Me.linkAbout.Text = "About SytaZo Editions"
        '
        'linkExtend
        '
        Me.linkExtend.AutoSize = True
        Me.linkExtend.Location = New System.Drawing.Point(321, 276)
        Me.linkExtend.Name = "linkExtend"
        Me.linkExtend.Size = New System.Drawing.Size(145, 13)
        Me.linkExtend.TabIndex = 78
        Me.linkExtend.TabStop = True
        Me.linkExtend.Text = "Extend your Trial Period"
        Me.linkExtend.Visible = False
        '
        'Unlock
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(492, 338)
        Me.ControlBox = False
        Me.Controls.Add(Me.linkExtend)
        Me.Controls.Add(Me.linkAbout)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPurchase)
        Me.Controls.Add(Me.btnUnlock)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtRegCode)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.sytaZoHeader1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Unlock"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Unlock SytaZo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
