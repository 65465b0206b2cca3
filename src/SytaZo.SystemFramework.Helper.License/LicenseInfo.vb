''' <summary>
''' Shows a read-only summary of the current license, read from the shared License object when the
''' form loads, and offers actions for trial users: the purchase page, the Unlock dialog or an
''' editions web page. Trial-only controls are hidden for every other level.
''' </summary>
Public Class LicenseInfo

    Private Sub exitbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub LicenseInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtLevel.Text = License.Level.ToString
        Me.txtExpiry.Text = License.ExpiryDate.ToLongDateString
        ' TrialDaysRemaing goes straight into Text through implicit conversion, and it stays
        ' visible only for trial licenses.
        Me.txtDaysLeft.Text = License.TrialDaysRemaing

        ' Only this one level reveals the user label pair, filled with the licensee name.
        If License.Level = License.Levels.SytaZoDocServices Then
            Me.lblUserID.Text = License.Name
            lblUser.Visible = True
            Me.lblUserID.Visible = True

        End If

        If License.Level <> License.Levels.Trial Then
            txtDaysLeft.Visible = False
            lblTrial.Visible = False
            btnUnlock.Visible = False
            btnPurchase.Visible = False
        End If
    End Sub

    Private Sub btnPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPurchase.Click
        ' Process.Start hands the address to the shell, which opens it in the default browser.
        System.Diagnostics.Process.Start(Product.URLBuyNow)
    End Sub


    Private Sub btnUnlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnlock.Click
        Dim unlockForm As New Unlock
        ' ShowDialog blocks until Unlock closes, and the fields set in Load are not refreshed
        ' here.
        unlockForm.ShowDialog()

    End Sub

    Private Sub linkAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkAbout.LinkClicked
        Dim myProcess As New System.Diagnostics.Process
        Dim myProcessInfo As New System.Diagnostics.ProcessStartInfo

        myProcessInfo.FileName = "http://www.welleza.com/SytaZo_editions.aspx"
        ' With the open verb, the shell launches this web address in the default browser.
        myProcessInfo.Verb = "open"

        System.Diagnostics.Process.Start(myProcessInfo)


    End Sub

    Private Sub lblUserID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUserID.Click

    End Sub

End Class
