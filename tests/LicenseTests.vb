Imports System.Net
Imports System.Net.Sockets
Imports App.Licensing

''' <summary>
''' Covers ValidateLicense, both editions of the register dialog, and an online check answered by
''' LicenseServer, which refuses every check with -1; the two window tests leave the saved
''' LicenseKey setting empty.
''' </summary>
Public Class LicenseTests
    <Theory>
    <InlineData(Nothing)>
    <InlineData("ABCD")>
    <InlineData("ABCDEFGHIJKLMNOP0000")>
    Public Sub ValidateLicenseRejectsEmptyShortAndMistypedKeys(ByVal key As String)
        ' A null key, a four-character key and a twenty-character key must each be refused.
        Assert.False(ValidateLicense(key))
    End Sub

    <Theory>
    <InlineData("App.Forms.frmRegisterEN")>
    <InlineData("App.Forms.frmRegister")>
    Public Sub RegisterDialogRefusesEmptyAndInvalidKeys(ByVal dialog As String)
        Ui.Run(Sub()
                   ' The stored setting is given a value first, so the end can show that a refused
                   ' key never overwrites it.
                   SaveSetting(SettingsAppName, "Settings", "LicenseKey", "saved before")
                   LicenseKey = ""
                   Dim f As Form = Open(dialog)
                   Assert.True(Part(f, "txtLicenseKey").Visible)
                   Assert.False(Part(f, "Label2").Visible)

                   Using answerer As New Answerer(DialogResult.OK)
                       ' The first click sends an empty box and the second a twenty-character key;
                       ' the two refusals must show two different message texts.
                       Part(f, "cmdOK").PerformClick()
                       Part(f, "txtLicenseKey").Text = "ABCDEFGHIJKLMNOP0000"
                       Part(f, "cmdOK").PerformClick()
                       Assert.Equal(2, answerer.Messages.Distinct().Count)
                   End Using
                   ' Neither refusal registers anything: the key in memory stays empty and the
                   ' saved value is left as it was.
                   Assert.False(IsRegistered)
                   Assert.Equal("", LicenseKey)
                   Assert.Equal("saved before", GetSetting(SettingsAppName, "Settings", "LicenseKey"))

                   Part(f, "cmdCancel").PerformClick()
                   Assert.True(f.IsDisposed)
                   SaveSetting(SettingsAppName, "Settings", "LicenseKey", "")
               End Sub)
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub OnlineCheckFromBrowseRevokesARefusedRegistration(ByVal window As String)
        ' Binding to port 0 lets the system pick a free loopback port, and the probe is stopped at
        ' once so LicenseServer can listen on it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Using server As New LicenseServer(port)
            Ui.Run(Sub()
                       Dim f As Form = Open(window)
                       ServerBaseUrl = "http://127.0.0.1:" & port
                       LicenseKey = "registration set by this test"
                       SaveSetting(SettingsAppName, "Settings", "LicenseKey", LicenseKey)
                       ' The program is marked as registered with no online check done yet, so the
                       ' Browse click can run one.
                       IsRegistered = True
                       IsOnlineCheckDone = False

                       Using answerer As New Answerer(DialogResult.Cancel)
                           Part(f, "btnBrowser").PerformClick()
                       End Using
                       ' WaitFor polls for up to ten seconds while pumping window messages; the -1
                       ' reply must clear the registration, the key in memory and the saved
                       ' setting.
                       WaitFor(Function() Not IsRegistered, 10)
                       Assert.Equal("", LicenseKey)
                       Assert.Equal("", GetSetting(SettingsAppName, "Settings", "LicenseKey"))
                       f.Dispose()
                   End Sub)
        End Using
    End Sub
End Class
