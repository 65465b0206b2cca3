Imports SytaZo.SystemFramework.Helper.License

''' <summary>
''' Trial check, licence dialog and unlock. Each test writes the trial dates it needs into the saved
''' licence and puts the saved licence back afterwards.
''' </summary>
Public Class LicenseTests
    Implements IDisposable

    ''' <summary>
    ''' Dispose writes these back, so tests can overwrite the stored licence freely.
    ''' </summary>
    Private ReadOnly savedLevel As License.Levels, savedDay, savedMonth, savedYear As String, savedLastRun, savedExpiry As Date

    Public Sub New()
        ' Loading first makes the saved values those stored on disk, not whatever an earlier test
        ' left in memory.
        License.LoadLicense()
        savedLevel = License.Level : savedLastRun = License.LastRunDate : savedExpiry = License.ExpiryDate
        savedDay = License.OldDay : savedMonth = License.OldMonth : savedYear = License.OldYear
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        License.Level = savedLevel : License.LastRunDate = savedLastRun : License.ExpiryDate = savedExpiry
        License.OldDay = savedDay : License.OldMonth = savedMonth : License.OldYear = savedYear
        License.SaveLicense(License.DecryptionKey)
    End Sub

    ''' <summary>
    ''' Saves a trial that began daysAgo days ago and last ran lastRun days from today, then runs the
    ''' trial check as the program does at start.
    ''' </summary>
    Private Function CheckTrial(ByVal daysAgo As Integer, ByVal lastRun As Integer) As UnlockStatus
        ' A negative daysAgo puts the first day in the future, and a positive lastRun puts the
        ' last run after today. The tests use both cases.
        Dim first As Date = Today.AddDays(-daysAgo)
        License.Level = License.Levels.Trial
        License.OldDay = first.Day.ToString() : License.OldMonth = first.Month.ToString() : License.OldYear = first.Year.ToString()
        License.LastRunDate = Today.AddDays(lastRun)
        License.SaveLicense(License.DecryptionKey)
        Dim status As New UnlockStatus()
        ' LoadLicense on the dialog runs the start-up trial check against the licence just saved.
        status.LoadLicense()
        Return status
    End Function

    <Fact>
    Public Sub ATrialBegunFifteenDaysAgoLeavesThirtyDays()
        Dim status As UnlockStatus = CheckTrial(15, -1)

        ' The trial is 45 days long: 15 days used leave 45 - 15 = 30, and 45 days used leave 0.
        Assert.Equal(30, License.TrialDaysRemaing)
        Assert.Equal("You have 30 days remaining in your free trial period.", status.Controls("TrialText").Text)
        ' The full bar is 624 wide and ends at x 632. Fifteen of 45 days used is 624 × 15 / 45 =
        ' 208 wide, starting at 632 - 208 = 424.
        Assert.Equal(New Rectangle(424, 171, 208, 32), status.Controls("UsedTrialBar").Bounds)
        ' The remaining 30 of 45 days is 624 × 30 / 45 = 416.
        Assert.Equal(416, status.Controls("TrialPeriodDisplay").Width)
        Assert.True(status.Controls("unregbutton").Enabled)
        ' Reloading shows the check saved today as the last run date.
        License.LoadLicense()
        Assert.Equal(Today, License.LastRunDate)
        ' 31 February does not exist, and DiffDate gives 0 for it.
        Assert.Equal(0, status.DiffDate("31", "2", "2020"))
    End Sub

    <Fact>
    Public Sub FortyFiveDaysUsedIsExpired()
        Dim status As UnlockStatus = CheckTrial(45, -1)

        Assert.Equal(0, License.TrialDaysRemaing)
        Assert.Equal("Your trial has expired!", status.Controls("TrialText").Text)
        ' When expired, the used bar fills all 624 from x 8.
        Assert.Equal(New Rectangle(8, 171, 624, 32), status.Controls("UsedTrialBar").Bounds)
        Assert.False(status.Controls("unregbutton").Enabled)
    End Sub

    <Fact>
    Public Sub AFirstDayInTheFutureOrALastRunAfterTodayBlocksContinue()
        ' A first day three days ahead disables continuing and leaves no trial days.
        Assert.False(CheckTrial(-3, -1).Controls("unregbutton").Enabled)
        Assert.Equal(0, License.TrialDaysRemaing)

        Dim status As UnlockStatus = CheckTrial(5, 2)
        Assert.False(status.Controls("unregbutton").Enabled)
        License.LoadLicense()
        ' A last run two days ahead is kept as saved and is not replaced by today.
        Assert.Equal(Today.AddDays(2), License.LastRunDate)
    End Sub

    <Fact>
    Public Sub TheDialogShowsTheLicenceAndHidesTheTrialForOtherLevels()
        ' LicenseInfo takes these in-memory values when shown, so nothing needs saving first.
        License.Level = License.Levels.Trial
        License.ExpiryDate = New Date(2027, 1, 30)
        License.TrialDaysRemaing = 12
        Using info As New LicenseInfo()
            info.Show()
            Assert.Equal("Trial", info.Controls("txtLevel").Text)
            ' ToLongDateString follows the current culture, so the expected text is built the same
            ' way.
            Assert.Equal(New Date(2027, 1, 30).ToLongDateString(), info.Controls("txtExpiry").Text)
            Assert.Equal("12", info.Controls("txtDaysLeft").Text)
            Assert.True(info.Controls("btnUnlock").Visible)
            Assert.False(info.Controls("lblUserID").Visible)
        End Using

        ' For a level other than Trial, the user name shows and the trial fields and buttons are
        ' hidden.
        License.Level = License.Levels.SytaZoDocServices
        License.Name = "ann"
        Using info As New LicenseInfo()
            info.Show()
            Assert.Equal("SytaZoDocServices", info.Controls("txtLevel").Text)
            Assert.Equal("ann", info.Controls("lblUserID").Text)
            Assert.True(info.Controls("lblUserID").Visible)
            Assert.False(info.Controls("txtDaysLeft").Visible)
            Assert.False(info.Controls("btnUnlock").Visible)
            Assert.False(info.Controls("btnPurchase").Visible)
        End Using
        ' Dispose does not restore Name, so it is cleared here.
        License.Name = ""
    End Sub

    <Fact>
    Public Sub AnInventedCodeLeavesTheSavedTrial()
        CheckTrial(30, -1)
        ' What a new program run holds before any LoadLicense.
        License.Level = License.Levels.Trial : License.ExpiryDate = Nothing : License.LastRunDate = Nothing
        License.OldDay = "" : License.OldMonth = "" : License.OldYear = ""
        Dim unlock As New Unlock()
        ' The unlock call shows exactly one box, answered with the default Cancel.
        Dim seen As List(Of String) = Dialogs.Answer(Sub() unlock.AuthSerial("SYTZ-1234-ABCD-9876"))

        Assert.Equal(1, seen.Count)
        Assert.Equal(License.Levels.Trial, License.Level)
        Dim status As New UnlockStatus()
        status.LoadLicense()
        Assert.Equal(License.Levels.Trial, License.Level)
        ' The saved trial still reads 30 days used and 45 - 30 = 15 left, so the rejected code did
        ' not overwrite it.
        Assert.Equal("30", status.UsedTrialDays)
        Assert.Equal(15, License.TrialDaysRemaing)
    End Sub

End Class
