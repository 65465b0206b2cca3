' A Windows Forms dialog where the user enters a registration code to unlock the product, or opens
' purchase and information pages. The unlock button passes the text box contents to AuthSerial,
' which loads a license from that code and then saves it. Purchase and link handlers each start
' the shell's default handler for a web address.
Option Strict On
Option Explicit On

Imports System.Diagnostics

Imports SytaZo.Encryption

Imports SytaZo.SystemFramework.CustomEncryptionService
Imports SytaZo.SystemFramework.UserControls

Partial Public Class Unlock

    Public hash As New Hash(Hash.Provider.SHA256)

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub exitbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim us As New UnlockStatus
        ' Hiding, rather than closing, keeps the form undisposed so the same instance can be shown
        ' again.
        Me.Hide()
    End Sub

    Public Sub AuthSerial(ByVal RegCode As String)

        License.LoadLicense(RegCode)
        ' Must follow LoadLicense, since the save uses the DecryptionKey that loading sets up.
        License.SaveLicense(License.DecryptionKey)

    End Sub

    Private Sub unlockbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnlock.Click
        AuthSerial(Me.txtRegCode.Text)
    End Sub

    Private Sub buybutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPurchase.Click
        BuyNow()
    End Sub

    Public Sub BuyNow()
        Dim proc As New Process
        Dim procInfo As New ProcessStartInfo
        procInfo.FileName = Product.URLBuyNow
        ' The "open" verb lets the shell pick the registered browser for the address.
        procInfo.Verb = "open"
        Process.Start(procInfo)
    End Sub

    Private Sub linkAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkAbout.LinkClicked
        Dim proc As New Process
        Dim procInfo As New ProcessStartInfo
        procInfo.FileName = "http://www.vendor.example/Articles/SytaZo/Editions.aspx"
        procInfo.Verb = "open"
        Process.Start(procInfo)
    End Sub

    Private Sub linkExtend_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkExtend.LinkClicked
        Dim proc As New Process
        Dim procInfo As New ProcessStartInfo
        procInfo.FileName = "http://www.vendor.example/page10.aspx"
        procInfo.Verb = "open"
        Process.Start(procInfo)
    End Sub
End Class
