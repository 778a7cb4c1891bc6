Imports System.IO
Imports System.Drawing.Imaging

''' <summary>The limits, the resize run through Start and the worker, and closing.</summary>
Public Class RunTests
    Private Shared ReadOnly Windows As String() = {"App.Forms.frmMainEN", "App.Forms.frmMain"}

    ''' <summary>Lists the files through the window's own row builder, each under root.</summary>
    Private Shared Function List(ByVal f As Form, ByVal root As String, ByVal ParamArray files As String()) As DataGridView
        For Each file As String In files
            ' frmMain's builder is addRow and any other window uses AddImageIntoList; the root is
            ' passed on unchanged, so each row keeps its base folder.
            Invoke(f, If(TypeOf f Is App.Forms.frmMain, "addRow", "AddImageIntoList"), file, root)
        Next
        Return Part(f, "dvImages")
    End Function

    ''' <summary>A new folder of count copies of one square image.</summary>
    Private Shared Function Copies(ByVal count As Integer, ByVal side As Integer) As String
        ' Only the first image is drawn; the rest are file copies, which is quicker than setting
        ' every pixel again. For a count of 1 the loop does nothing.
        Dim folder As String = NewFolder()
        Dim first As String = MakeImage(Path.Combine(folder, "0.png"), side, side, ImageFormat.Png)
        For i As Integer = 1 To count - 1
            File.Copy(first, Path.Combine(folder, i & ".png"))
        Next
        Return folder
    End Function

    Private Shared Sub SetLimit(ByVal f As Form, ByVal name As String, ByVal value As String)
        ' The box is checked first because a limit's text box is only enabled while its check box
        ' is; "Width" means chkWidth and txtWidth.
        Part(f, "chk" & name).Checked = True
        Part(f, "txt" & name).Text = value
    End Sub

    ''' <summary>Clicks Start and waits until Exit reads Exit again; returns the row states.</summary>
    Private Shared Function RunToEnd(ByVal f As Form, ByVal saveFolder As String) As Integer()
        Part(f, "txtSaveLocation").Text = saveFolder
        Part(f, "btnStart").PerformClick()
        ' Start stays disabled for the length of a run and is enabled again when it ends.
        Assert.False(Part(f, "btnStart").Enabled)
        ' The run has ended when the Exit button's caption returns to its idle text; WaitFor gives
        ' up after its default 30 seconds.
        WaitFor(Function() Part(f, "btnExit").Text = "退出")
        Assert.True(Part(f, "btnStart").Enabled)
        Dim grid As DataGridView = Part(f, "dvImages")
        ' The states read here are 1 for a written file, -1 for a failure and 0 for a row not
        ' reached.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("state").Value)).ToArray()
    End Function

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub LimitBoxesFollowTheirCheckBoxesAndFilterKeys(ByVal window As String)
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   Part(f, "chkSize").Checked = True
                   Assert.True(Part(f, "txtSize").Enabled AndAlso Part(f, "cboUnit").Enabled)
                   Part(f, "chkSize").Checked = False
                   Assert.False(Part(f, "txtSize").Enabled OrElse Part(f, "cboUnit").Enabled)
                   Part(f, "chkHeight").Checked = True
                   Assert.True(Part(f, "txtHeight").Enabled)

                   ' The keys are a digit, a dot, backspace and a letter. Handled set to True
                   ' means the key is refused: the size box takes a dot, for fractions such as
                   ' 0.1, but the width box does not.
                   For Each key As Char In "7." & ChrW(8) & "a"
                       Dim size As New KeyPressEventArgs(key), width As New KeyPressEventArgs(key)
                       Invoke(f, "txtSize_KeyPress", f, size)
                       Invoke(f, "txtWidth_KeyPress", f, width)
                       Assert.Equal(key = "a"c, size.Handled)
                       Assert.Equal(key = "a"c OrElse key = "."c, width.Handled)
                   Next
                   f.Dispose()
               End Sub)
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub StartRefusesWhatItCantRun(ByVal window As String)
        Dim folder As String = NewFolder()
        Dim image As String = MakeImage(Path.Combine(folder, "a.png"), 10, 10, ImageFormat.Png)
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   Using answerer As New Answerer(DialogResult.OK)
                       Dim start As Button = Part(f, "btnStart")
                       ' Five starts are refused: an empty list, no save location, no limit
                       ' checked, a width of 0, and a size of 2048 with the second unit; each must
                       ' show a message of its own.
                       start.PerformClick()
                       List(f, folder, image)
                       start.PerformClick()
                       Part(f, "txtSaveLocation").Text = Path.Combine(folder, "out")
                       start.PerformClick()
                       SetLimit(f, "Width", "0")
                       start.PerformClick()
                       SetLimit(f, "Width", "5")
                       Part(f, "cboUnit").SelectedIndex = 1
                       SetLimit(f, "Size", "2048")
                       start.PerformClick()
                       Assert.Equal(5, answerer.Messages.Count)
                       Assert.Equal(5, answerer.Messages.Distinct().Count)
                   End Using
                   Assert.True(Part(f, "btnStart").Enabled)
                   ' A refused start leaves Start enabled and creates no save folder.
                   Assert.False(Directory.Exists(Path.Combine(folder, "out")))
                   f.Dispose()
               End Sub)
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub RunFitsWidthAndHeightKeepingAspectAndSubfolders(ByVal window As String)
        Dim folder As String = NewFolder(), out As String = NewFolder()
        Dim wide As String = MakeImage(Path.Combine(folder, "wide.png"), 400, 200, ImageFormat.Png)
        Dim tall As String = MakeImage(Path.Combine(folder, "sub", "tall.bmp"), 60, 300, ImageFormat.Bmp)
        Dim small As String = MakeImage(Path.Combine(folder, "sub", "deep", "small.tif"), 50, 40, ImageFormat.Tiff)
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   List(f, folder, wide, tall, small)
                   ' One factor, the smaller ratio and never above 1, keeps each aspect ratio. For
                   ' wide 400x200 the factor is min(100/400, 150/200) = 0.25, giving 100x50; for
                   ' tall 60x300 it is min(1, 0.5), giving 30x150; small 50x40 already fits, so
                   ' its factor is 1.
                   SetLimit(f, "Width", "100")
                   SetLimit(f, "Height", "150")
                   Assert.Equal({1, 1, 1}, RunToEnd(f, out))
                   f.Dispose()
               End Sub)

        ' Each output path repeats the file's path under the root, so subfolders are rebuilt in
        ' the save folder and every file keeps its name and format.
        For Each expected In {({"wide.png", "100", "50"}), ({"sub/tall.bmp", "30", "150"}), ({"sub/deep/small.tif", "50", "40"})}
            Using img As Image = Image.FromFile(Path.Combine(out, expected(0)))
                Assert.Equal(expected(1) & "x" & expected(2), img.Width & "x" & img.Height)
            End Using
        Next
        ' An image that meets every limit is copied byte for byte instead of being encoded again.
        Assert.Equal(File.ReadAllBytes(small), File.ReadAllBytes(Path.Combine(out, "sub", "deep", "small.tif")))
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN", "errorFiles")>
    <InlineData("App.Forms.frmMain", "collErrorFiles")>
    Public Sub RunFitsFileSizeAndFailsUnreadableOrUnfittableFiles(ByVal window As String, ByVal errorList As String)
        Dim folder As String = NewFolder(), out As String = NewFolder()
        ' Noisy pixels compress badly, so both files start above 20 KB, as the check below
        ' confirms.
        Dim photo As String = MakeImage(Path.Combine(folder, "photo.jpg"), 300, 300, ImageFormat.Jpeg, True)
        Dim drawing As String = MakeImage(Path.Combine(folder, "drawing.png"), 200, 200, ImageFormat.Png, True)
        Dim broken As String = Path.Combine(folder, "broken.jpg")
        File.WriteAllText(broken, "not an image")
        Assert.True(New FileInfo(photo).Length > 20 * 1024 AndAlso New FileInfo(drawing).Length > 20 * 1024)

        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   List(f, folder, photo, broken, drawing)
                   ' With the unit box left at its default, 20 means 20 KB, as the size checks at
                   ' the end show.
                   SetLimit(f, "Size", "20")
                   ' The rows are photo, broken and drawing: both images are shrunk under the
                   ' limit, while the text file fails and is the only path in the window's error
                   ' list.
                   Assert.Equal({1, -1, 1}, RunToEnd(f, out))
                   Assert.Equal({broken}, Field(f, errorList))

                   ' A JPEG's smallest file is larger than 0.1 KB.
                   Part(f, "txtSize").Text = "0.1"
                   ' At about 102 bytes no file fits, so every row fails, the drawing too; a fresh
                   ' save folder keeps the first run's output for the checks below.
                   Assert.Equal({-1, -1, -1}, RunToEnd(f, NewFolder()))
                   f.Dispose()
               End Sub)

        Assert.InRange(New FileInfo(Path.Combine(out, "photo.jpg")).Length, 1, 20 * 1024)
        Assert.InRange(New FileInfo(Path.Combine(out, "drawing.png")).Length, 1, 20 * 1024)
        Using img As Image = Image.FromFile(Path.Combine(out, "drawing.png"))
            ' The drawing stays a PNG and stays square, so both of its sides were scaled by one
            ' factor.
            Assert.Equal(ImageFormat.Png, img.RawFormat)
            Assert.Equal(img.Width, img.Height)
        End Using
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub CancelStopsTheRun(ByVal window As String)
        Dim folder As String = NewFolder()
        Dim images = Enumerable.Range(0, 20).Select(Function(i) MakeImage(Path.Combine(folder, i & ".png"), 300, 300, ImageFormat.Png)).ToArray()
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   List(f, folder, images)
                   SetLimit(f, "Width", "10")
                   Part(f, "txtSaveLocation").Text = NewFolder()
                   Part(f, "btnStart").PerformClick()
                   ' While a run is busy the Exit button carries a different caption, and clicking
                   ' it cancels the run.
                   Assert.Equal("取消", Part(f, "btnExit").Text)
                   Part(f, "btnExit").PerformClick()
                   WaitFor(Function() Part(f, "btnExit").Text = "退出")
                   ' The last of the twenty 300x300 rows is still in state 0, so the run stopped
                   ' before the end.
                   Assert.Equal(0, Part(f, "dvImages").Rows(19).Cells("state").Value)
                   f.Dispose()
               End Sub)
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN", "bg")>
    <InlineData("App.Forms.frmMain", "backgroundWorker")>
    Public Sub DuringARunAddFolderListsButStartAndClearAllWait(ByVal window As String, ByVal worker As String)
        ' A hundred 1000x1000 images keep the worker busy long enough for the clicks below to land
        ' during the run.
        Dim folder As String = Copies(100, 1000), more As String = NewFolder()
        MakeImage(Path.Combine(more, "late.png"), 10, 10, ImageFormat.Png)
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   Dim grid As DataGridView = List(f, folder, Directory.GetFiles(folder))
                   SetLimit(f, "Width", "10")
                   Part(f, "txtSaveLocation").Text = NewFolder()
                   Part(f, "btnStart").PerformClick()
                   Using answerer As New Answerer(DialogResult.OK) With {.Folder = more}
                       ' Add folder still works during a run and lists late.png; Start and Clear
                       ' all are then clicked while the worker is busy.
                       Part(f, "btnAddFolder").PerformClick()
                       Assert.True(Field(f, worker).IsBusy)
                       Part(f, "btnStart").PerformClick()
                       Part(f, "btnClearAll").PerformButtonClick()
                   End Using
                   WaitFor(Function() Part(f, "btnExit").Text = "退出")
                   ' All hundred rows finish; late.png stays in state 0 because the run doesn't
                   ' pick it up, and Clear all removed nothing.
                   Assert.Equal(Enumerable.Repeat(1, 100).Concat({0}), grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("state").Value)))
                   Assert.True(Part(f, "btnStart").Enabled AndAlso Part(f, "btnClearAll").Enabled)
                   f.Dispose()
               End Sub)
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub ARunFasterThanTheWindowFinishesEveryRow(ByVal window As String)
        ' A thousand 20x20 images finish very quickly, and every row must still reach state 1.
        Dim folder As String = Copies(1000, 20)
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   List(f, folder, Directory.GetFiles(folder))
                   SetLimit(f, "Width", "10")
                   Assert.Equal(Enumerable.Repeat(1, 1000), RunToEnd(f, NewFolder()))
                   f.Dispose()
               End Sub)
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN", "bg")>
    <InlineData("App.Forms.frmMain", "backgroundWorker")>
    Public Sub ClosingAsksWhileRowsArePendingOrARunIsBusy(ByVal window As String, ByVal worker As String)
        Dim folder As String = NewFolder()
        Dim images = Enumerable.Range(0, 20).Select(Function(i) MakeImage(Path.Combine(folder, i & ".png"), 300, 300, ImageFormat.Png)).ToArray()
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   List(f, folder, images)
                   Using answerer As New Answerer(DialogResult.No)
                       ' With rows pending and No as the answer, closing is refused and the window
                       ' stays open.
                       f.Close()
                       Assert.False(f.IsDisposed)

                       SetLimit(f, "Width", "10")
                       Part(f, "txtSaveLocation").Text = NewFolder()
                       Part(f, "btnStart").PerformClick()
                       answerer.Answer = DialogResult.Yes
                       ' During a run, answering Yes lets the window close; the worker must have
                       ' stopped by then, and the two questions must have different texts.
                       f.Close()
                       Assert.True(f.IsDisposed)
                       Assert.False(Field(f, worker).IsBusy)
                       Assert.Equal(2, answerer.Messages.Distinct().Count)
                   End Using
               End Sub)
    End Sub
End Class
