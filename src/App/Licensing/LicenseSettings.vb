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
End Module
End Namespace
