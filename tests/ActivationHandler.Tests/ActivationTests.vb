''' <summary>
''' xUnit tests that share the ActivationManager singleton and change its state in place. The
''' constructor runs before each test and gives it a fresh random Soft_Type, so its registry trial
''' data starts new. It also resets the details and writes the registration file. The tests cover
''' the registry trial clock, the encrypted serial round trip, a request exchange with a local
''' ActivationServer, both activation forms, and hex encoding.
''' </summary>
Public Class ActivationTests
    Private ReadOnly Manager As ActivationManager = ActivationManager.Instance

    Public Sub New()
        ' The "N" format gives 32 hex digits with no hyphens, so each test gets its own registry
        ' subkey.
        Manager.Soft_Type = "Test " & Guid.NewGuid().ToString("N")
        Manager.Version_Number = "1.0.0"
        Manager.ActivationInfo = New ActivationDetails()
        Manager.SaveToFile()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' The search goes through nested controls and takes the first match. It throws when no
        ' control has the name.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub IsActivatedNew_GivesATrialOnANewMachineAndExpiresAfterThirtyDays()
        Assert.True(Manager.IsActivatedNew())
        Assert.True(Manager.Is30DaysTrial)
        ' On the day of install the count is 29, not 30.
        Assert.Equal(29, Manager.RemainingDays)

        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\MicrosoftTemplateViewer\" & Manager.Soft_Type, True)
            ' Data1 holds the install time as the Base64 of the ASCII text of a DateTime, and it
            ' must lie within one minute of now.
            Dim installed As String = Text.Encoding.ASCII.GetString(Convert.FromBase64String(key.GetValue("Data1").ToString()))
            Assert.InRange(DateTime.UtcNow - Convert.ToDateTime(installed), TimeSpan.Zero, TimeSpan.FromMinutes(1))
            ' Backdating the install by 31 days moves it past the thirty-day trial, so
            ' IsActivatedNew becomes false.
            key.SetValue("Data1", Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(DateTime.UtcNow.AddDays(-31).ToString())))
        End Using
        Assert.False(Manager.IsActivatedNew())
        Assert.False(Manager.Is30DaysTrial)
    End Sub

    <Fact>
    Public Sub IsActivatedNew_ThrowsWithoutSoftTypeOrVersion()
        Manager.Version_Number = String.Empty
        ' Assert.Throws needs the exact type, so IsActivatedNew must throw a plain Exception when
        ' the version is empty.
        Assert.Throws(Of Exception)(Function() Manager.IsActivatedNew())
    End Sub

    <Fact>
    Public Sub SavedSerial_IsReadBackButRefusedWhenNotTheHash()
        Manager.ActivationInfo.FullName = "Ann Example"
        ' The key field holds ciphertext, so the file shows no plain serial while LoadFromFile
        ' decrypts it back. Because the text is not the expected hash, both activation checks fail
        ' and only the trial applies.
        Manager.ActivationInfo.key = Util.EncryptData("NOT-A-SERIAL", "YOUR_ENCRYPTION_KEY")
        Manager.SaveToFile()

        Dim saved As String = File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(ActivationManager).Assembly.Location), Constants.REGISTRATION_INFO_FILE))
        Assert.Contains("Ann Example", saved)
        Assert.DoesNotContain("NOT-A-SERIAL", saved)
        Assert.Equal("NOT-A-SERIAL", Manager.LoadFromFile())
        Assert.False(Manager.IsActivated())
        Assert.False(Manager.IsActivatedVersion())
        Assert.True(Manager.IsActivatedNew())
        Assert.True(Manager.Is30DaysTrial)
    End Sub

    <Fact>
    Public Sub RequestGenerator_IsAuthenticatedByTheServerAndToldPaymentIsMissing()
        ' The listener on a fixed local port is stopped when the Using block ends.
        Using server As Net.HttpListener = ActivationServer.Start(18641)
            Dim generator As New RequestGenerator() With {.ServerURL = "http://127.0.0.1:18641/AKPS/getserialkey.aspx"}
            ' EncryptUtil is given the public key file before any request is sent.
            EncryptUtil.Initialize(Path.Combine(Path.GetDirectoryName(GetType(ActivationManager).Assembly.Location), Constants.PUBLIC_KEY_FILE))
            Manager.ActivationInfo.TransactionID = "T-1"
            ' The order is authenticate, then ask for the serial. Transaction "T-1" gets
            ' INVALID_PAYMENT.
            Assert.True(generator.SendAuthenticateRequest())
            Assert.Equal(Constants.RESPONSE_INVALID_PAYMENT, generator.SendGetSerialRequest())
        End Using
    End Sub

    <Fact>
    Public Sub FrmActivation_ShowsSavedDetails_AndRequestSerialWithNoServerShowsNothingButLogs()
        Manager.ActivationInfo.FullName = "Ann Example"
        Manager.SaveToFile()
        Dim form As New frmActivation()
        form.Show()
        Assert.Equal("Ann Example", Find(Of TextBox)(form, "txtboxFullName").Text)
        Assert.Equal(Util.GetMacAddress(), Find(Of TextBox)(form, "txtboxMachineID").Text)

        Dim console As New StringWriter()
        Dim original As TextWriter = System.Console.Out
        ' Console output is captured so the log line of the failed request can be checked, then
        ' the original writer is put back.
        System.Console.SetOut(console)
        ' Nothing listens on port 1 of the loopback address, so the POST fails, the form shows
        ' nothing, and ProcessHTTPPostRequest is logged.
        Find(Of TextBox)(form, "txtServerIP").Text = "127.0.0.1:1"
        Find(Of Button)(form, "btnGetSerialKey").PerformClick()
        System.Console.SetOut(original)
        form.Hide()
        Assert.Contains("ProcessHTTPPostRequest", console.ToString())
    End Sub

    <Fact>
    Public Sub Activate_IsEnabledOnceASerialIsTyped_InBothForms()
        ' Both forms use the same control names, so a single loop checks them both.
        For Each form As Form In New Form() {New frmActivation(), New frmActivationOffline()}
            form.Show()
            Dim activate As Button = Find(Of Button)(form, "btnActivte")
            Assert.False(activate.Enabled)
            Find(Of TextBox)(form, "txtboxSerial").Text = "ABC"
            Assert.True(activate.Enabled)
            form.Hide()
        Next
    End Sub

    <Fact>
    Public Sub HexEncoding_RoundTripsBytes()
        ' The bytes cover zero padding and the edges. For example, 0 gives "00", 15 gives "0F", 16
        ' gives "10", 171 gives "AB" and 255 gives "FF".
        Dim data As Byte() = {0, 1, 15, 16, 171, 255}
        Assert.Equal("00010F10ABFF", HttpDataTransfer.ToHexEncodedString(data))
        Assert.Equal(data, HttpDataTransfer.FromHexEncodedString("00010F10ABFF"))
    End Sub
End Class
