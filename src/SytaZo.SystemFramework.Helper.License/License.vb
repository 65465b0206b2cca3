Imports System.Globalization
Imports System.IO.IsolatedStorage
Imports SytaZo.Encryption
Imports SytaZo.SystemFramework

''' <summary>
''' The licence the program runs under. It is kept encrypted with DecryptionKey in the user's
''' isolated storage; an unlock code is licence data encrypted the same way.
''' </summary>
Public NotInheritable Class License

    Public Enum Levels
        Trial
        SytaZoDocServices
    End Enum

    Public Shared Level As Levels = Levels.Trial
    Public Shared isTrial As Boolean = True
    Public Shared Name As String = ""
    Public Shared LibraryID As String = ""
    Public Shared ExpiryDate As Date
    Public Shared TrialDaysRemaing As Integer

    ''' <summary>
    ''' The day the trial began.
    ''' </summary>
    Public Shared OldDay As String = ""
    Public Shared OldMonth As String = ""
    Public Shared OldYear As String = ""
    Public Shared LastRunDate As Date

    Public Shared DecryptionKey As String = "SytaZo.License"

    ''' <summary>
    ''' The trial's length, for the expiry date of a first run.
    ''' </summary>
    Private Const TrialDays As Integer = 45
    Private Const LicenseFile As String = "SytaZo.lic"

    ''' <summary>
    ''' The licensed user's name as the web services receive it.
    ''' </summary>
    Public Shared ReadOnly Property EncryptedUser() As String
        Get
            Return Encrypt.Encrypt64(Name, Keys.KeySytaZoWebServices)
        End Get
    End Property

    ''' <summary>
    ''' Only the document services level works against the online services.
    ''' </summary>
    Public Shared ReadOnly Property isOnline() As Boolean
        Get
            Return Level = Levels.SytaZoDocServices
        End Get
    End Property

    Public Shared ReadOnly Property isOnlineAdmin() As Boolean
        Get
            Return isOnline
        End Get
    End Property

    ''' <summary>
    ''' Reads the saved licence. The first run saves a trial that begins today.
    ''' </summary>
    Public Shared Sub LoadLicense()
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForAssembly()
            If store.FileExists(LicenseFile) Then
                Using stream As New IsolatedStorageFileStream(LicenseFile, IO.FileMode.Open, store)
                    Dim data(CInt(stream.Length) - 1) As Byte
                    stream.Read(data, 0, data.Length)
                    Dim values As Dictionary(Of String, String) = Apply(Text.Encoding.UTF8.GetString(Decrypt.Decrypt(data, DecryptionKey)))
                    OldDay = Value(values, "OldDay")
                    OldMonth = Value(values, "OldMonth")
                    OldYear = Value(values, "OldYear")
                    Date.TryParseExact(Value(values, "LastRunDate"), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, LastRunDate)
                End Using
                ' A licence past its expiry date falls back to the trial.
                If Level <> Levels.Trial And ExpiryDate < Today Then Level = Levels.Trial
            Else
                Level = Levels.Trial
                OldDay = Today.Day.ToString()
                OldMonth = Today.Month.ToString()
                OldYear = Today.Year.ToString()
                ExpiryDate = Today.AddDays(TrialDays)
                LastRunDate = Today
                SaveLicense(DecryptionKey)
            End If
        End Using
        isTrial = (Level = Levels.Trial)
    End Sub

    ''' <summary>
    ''' Takes an unlock code: Base64 licence data encrypted with DecryptionKey. Any other code is
    ''' reported and leaves the licence as it was saved, which is read first.
    ''' </summary>
    Public Shared Sub LoadLicense(ByVal code As String)
        LoadLicense()
        Try
            Apply(Decrypt.DecryptBase64(code.Trim(), DecryptionKey))
            isTrial = (Level = Levels.Trial)
        Catch ex As Exception
            ExceptionHandler.HandleException(New Exception("The unlock code is not valid."), False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the licence, encrypted with key, to the user's isolated storage.
    ''' </summary>
    Public Shared Sub SaveLicense(ByVal key As String)
        Dim data As String = "Level=" & Level.ToString() & vbLf & "Name=" & Name & vbLf & "LibraryID=" & LibraryID & vbLf &
            "ExpiryDate=" & ExpiryDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & vbLf &
            "OldDay=" & OldDay & vbLf & "OldMonth=" & OldMonth & vbLf & "OldYear=" & OldYear & vbLf &
            "LastRunDate=" & LastRunDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim bytes As Byte() = Encrypt.Encrypt(Text.Encoding.UTF8.GetBytes(data), key)
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForAssembly()
            Using stream As New IsolatedStorageFileStream(LicenseFile, IO.FileMode.Create, store)
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sets level, expiry, user and library from licence data, "Name=Value" lines, and returns the
    ''' values. Data without a known level or a valid expiry date throws and changes nothing.
    ''' </summary>
    Private Shared Function Apply(ByVal text As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        For Each line As String In text.Split(ChrW(10))
            Dim i As Integer = line.IndexOf("="c)
            If i > 0 Then values(line.Substring(0, i)) = line.Substring(i + 1)
        Next
        Dim newLevel As Levels = CType([Enum].Parse(GetType(Levels), values("Level")), Levels)
        Dim newExpiry As Date = Date.ParseExact(values("ExpiryDate"), "yyyy-MM-dd", CultureInfo.InvariantCulture)
        Level = newLevel
        ExpiryDate = newExpiry
        Name = Value(values, "Name")
        LibraryID = Value(values, "LibraryID")
        Return values
    End Function

    Private Shared Function Value(ByVal values As Dictionary(Of String, String), ByVal key As String) As String
        If values.ContainsKey(key) Then Return values(key)
        Return ""
    End Function

End Class
