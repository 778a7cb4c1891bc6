Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports App.Licensing

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's window code as the program does: on one STA thread with the Windows Forms
''' synchronization context, so the background worker reports back to that thread. Mono's
''' context posts to the first thread that made one, so every test uses that same thread.
''' </summary>
Module Ui
    Public ReadOnly Program As Assembly = GetType(LicenseSettings).Assembly
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly UiThread As New Thread(Sub()
                                                SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                                For Each body As Action In Work.GetConsumingEnumerable()
                                                    body()
                                                Next
                                            End Sub)

    Public Sub Run(ByVal body As Action)
        SyncLock Work
            If UiThread.ThreadState = ThreadState.Unstarted Then
                UiThread.IsBackground = True
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Creates and shows a window of the program by its full name.</summary>
    Public Function Open(ByVal typeName As String) As Form
        Dim f As Form = Activator.CreateInstance(Program.GetType(typeName))
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A designer control or component of a window, by its name.</summary>
    Public Function Part(ByVal f As Form, ByVal name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f)
    End Function

    Public Function Field(ByVal f As Form, ByVal name As String) As Object
        Return f.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
    End Function

    Public Function Invoke(ByVal f As Form, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return f.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, args)
    End Function

    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until condition()
            Assert.True(Now < deadline, "timed out")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "resizer-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Writes an image; a noisy one compresses badly, so its file is large.</summary>
    Public Function MakeImage(ByVal file As String, ByVal width As Integer, ByVal height As Integer, ByVal format As Imaging.ImageFormat, Optional ByVal noisy As Boolean = False) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim random As New Random(width * 7 + height)
        Using bmp As New Bitmap(width, height)
            For y As Integer = 0 To height - 1
                For x As Integer = 0 To width - 1
                    If noisy Then
                        bmp.SetPixel(x, y, Color.FromArgb(random.Next(256), random.Next(256), random.Next(256)))
                    Else
                        bmp.SetPixel(x, y, Color.FromArgb(x Mod 256, y Mod 256, 128))
                    End If
                Next
            Next
            bmp.Save(file, format)
        End Using
        Return file
    End Function
End Module

''' <summary>
''' Answers every modal window the code under test opens (message boxes and dialogs) with the
''' given result, picks Folder in a folder dialog, and records what was shown.
''' </summary>
Class Answerer
    Implements IDisposable

    Public Answer As DialogResult
    Public Folder As String
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Windows As New List(Of String)
    Private WithEvents Ticker As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New(ByVal answer As DialogResult)
        Me.Answer = answer
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Modal AndAlso f.Visible AndAlso f.DialogResult = DialogResult.None Then
                Windows.Add(f.GetType().Name)
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                If text IsNot Nothing Then Messages.Add(text.GetValue(f))
                For Each c As Control In f.Controls
                    Dim owner As FieldInfo = c.GetType().GetField("parentDialog", BindingFlags.Instance Or BindingFlags.NonPublic)
                    If owner IsNot Nothing Then CType(owner.GetValue(c), FolderBrowserDialog).SelectedPath = Folder
                Next
                f.DialogResult = Answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class
