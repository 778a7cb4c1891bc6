' Lists image files in a grid and shrinks them on a BackgroundWorker to a file size, width or
' height limit, writing each result under a chosen save folder. addRow gives each row its file
' name, size in KB, dimensions, a state (0 pending, 1 done, -1 failed) and a root folder.
' btnStart_Click checks the inputs, copies the rows into an ImageJob and starts the worker. DoWork
' sends two kinds of progress report per file, which ProgressChanged applies to the grid on the UI
' thread, and RunWorkerCompleted restores the buttons. Load validates the stored license key, and
' the folder dialogs may start one background post, sendInfo, that can clear that key.
Imports System.Drawing.Imaging
Imports App.Licensing
Namespace App.Forms
Class frmMain


    ''' <summary>
    ''' Created in frmMain_Load rather than the constructor. FormClosing and btnExit_Click use it,
    ''' which works because Load runs before either can fire.
    ''' </summary>
    Private backgroundWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Holds the source paths that failed in the current run. It is cleared in btnStart_Click
    ''' before the worker starts and added to from DoWork on the worker thread.
    ''' </summary>
    Private collErrorFiles As New System.Collections.ObjectModel.Collection(Of String)

    Public Sub New()
        InitializeComponent()
        ' Wired here because btnAddImage_Click has no Handles clause. Adding one as well would
        ' open the dialog twice per click.
        AddHandler btnAddImage.Click, AddressOf btnAddImage_Click
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The machine name stands in for the machine id and is posted later by sendInfo.
        LicenseSettings.MachineGuid = System.Environment.MachineName
        ' Reads the key saved in the per-user settings store. sendInfo writes an empty key back to
        ' the same place when the server rejects it.
        LicenseSettings.LicenseKey = GetSetting(LicenseSettings.SettingsAppName, "Settings", "LicenseKey")
        LicenseSettings.IsRegistered = LicenseSettings.ValidateLicense(LicenseSettings.LicenseKey)

		Dim version As String = ""
		' If the file version can't be read, the title shows no version suffix.
		Try
			version = " - " & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
		Catch
			version = ""
		End Try
		Me.Text = LicenseSettings.ProductNameChinese & version

        ' Index 0 is the unit that btnStart_Click multiplies by 1024. Any other index is
        ' multiplied by 1024 × 1024.
        cboUnit.SelectedIndex = 0

        backgroundWorker = New ComponentModel.BackgroundWorker()
        backgroundWorker.WorkerReportsProgress = True
        backgroundWorker.WorkerSupportsCancellation = True

        ' The worker is created on the UI thread, so ProgressChanged and RunWorkerCompleted run
        ' there and may touch the grid and buttons.
        AddHandler backgroundWorker.DoWork, AddressOf backgroundWorker_DoWork
        AddHandler backgroundWorker.ProgressChanged, AddressOf backgroundWorker_ProgressChanged
        AddHandler backgroundWorker.RunWorkerCompleted, AddressOf backgroundWorker_RunWorkerCompleted
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' On Yes, cancellation is requested and messages are pumped until the worker stops. DoWork
        ' checks the flag only between files, so the wait lasts until the current file finishes.
        ' The pending ProgressChanged and RunWorkerCompleted calls run inside this loop.
        If backgroundWorker.IsBusy = True Then
            Dim result = MsgBox("任务未完成，你确定要退出吗?" & Space(10), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示")
            If result = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            Else
                backgroundWorker.CancelAsync()
                Do While backgroundWorker.IsBusy = True
                    Application.DoEvents()
                Loop
            End If
        Else
            ' When no run is busy, any row still in state 0 counts as unconverted. Exit For makes
            ' sure the question is asked at most once.
            For Each row As DataGridViewRow In dvImages.Rows
                If row.Cells("state").Value = 0 Then
                    Dim result = MsgBox("有图片未转换，你确定要退出吗?" & Space(10), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示")
                    If result = MsgBoxResult.No Then
                        e.Cancel = True
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub chkSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSize.CheckedChanged
        ' Enabling a field moves the caret to the end of its text and focuses it, so the user can
        ' type straight away.
        If chkSize.Checked = True Then
            txtSize.Enabled = True
            cboUnit.Enabled = True

            txtSize.SelectionStart = txtSize.Text.Length
            txtSize.SelectionLength = 0
            txtSize.Focus()
        Else
            txtSize.Enabled = False
            cboUnit.Enabled = False
        End If
    End Sub

    Private Sub chkWidth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWidth.CheckedChanged
        If chkWidth.Checked = True Then
            txtWidth.Enabled = True

            txtWidth.SelectionStart = txtWidth.Text.Length
            txtWidth.SelectionLength = 0
            txtWidth.Focus()
        Else
            txtWidth.Enabled = False
        End If
    End Sub

    Private Sub chkHeight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHeight.CheckedChanged
        If chkHeight.Checked = True Then
            txtHeight.Enabled = True

            txtHeight.SelectionStart = txtHeight.Text.Length
            txtHeight.SelectionLength = 0
            txtHeight.Focus()
        Else
            txtHeight.Enabled = False
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' The button has two roles. btnStart_Click changes its text while a run is busy and
        ' RunWorkerCompleted changes it back. In the run role it only requests cancellation, and
        ' the worker stops before the next file.
        If btnExit.Text = "退出" Then
            Me.Close()
        Else
            backgroundWorker.CancelAsync()
        End If
    End Sub

    Private Sub txtSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSize.KeyPress
        ' The size field accepts digits, the decimal point and Backspace (code 8). Val in
        ' btnStart_Click reads only the leading number, so "1.5.2" becomes 1.5.
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If e.KeyChar <> "." AndAlso Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWidth.KeyPress
        ' Width and height take only digits and Backspace, so they hold whole numbers.
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHeight.KeyPress
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' The checks run in order: rows present, save folder set, at least one limit checked, then
        ' each checked value. The first one that fails shows a message and stops.
        If dvImages.RowCount <= 0 Then
            MsgBox("请选择要缩小的图片！" & Space(10), MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If

        If String.IsNullOrEmpty(txtSaveLocation.Text) Then
            MsgBox("请选择要保存的位置！" & Space(10), MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If

        If chkSize.Checked = False AndAlso chkWidth.Checked = False AndAlso chkHeight.Checked = False Then
            MsgBox("请设置图片缩小的参数！" & Space(10), MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If

        If chkSize.Checked = True Then
            If cboUnit.SelectedIndex = 0 Then
                ' The byte count must fit MaxFileSize, an Integer. 2097151 KB × 1024 = 2147482624
                ' passes, while 2097152 KB gives 2147483648, which is above Integer.MaxValue and
                ' is rejected.
                If Val(txtSize.Text) <= 0 OrElse Val(txtSize.Text) * 1024 > Integer.MaxValue Then
                    MsgBox("图片文件大小不是一个有效值！" & Space(10), MsgBoxStyle.Exclamation, "提示")
                    txtSize.Focus()
                    Exit Sub
                End If
            Else
                ' For the larger unit the bound is below 2048. 2048 × 1048576 = 2147483648 is
                ' rejected.
                If Val(txtSize.Text) <= 0 OrElse Val(txtSize.Text) * 1024 * 1024 > Integer.MaxValue Then
                    MsgBox("图片文件大小不是一个有效值！" & Space(10), MsgBoxStyle.Exclamation, "提示")
                    txtSize.Focus()
                    Exit Sub
                End If
            End If
        End If

        If chkWidth.Checked = True Then
            ' Val gives 0 for empty text, so an empty field counts as invalid.
            If Val(txtWidth.Text) <= 0 OrElse Val(txtWidth.Text) > Integer.MaxValue Then
                MsgBox("请设置一个有效的图片宽度！" & Space(10), MsgBoxStyle.Exclamation, "提示")
                txtWidth.Focus()
                Exit Sub
            End If
        End If

        If chkHeight.Checked = True Then
            If Val(txtHeight.Text) <= 0 OrElse Val(txtHeight.Text) > Integer.MaxValue Then
                MsgBox("请设置一个有效的图片高度！" & Space(10), MsgBoxStyle.Exclamation, "提示")
                txtHeight.Focus()
                Exit Sub
            End If
        End If

        collErrorFiles.Clear()

        ' Start and the list upkeep stay disabled until RunWorkerCompleted. Calling RunWorkerAsync
        ' on a busy worker throws InvalidOperationException, and progress reports address rows by
        ' their index.
        btnStart.Enabled = False
        btnClearAll.Enabled = False

        ' The worker reads only this job and never the grid. The lists are new for each run, and a
        ' limit that isn't checked keeps the default 0.
        Dim param As New ImageJob
        param.FileNames = New List(Of String)
        param.RootPaths = New List(Of String)
        For Each row As DataGridViewRow In dvImages.Rows
            param.FileNames.Add(row.Cells("fileName").Value)
            param.RootPaths.Add(row.Cells("root").Value)
            ' Every row is reset to pending, finished and failed ones included, so each run
            ' processes the whole list. List index i is grid row i, and ProgressChanged relies on
            ' that when it writes the result back.
            row.Cells("state").Value = 0
        Next

        param.SaveLocation = txtSaveLocation.Text
        If chkSize.Checked = True Then
            If (cboUnit.SelectedIndex = 0) Then
                ' Math.Floor drops part bytes, so 1.5 KB becomes 1536 bytes and 1.5 MB becomes
                ' 1572864 bytes.
                param.MaxFileSize = Math.Floor(Val(txtSize.Text) * 1024)
            Else
                param.MaxFileSize = Math.Floor(Val(txtSize.Text) * 1024 * 1024)
            End If
        End If

        If chkWidth.Checked = True Then param.MaxWidth = Val(txtWidth.Text)
        If chkHeight.Checked = True Then param.MaxHeight = Val(txtHeight.Text)

        btnExit.Text = "取消"
        ' The structure is passed by value as e.Argument, but its lists are shared references.
        backgroundWorker.RunWorkerAsync(param)
        dvImages.Focus()
    End Sub

    Private Sub btnBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowser.Click
        Dim fbd As New FolderBrowserDialog
        fbd.Description = "请选择图片缩小后的保存位置:"
        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtSaveLocation.Text = fbd.SelectedPath
        End If

        ' The flag is set before the thread starts, so later clicks start no second post.
        ' IsBackground keeps the thread from holding the process open when the app exits.
        If LicenseSettings.IsRegistered = True AndAlso LicenseSettings.IsOnlineCheckDone = False Then
            LicenseSettings.IsOnlineCheckDone = True
            Dim thdSend As New Threading.Thread(AddressOf Me.sendInfo)
            thdSend.IsBackground = True
            thdSend.Start()
        End If
    End Sub

    Private Sub btnAddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ofd As New OpenFileDialog
        ofd.Title = "请选择要添加的图片:"
        ofd.Filter = "图片文件|*.jpg;*.jpeg;*.png;*.bmp;*.tif;*.tiff"
        ofd.Multiselect = True
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A value of -1 means no row was added and there is nothing to scroll to. Otherwise
            ' the grid scrolls to the last row added.
            Dim lastrowIndex As Integer = -1
            ' Each file is added with its own folder as its root.
            For Each f As String In ofd.FileNames
                ' Because the root is the file's own folder, DoWork writes the result directly in
                ' the save folder, keeping only the file name.
                lastrowIndex = addRow(f, IO.Path.GetDirectoryName(f))
            Next
            If lastrowIndex <> -1 Then
                dvImages.FirstDisplayedScrollingRowIndex = lastrowIndex
            End If
        End If
    End Sub

    Private Sub btnAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFolder.Click
        Dim fbd As New FolderBrowserDialog
        fbd.Description = "请选择要添加的目录，该目录下所有图片文件将会被添加到列表里:"
        fbd.ShowNewFolderButton = False
        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Start is disabled while the scan pumps messages with DoEvents, so a run cannot begin
            ' on a half-filled list. It comes back only when no run is busy.
            btnStart.Enabled = False

            Dim selectPath As String = fbd.SelectedPath
            Dim lastrowIndex As Integer = -1
            ' Searches all subfolders. Each file is added with the chosen folder as its root. A
            ' subfolder that can't be read ends the search before any row is added, with a message
            ' that names it.
            Try
                For Each f As String In My.Computer.FileSystem.GetFiles(selectPath, FileIO.SearchOption.SearchAllSubDirectories, "*.jpg", "*.jpeg", "*.png", "*.bmp", "*.tif", "*.tiff")
                    lastrowIndex = addRow(f, selectPath)
                    ' DoEvents keeps the window responsive during long scans, which is why Start
                    ' is disabled for the duration.
                    Application.DoEvents()
                Next
            Catch ex As UnauthorizedAccessException
                MsgBox(ex.Message & Space(10), MsgBoxStyle.Exclamation, "提示")
            End Try
            If lastrowIndex <> -1 Then
                dvImages.FirstDisplayedScrollingRowIndex = lastrowIndex
            End If

            ' Start is enabled again only if no run is busy, because RunWorkerCompleted re-enables
            ' it when a run ends.
            btnStart.Enabled = Not backgroundWorker.IsBusy
        End If

        If LicenseSettings.IsRegistered = True AndAlso LicenseSettings.IsOnlineCheckDone = False Then
            LicenseSettings.IsOnlineCheckDone = True
            Dim thdSend As New Threading.Thread(AddressOf Me.sendInfo)
            thdSend.IsBackground = True
            thdSend.Start()
        End If
    End Sub

    ''' <summary>
    ''' Adds a pending row (state 0) and returns its index. A file that is not a readable image is
    ''' listed without an image size, and its row fails when a run reaches it.
    ''' </summary>
    Private Function addRow(ByVal fileName As String, ByVal rootPath As String) As Integer
        Dim imgSize As String = ""
        Try
            Using img As Image = Image.FromFile(fileName)
                imgSize = img.Width & " x " & img.Height
            End Using
        Catch ex As Exception

        End Try
        ' The values go in column order: name, size, dimensions, state, root. The size rounds up
        ' to whole KB, so a 1500-byte file shows as "2 KB".
        Return dvImages.Rows.Add(fileName, Math.Ceiling(FileLen(fileName) / 1024).ToString("#,##0") & " KB", imgSize, 0, rootPath)
    End Function

    Private Sub btnClearAll_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.ButtonClick
        Dim result = MsgBox("你确定要清空列表吗?" & Space(10), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示")
        If result = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Setting RowCount to 0 removes every row whatever its state.
        dvImages.RowCount = 0
    End Sub

    Private Sub btnRemoveSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSelected.Click
        Dim result = MsgBox("你确定要移除选中的文件吗?" & Space(10), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示")
        If result = MsgBoxResult.No Then
            Exit Sub
        End If
        For Each row As DataGridViewRow In dvImages.SelectedRows
            dvImages.Rows.Remove(row)
        Next
    End Sub

    Private Sub btnRemoveFinished_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFinished.Click
        Dim result = MsgBox("你确定要移除已完成的文件吗?" & Space(10), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示")
        If result = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The loop runs backwards so that RemoveAt never shifts a row the loop has not yet
        ' visited. Only finished rows (state 1) are removed, and failed ones stay.
        For i As Int32 = dvImages.RowCount - 1 To 0 Step -1
            If dvImages.Rows(i).Cells("state").Value = 1 Then
                dvImages.Rows.RemoveAt(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on its own background thread. Any error, whether from the network, the XML or the
    ''' settings, is swallowed and leaves the license state as it was.
    ''' </summary>
    Private Sub sendInfo()
        Try
            Dim postContent As String = String.Format("guid={0}&licensekey={1}&action=1", LicenseSettings.MachineGuid, LicenseSettings.LicenseKey)
            Dim postdata() As Byte = System.Text.Encoding.ASCII.GetBytes(postContent)
            Dim apiUrl As String = LicenseSettings.ServerBaseUrl & "/vl-imageresizer.php"
            Dim request As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(apiUrl), System.Net.HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = postdata.Length
            Using requestStream As IO.Stream = request.GetRequestStream()
                requestStream.Write(postdata, 0, postdata.Length)
            End Using

            Dim respText As String = ""
            Using response As System.Net.HttpWebResponse = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
                Using objWorker As IO.StreamReader = New IO.StreamReader(response.GetResponseStream())
                    respText = objWorker.ReadToEnd()
                End Using
            End Using

            Dim xmlDoc As New Xml.XmlDocument
            ' With no resolver, LoadXml fetches no external DTDs or entities that the response
            ' might name.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(respText)
            Dim nodRoot As Xml.XmlElement
            Dim nodReturn As Xml.XmlElement
            nodRoot = xmlDoc.DocumentElement
            ' Only a "return" child of the root with the text "-1" revokes the license. Then the
            ' flag and key are cleared in memory and the empty key is saved.
            nodReturn = nodRoot.SelectSingleNode("return")
            If Not nodReturn Is Nothing Then
                If nodReturn.InnerText = "-1" Then
                    LicenseSettings.IsRegistered = False
                    LicenseSettings.LicenseKey = ""
                    SaveSetting(LicenseSettings.SettingsAppName, "Settings", "LicenseKey", LicenseSettings.LicenseKey)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Function getImageFormat(ByVal extension As String) As System.Drawing.Imaging.ImageFormat
        Dim format As ImageFormat = ImageFormat.Jpeg
        ' Lower-casing lets ".JPG" match. An unknown extension falls back to JPEG.
        Dim ext As String = extension.ToLower()

        If ext = ".jpg" OrElse ext = ".jpeg" Then
            format = ImageFormat.Jpeg
        ElseIf ext = ".png" Then
            format = ImageFormat.Png
        ElseIf ext = ".bmp" Then
            format = ImageFormat.Bmp
        ElseIf ext = ".tif" OrElse ext = ".tiff" Then
            format = ImageFormat.Tiff
        End If

        Return format
    End Function

    Private Function getCodecInfo(ByVal format As ImageFormat) As ImageCodecInfo
        ' Looks for the decoder whose FormatID matches the format's Guid and returns Nothing if
        ' there is none. The result is passed on to Shrink unchanged.
        For Each codec As ImageCodecInfo In ImageCodecInfo.GetImageDecoders()
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next

        Return Nothing
    End Function

    Private Sub dvImages_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvImages.GotFocus
        ' While the grid has focus it uses its normal selection colors. dvImages_LostFocus swaps
        ' them for a grey and black, and Invalidate repaints them.
        dvImages.RowsDefaultCellStyle.SelectionBackColor = dvImages.DefaultCellStyle.SelectionBackColor
        dvImages.RowsDefaultCellStyle.SelectionForeColor = dvImages.DefaultCellStyle.SelectionForeColor
        dvImages.Invalidate()
    End Sub

    Private Sub dvImages_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvImages.LostFocus
        dvImages.RowsDefaultCellStyle.SelectionBackColor = Color.FromKnownColor(KnownColor.ButtonFace)
        dvImages.RowsDefaultCellStyle.SelectionForeColor = Color.Black
        dvImages.Invalidate()
    End Sub

    Private Sub dvImages_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dvImages.CellPainting
        ' Only the state column is drawn here: 1 draws the ok icon, -1 the error icon and 0 only
        ' the background. Handled stops the grid from also painting the number.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 AndAlso dvImages.Columns(e.ColumnIndex).Name = "state" Then
            e.PaintBackground(e.CellBounds, True)
            If e.Value = 1 Then
                e.Graphics.DrawImage(ImageList1.Images("ok"), e.CellBounds.X + 17, e.CellBounds.Y + 3)
            ElseIf e.Value = -1 Then
                e.Graphics.DrawImage(ImageList1.Images("error"), e.CellBounds.X + 17, e.CellBounds.Y + 3)
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub btnHomepage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHomepage.Click
        Try
            ' Opens the address with the shell's default handler. If that fails, the address is
            ' shown so it can be opened by hand.
            Process.Start(LicenseSettings.ChineseWebsiteUrl)
        Catch ex As Exception
            MsgBox("抱歉发生了未知错误，请直接用浏览器访问：" & LicenseSettings.ChineseWebsiteUrl, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, LicenseSettings.ProductNameChinese)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Process.Start(LicenseSettings.ChineseWebsiteUrl & "/help.html")
        Catch ex As Exception
            MsgBox("抱歉发生了未知错误，请直接用浏览器访问：" & LicenseSettings.ChineseWebsiteUrl, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, LicenseSettings.ProductNameChinese)
        End Try
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        My.Forms.frmRegister.ShowDialog()
    End Sub

    Private Sub backgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Runs on the worker thread and reads only the job. Cancellation is checked before each
        ' file, so a file that has started is always finished.
        Dim param As ImageJob = e.Argument
        For i As Integer = 0 To param.FileNames.Count - 1
            If backgroundWorker.CancellationPending = True Then
                e.Cancel = True
                Exit For
            End If
            ' A percentage of -1 means "now processing" and carries the row index in UserState.
            ' Result reports carry the row index as the percentage and the new state as UserState.
            backgroundWorker.ReportProgress(-1, i)

            Dim srcFile As String = param.FileNames(i)
            Try
                ' Subfolders below the row's root are kept under the save location.
                Dim destFile As String = IO.Path.Combine(param.SaveLocation, srcFile.Substring(param.RootPaths(i).Length).TrimStart(IO.Path.DirectorySeparatorChar))
                Dim format As ImageFormat = getImageFormat(IO.Path.GetExtension(srcFile))
                ' Any exception from Shrink, or from building the path, marks just this row as
                ' failed and the loop moves on to the next file.
                App.Imaging.ImageShrinker.Shrink(srcFile, destFile, format, getCodecInfo(format), param.MaxFileSize, param.MaxWidth, param.MaxHeight)
                backgroundWorker.ReportProgress(i, 1)
            Catch ex As Exception
                collErrorFiles.Add(srcFile)
                backgroundWorker.ReportProgress(i, -1)
            End Try
        Next
    End Sub

    Private Sub backgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim pIndex As Integer = e.ProgressPercentage
        ' The current row is kept about eight rows below the top of the view. Row 20 makes row 12
        ' the first one shown, and rows 0 to 7 leave the view at the top.
        If pIndex = -1 Then
            dvImages.ClearSelection()
            dvImages.Rows(e.UserState).Selected = True
            If e.UserState >= 8 Then
                dvImages.FirstDisplayedScrollingRowIndex = e.UserState - 8
            Else
                dvImages.FirstDisplayedScrollingRowIndex = 0
            End If
        Else
            ' Stores 1 or -1. dvImages_CellPainting turns this value into an icon.
            dvImages.Rows(e.ProgressPercentage).Cells("state").Value = e.UserState
        End If
        ' Repaints the grid only. Pumping messages here would run the next report inside this one,
        ' nesting deeper with each report until the stack overflows.
        dvImages.Update()
    End Sub

    ''' <summary>
    ''' Runs after a normal end, a cancellation or an unhandled error in DoWork, so the buttons
    ''' always come back.
    ''' </summary>
    Private Sub backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        btnStart.Enabled = True
        btnClearAll.Enabled = True
        btnExit.Text = "退出"
    End Sub

    ''' <summary>
    ''' FileNames and RootPaths are parallel lists, with entry i of each describing grid row i.
    ''' MaxFileSize is in bytes.
    ''' </summary>
    Public Structure ImageJob
        Public SaveLocation As String
        Public MaxFileSize As Integer
        Public MaxWidth As Integer
        Public MaxHeight As Integer
        Public FileNames As List(Of String)
        Public RootPaths As List(Of String)
    End Structure

End Class
End Namespace
