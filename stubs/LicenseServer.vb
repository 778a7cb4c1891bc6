' Stand-in for the licence server at LicenseSettings.ServerBaseUrl, which can't be had here.
' It listens on 127.0.0.1 at the port it is given and always refuses: a check, a POST to
' /vl-imageresizer.php with action=1, is answered with an XML reply whose root holds
' <return>-1</return>. Any other request gets 404.
Imports System.IO
Imports System.Net
Imports System.Text

Public Class LicenseServer
    Implements IDisposable

    Private ReadOnly listener As New HttpListener()

    Public Sub New(ByVal port As Integer)
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(result)
        Catch ex As Exception
            ' The listener was closed.
            Exit Sub
        End Try
        listener.BeginGetContext(AddressOf Answer, Nothing)

        Dim form As String
        Using reader As New StreamReader(context.Request.InputStream)
            form = reader.ReadToEnd()
        End Using

        If context.Request.HttpMethod = "POST" AndAlso context.Request.Url.AbsolutePath.EndsWith("/vl-imageresizer.php") AndAlso ("&" & form & "&").Contains("&action=1&") Then
            Dim body As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><response><return>-1</return></response>")
            context.Response.ContentType = "text/xml"
            context.Response.OutputStream.Write(body, 0, body.Length)
        Else
            context.Response.StatusCode = 404
        End If
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
