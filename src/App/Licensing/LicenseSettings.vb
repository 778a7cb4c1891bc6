Namespace App.Licensing
Module LicenseSettings
    Public SettingsAppName As String = "ImageResizer"
    Public ProductNameEnglish As String = "Selsaren Image Resizer"
    Public ProductNameChinese As String = "百奇图片缩小工具"
    Public WebsiteUrl As String = "http://www.alvovia.example"
    Public ChineseWebsiteUrl As String = "http://www.alvovia.example/cn"
    Public ServerBaseUrl As String = "http://www.alvovia.example/"
    Public MachineGuid As String = ""
    Public LicenseKey As String = ""
    Public IsRegistered As Boolean = False
    Public IsOnlineCheckDone As Boolean = False

    ''' <summary>
    ''' A key is 20 characters: the last 4 are check characters, the hexadecimal of a weighted
    ''' sum of the first 16, so a mistyped key fails.
    ''' </summary>
    Public Function ValidateLicense(ByVal key As String) As Boolean
        If key Is Nothing OrElse key.Length <> 20 Then Return False
        Dim sum As Integer = 0
        For i As Integer = 0 To 15
            sum = (sum * 31 + AscW(key(i))) Mod 65536
        Next
        Return String.Equals(key.Substring(16, 4), sum.ToString("X4"), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Registers and saves a valid key. An invalid key gets a message in the edition's language
    ''' and leaves the registration as it was.
    ''' </summary>
    Public Function ActivateLicense(ByVal key As String) As Boolean
        If Not ValidateLicense(key) Then
            If Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "zh" Then
                MsgBox("注册码无效！" & Space(10), MsgBoxStyle.Exclamation, "提示")
            Else
                MsgBox("The license key is not valid." & Space(10), MsgBoxStyle.Exclamation, "信息")
            End If
            Return False
        End If
        LicenseKey = key
        IsRegistered = True
        SaveSetting(SettingsAppName, "Settings", "LicenseKey", key)
        Return True
    End Function
End Module
End Namespace
