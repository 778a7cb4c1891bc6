Imports System.IO
Imports System.Net
Imports App.Licensing
Namespace App.Forms
Friend Class frmRegisterEN
    Inherits System.Windows.Forms.Form

    Private Sub frmRegisterEN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The license check must come first so the view built after it shows any revocation from
        ' the server.
        CheckLicense()
        SetRegisteredStatus(IsRegistered)
    End Sub

    Private Sub frmRegisterEN_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Only the unregistered view shows the key box, so focus is set just in that case.
        If txtLicenseKey.Visible Then txtLicenseKey.Focus()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' An empty key never reaches ActivateLicense; the user is warned and sent back to the box.
        If txtLicenseKey.Text.Length = 0 Then
            MsgBox("Please enter your license key." & Space(10), MsgBoxStyle.Exclamation, "信息")
            txtLicenseKey.Focus()
        ElseIf Not ActivateLicense(txtLicenseKey.Text) Then
            txtLicenseKey.Focus()
        Else
            ' The view is refreshed from IsRegistered rather than taken from the activation
            ' result.
            SetRegisteredStatus(IsRegistered)
        End If
    End Sub
    Private Sub cmdGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGet.Click
        System.Diagnostics.Process.Start(WebsiteUrl & "/purchase.html")
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Flips the form between a read-only licensed view and a key-entry view, with each branch
    ''' setting the same controls oppositely.
    ''' </summary>
    Private Sub SetRegisteredStatus(ByVal bRegistered As Boolean)
        If bRegistered Then
            Me.Label1.Text = "本产品已获授权。"
            ' The key must be at least 20 characters long: a 20-character key shows characters
            ' 1-4, twelve asterisks and 17-20; anything shorter makes Substring throw.
            Me.Label2.Text = "许可密钥: " & LicenseKey.Substring(0, 4) & New String("*"c, 12) & LicenseKey.Substring(16, 4)
            Me.Label2.Visible = True
            Me.txtLicenseKey.Visible = False
            Me.cmdOK.Enabled = False
            Me.cmdCancel.Text = "关闭"
        Else
            Me.Label1.Text = "请从电子邮件中复制许可证密钥并将其粘贴到下面的字段中："
            Me.txtLicenseKey.Text = ""
            Me.txtLicenseKey.Visible = True
            Me.Label2.Visible = False
            Me.cmdOK.Enabled = True
            Me.cmdCancel.Text = "取消"
        End If
    End Sub

    ''' <summary>
    ''' Checks the stored key locally, then, when it passes and no online check has been made, asks
    ''' the server to confirm it.
    ''' </summary>
    Private Sub CheckLicense()
        IsRegistered = ValidateLicense(LicenseKey)
        If IsRegistered AndAlso Not IsOnlineCheckDone Then
            ' Every network, parse or cast failure is swallowed, so the local result stands.
            Try
                ' The flag is set before any network work, so a failed request is not repeated on
                ' later loads.
                IsOnlineCheckDone = True

                Dim reqparm As String = "guid=" & MachineGuid & "&licensekey=" & LicenseKey & "&action=1"
                ' Encoding as ASCII yields the byte count that ContentLength must match.
                Dim ReqEncoded() As Byte = System.Text.Encoding.ASCII.GetBytes(reqparm)

                Dim objhttp As HttpWebRequest = DirectCast(WebRequest.Create(ServerBaseUrl & "/vl-imageresizer.php"), HttpWebRequest)
                objhttp.Method = "POST"
                objhttp.ContentType = "application/x-www-form-urlencoded"
                objhttp.ContentLength = ReqEncoded.Length
                Using requestStream As Stream = objhttp.GetRequestStream()
                    requestStream.Write(ReqEncoded, 0, ReqEncoded.Length)
                End Using

                Dim responseData As [String] = ""
                Using response As HttpWebResponse = DirectCast(objhttp.GetResponse(), HttpWebResponse)
                    Using reader As New StreamReader(response.GetResponseStream())
                        responseData = reader.ReadToEnd()
                    End Using
                End Using

                Dim xm As New Xml.XmlDocument
                xm.LoadXml(responseData)
                Dim root As System.Xml.XmlElement = xm.DocumentElement
                ' Only a root child named return is checked; when it is missing nothing changes.
                Dim thecode As Xml.XmlElement = DirectCast(root.SelectSingleNode("return"), Xml.XmlElement)
                If Not thecode Is Nothing Then
                    ' A return of -1 clears the key both in memory and in saved settings, so later
                    ' loads begin with an empty key.
                    If thecode.InnerText = "-1" Then
                        IsRegistered = False
                        LicenseKey = ""
                        SaveSetting(SettingsAppName, "Settings", "LicenseKey", LicenseKey)
                    End If
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub


End Class
End Namespace
