Imports System.Globalization
Imports System.Reflection
Imports App.Licensing

''' <summary>
''' Startup must pick the window edition from the UI language.
''' </summary>
Public Class StartTests
    <Theory>
    <InlineData("en-US", "frmMainEN", "frmRegisterEN")>
    <InlineData("zh-CN", "frmMain", "frmRegister")>
    Public Sub StartOpensTheEditionOfTheUiLanguage(ByVal culture As String, ByVal window As String, ByVal dialog As String)
        Ui.Run(Sub()
                   Dim before As CultureInfo = CultureInfo.CurrentUICulture
                   ' The thread's UI culture is swapped for this case and restored at the end,
                   ' because Ui.Run sends every test to the same UI thread.
                   Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(culture)
                   ' MyApplication is created and its non-public OnCreateMainForm is called
                   ' through reflection, so MainForm holds the window chosen for the culture.
                   Dim app As Object = Activator.CreateInstance(Program.GetType("My.MyApplication"))
                   Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                   app.GetType().GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
                   Dim main As Form = app.GetType().GetProperty("MainForm", flags).GetValue(app)
                   Assert.Equal(window, main.GetType().Name)

                   main.Show()
                   Dim product As String = If(window = "frmMain", ProductNameChinese, ProductNameEnglish)
                   Dim version As String = FileVersionInfo.GetVersionInfo(Program.Location).FileVersion
                   Assert.NotEmpty(version)
                   ' The title is the edition's product name, a dash and the assembly's file
                   ' version.
                   Assert.Equal(product & " - " & version, main.Text)
                   Assert.NotNull(main.Icon)
                   Assert.NotNull(Part(main, "btnAddImage").Image)
                   Dim images As ImageList = Part(main, "ImageList1")
                   ' The image list holds "ok" and then "error", in that order, and the error
                   ' image is 16 by 16.
                   Assert.Equal({"ok", "error"}, images.Images.Keys.Cast(Of String)())
                   Assert.Equal(New Size(16, 16), images.Images("error").Size)

                   Using answerer As New Answerer(DialogResult.Cancel)
                       Part(main, "btnRegister").PerformClick()
                       ' Register opens the dialog of the same edition, and the Cancel answer
                       ' closes it.
                       Assert.Equal({dialog}, answerer.Windows)
                   End Using
                   main.Close()
                   Threading.Thread.CurrentThread.CurrentUICulture = before
               End Sub)
    End Sub
End Class

''' <summary>
''' Homepage and Help must each show one message that holds the edition's site address.
''' </summary>
Public Class WebPageTests
    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub HomepageAndHelpShowTheAddressWhenNoBrowserTakesIt(ByVal window As String)
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   ' frmMain uses ChineseWebsiteUrl and the English window uses WebsiteUrl.
                   Dim site As String = If(window = "App.Forms.frmMain", ChineseWebsiteUrl, WebsiteUrl)
                   Using answerer As New Answerer(DialogResult.OK)
                       Part(f, "btnHomepage").PerformClick()
                       Part(f, "btnHelp").PerformClick()
                       Assert.Equal(2, answerer.Messages.Count)
                       Assert.All(answerer.Messages, Sub(m) Assert.Contains(site, m))
                   End Using
                   f.Dispose()
               End Sub)
    End Sub
End Class
