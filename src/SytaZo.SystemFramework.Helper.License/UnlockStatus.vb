' Shows a trial-licence status window and enforces the trial period. LoadLicense marks the shared
' License object as a trial, loads it, and uses DiffDate to count days since the stored install
' date. It stores the days remaining on License, draws them with FillBar, and disables the
' continue-unregistered button once the trial is blocked. It then advances LastRunDate and saves
' the licence back. The empty Load handler never calls LoadLicense, so callers must run it before
' showing the form; the buttons then close, open the purchase page, show the Unlock dialog, or
' continue unregistered.
Imports SytaZo.Encryption
Imports SytaZo.SystemFramework
Imports System.IO.IsolatedStorage
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

Public Class UnlockStatus

    ''' <summary>
    ''' Trial length in days. LoadLicense subtracts used days from it and passes it to FillBar as
    ''' TotalDays.
    ''' </summary>
    Public TrialPeriod As Integer = 45

    Public BuyNowURL As String = "http://product.example/content/BuyNow.aspx"

    Public RegSubKeyName As String = "Volatile"

    Private key As Encryption.Data = New Encryption.Data("KEY_PLACEHOLDER")


    Public Structure CurrentDate
        Public Day As String
        Public Month As String
        Public Year As String
    End Structure

    Public SilentStart As Boolean = False

    Public SupportMe As Boolean = True

    Public CreateKeys As Boolean = True
    Public EncryptKeys As Boolean = True

    ''' <summary>
    ''' Pixel geometry of the full progress bar. FillBar divides this width between the used and
    ''' remaining segments.
    ''' </summary>
    Public ProgressBarStartingX As Integer = 8
    Public ProgressBarStartingY As Integer = 171
    Public ProgressBarWidth As Integer = 624
    Public ProgressBarHeight As Integer = 32


    Public Sub LoadProgramUnreg(ByVal DaysUsed As String)
    End Sub

    Public Sub LoadProgramReg(ByVal UserName As String, ByVal SerialNumber As String)
    End Sub


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Splits the bar in proportion to days used. For example, with 9 of 45 days used, the used
    ''' width is 624/45*9 = 124.8 and the remaining width is 499.2. Implicit conversion rounds these
    ''' to 125 and 499, so the used segment is drawn at the right end, starting at X = 8 + 499.2 ≈
    ''' 507.
    ''' </summary>
    Public Sub FillBar(ByVal DaysUsed As Integer, ByVal TotalDays As Integer)
        If TotalDays < 0 Then
            MsgBox("An error has occurred!" & vbCr & vbCr & "The author has alloted you a trial period less than zero days, which is impossible. Please contact the author and tell him/her of this error.", MsgBoxStyle.OkOnly)
        End If

        ' When used days reach or pass the total, the used segment covers the whole bar and the
        ' remaining-days display is hidden. LoadLicense later reads that hidden state.
        If DaysUsed > TotalDays Then
            TrialText.Text = "Your trial has expired!"
            UsedTrialBar.Size = New Size(ProgressBarWidth, ProgressBarHeight)
            UsedTrialBar.Location = New Point(ProgressBarStartingX, ProgressBarStartingY)
            TrialPeriodDisplay.Visible = False
        ElseIf DaysUsed = TotalDays Then
            TrialText.Text = "Your trial has expired!"
            UsedTrialBar.Size = New Size(ProgressBarWidth, ProgressBarHeight)
            UsedTrialBar.Location = New Point(ProgressBarStartingX, ProgressBarStartingY)
            TrialPeriodDisplay.Visible = False
        Else
            Dim Percentage = DaysUsed / TotalDays
            TrialPeriodDisplay.Size = New Size(ProgressBarWidth - ProgressBarWidth / TotalDays * DaysUsed, ProgressBarHeight)
            TrialText.Text = "You have " & TotalDays - DaysUsed & " days remaining in your free trial period."
            UsedTrialBar.Size = New Size(ProgressBarWidth / TotalDays * DaysUsed, ProgressBarHeight)
            UsedTrialBar.Location = New Point(ProgressBarStartingX + (ProgressBarWidth - ProgressBarWidth / TotalDays * DaysUsed), ProgressBarStartingY)
        End If
    End Sub


    Public hash As Encryption.Hash = New Encryption.Hash(Encryption.Hash.Provider.SHA1_Managed)
    Public UsedTrialDays As String = ""


    ''' <summary>
    ''' Counts the days from the given date to now. The string parts are converted implicitly to
    ''' integers. Any parts that cannot form a valid date, such as empty strings, make the function
    ''' return 0, which counts as a full unused trial.
    ''' </summary>
    Public Function DiffDate(ByVal OrigDay As String, ByVal OrigMonth As String, ByVal OrigYear As String)
        Try
            Dim OriginDate As New Date(OrigYear, OrigMonth, OrigDay)
            Dim Diff = DateDiff(DateInterval.Day, OriginDate, Date.Now)

            Return Diff
        Catch

            Return 0
        End Try
    End Function

    Private Sub frmRegStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Passes licensing Values to the Licensing Class when Called
    ''' </summary>
    Public Sub LoadLicense()
        Try
            License.isTrial = True
            License.Level = License.Levels.Trial

            License.LoadLicense()

            If License.Level = License.Levels.Trial Then

                Dim OldDay As String = License.OldDay
                Dim OldMonth As String = License.OldMonth
                Dim OldYear As String = License.OldYear
                Dim DisplayRegistrationDay As String

                Dim RegistrationLevel As String = License.Level
                Dim Expiry As String = License.ExpiryDate


                ' The numeric result is stored as text here and converted back to a number on the
                ' next line. For example, 45 - 9 gives 36 days remaining.
                UsedTrialDays = DiffDate(OldDay, OldMonth, OldYear)

                License.TrialDaysRemaing = CInt(TrialPeriod - UsedTrialDays)
                FillBar(DiffDate(OldDay, OldMonth, OldYear), TrialPeriod)

                ' Past the trial length, remaining days are forced to 0 instead of going negative.
                ' The exact-length case already yields 0 from the subtraction.
                If DiffDate(OldDay, OldMonth, OldYear) > TrialPeriod Then
                    unregbutton.Enabled = False

                    License.TrialDaysRemaing = 0
                End If

                ' The date is built only when a month is stored, because New Date would throw on
                ' empty parts. An install date in the future blocks the trial.
                If OldMonth <> "" Then
                    DisplayRegistrationDay = OldMonth & "/" & OldDay & "/" & OldYear

                    Dim InstalledDate As New Date(OldYear, OldMonth, OldDay)
                    If Date.Now < InstalledDate Then
                        unregbutton.Enabled = False

                        License.TrialDaysRemaing = 0
                    End If
                End If


                ' A last-run date later than today means the clock has moved backwards, so the
                ' trial is blocked too. Because Or does not short-circuit, both conditions are
                ' always evaluated.
                If License.TrialDaysRemaing <= 0 Or License.LastRunDate > Now.Date Then
                    unregbutton.Enabled = False

                    ' FillBar hides TrialPeriodDisplay once used days reach or pass the trial
                    ' length. As a result, this prompt and the Unlock dialog appear only when the
                    ' trial is blocked for another reason while the display is still visible.
                    If TrialPeriodDisplay.Visible = True Then
                        MsgBox("Your trial period has expired. If you have a registration key please enter it now.", MsgBoxStyle.Critical, "Trial Expired")

                        Dim frmUnlock As Unlock = New Unlock()
                        frmUnlock.ShowDialog()
                    End If
                End If

                ' LastRunDate only ever moves forward, which keeps it a high-water mark for the
                ' rollback check above.
                If Now.Date > License.LastRunDate Then
                    License.LastRunDate = Now.Date
                End If

                ' Persists the updated remaining days and last-run date.
                License.SaveLicense(License.DecryptionKey)

            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    Public Sub SetCaption(ByVal caption As String)
        lblCaption.Text = caption
    End Sub

    Private Sub exitbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles exitbutton.Click
        Me.Close()
    End Sub

    Private Sub buybutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buybutton.Click
        System.Diagnostics.Process.Start(Product.URLBuyNow)
    End Sub

    Private Sub unlockbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles unlockbutton.Click
        Dim frmUnlock As Unlock = New Unlock()
        frmUnlock.ShowDialog()
    End Sub

    ''' <summary>
    ''' Hides the form rather than closing it, then passes the used-day text to LoadProgramUnreg.
    ''' That text stays empty until LoadLicense has run.
    ''' </summary>
    Private Sub unregbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles unregbutton.Click
        Me.Hide()
        LoadProgramUnreg(UsedTrialDays)
    End Sub

    Private Sub About_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only a right-button release opens the Unlock dialog.
        If e.Button = MouseButtons.Right Then
            Dim frmUnlock As Unlock = New Unlock()
            frmUnlock.ShowDialog()
        End If
    End Sub

    Private Sub linkAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkAbout.LinkClicked
        Dim Proc As New Process
        Dim StartInfo As New ProcessStartInfo

        StartInfo.FileName = "http://www.vendor.example/Articles/Product/Editions.aspx"
        ' The "open" verb lets the shell hand the address to the default browser.
        StartInfo.Verb = "open"
        Diagnostics.Process.Start(StartInfo)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkExtend.LinkClicked

        Dim Proc As New Process
        Dim StartInfo As New ProcessStartInfo

        StartInfo.FileName = "http://www.vendor.example/page10.aspx"
        StartInfo.Verb = "open"

        Diagnostics.Process.Start(StartInfo)
    End Sub

End Class
