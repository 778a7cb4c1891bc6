' Drives a batch image shrinker window: the user lists images one by one or by folder, sets a file
' size, width and/or height limit and a save folder, and a BackgroundWorker shrinks each listed
' file in turn. btnStart_Click checks the input and copies the grid into a ProcessingOptions
' value. bg_DoWork hands each file to ImageShrinker.Shrink on the worker thread, and
' bg_ProgressChanged writes each outcome back into the grid's state cell, which the CellPainting
' handler draws as an icon. The state cell holds 0 for pending, 1 for done and -1 for failed. On
' load the stored license key is checked locally, and a later browse starts an online check that
' runs once per session.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Threading

Imports System.Xml

Imports System.ComponentModel
Imports System.Collections.ObjectModel

Imports App.Licensing

Namespace App.Forms
Partial Class frmMainEN
    ''' <summary>
    ''' Snapshot handed to the worker as its argument, so bg_DoWork reads no controls. FileNames and
    ''' RootPaths are parallel: entry i of each comes from grid row i. A limit whose checkbox was
    ''' unchecked keeps the Integer default of 0.
    ''' </summary>
    Public Structure ProcessingOptions
        Public SaveFolder As String
        ''' <summary>
        ''' In bytes: the typed value times 1024 for KB, or times 1024 * 1024 for MB.
        ''' </summary>
        Public MaxFileSize As Integer
        Public MaxWidth As Integer
        Public MaxHeight As Integer
        Public FileNames As List(Of String)
        Public RootPaths As List(Of String)
    End Structure

    ''' <summary>
    ''' bg is created and wired in frmMainEN_Load. errorFiles is cleared at each Start and filled
    ''' from the worker thread with the paths of files that failed.
    ''' </summary>
    Private bg As BackgroundWorker, errorFiles As New Collection(Of String)

    Public Sub New()
        InitializeComponent()

        ' btnAddImage_Click has no Handles clause, so it is attached here.
        AddHandler btnAddImage.Click, AddressOf btnAddImage_Click
    End Sub

    Private Sub frmMainEN_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Check for existing serial number
        LicenseSettings.MachineGuid = Environment.MachineName
        ' An empty key is stored as the default when nothing has been saved yet. Registration is
        ' then decided by ValidateLicense.
        LicenseSettings.LicenseKey = GetSetting(LicenseSettings.SettingsAppName, "Settings", "LicenseKey", "")
        ' Registration is decided by local validation alone at this point; VerifyLicenseKey may
        ' later revoke it.
        LicenseSettings.IsRegistered = LicenseSettings.ValidateLicense(LicenseSettings.LicenseKey)
        ' End check for existing serial number

        Dim version As String = ""
        ' If the version can't be read, the title falls back to the product name alone.
        Try
            version = " - " + FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location).FileVersion
        Catch ex As Exception
            version = ""
        End Try
        Me.Text = LicenseSettings.ProductNameEnglish + version

        ' Index 0 means KB; any other index is treated as MB by btnStart_Click.
        cboUnit.SelectedIndex = 0

        'Create the BackgroundWorker.
        bg = New BackgroundWorker()
        ' Progress reports carry both the current row and each file's result; cancellation is
        ' requested by the Exit button and by closing the form.
        bg.WorkerReportsProgress = True
        bg.WorkerSupportsCancellation = True

        AddHandler bg.DoWork, AddressOf bg_DoWork
        AddHandler bg.ProgressChanged, AddressOf bg_ProgressChanged
        AddHandler bg.RunWorkerCompleted, AddressOf bg_RunWorkerCompleted
    End Sub

    Private Sub frmMainEN_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The worker checks CancellationPending only between files, so after CancelAsync the
        ' current file still finishes. DoEvents keeps the UI pumping until IsBusy clears, which
        ' lets bg_RunWorkerCompleted run before the form closes.
        If bg.IsBusy Then
            Dim result As MsgBoxResult = MsgBox("Are you sure you want to exit? Tasks that are currently in progress will not be completed.", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "信息")
            If result = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            Else
                bg.CancelAsync()

                While bg.IsBusy
                    Application.DoEvents()
                End While
            End If
        Else
            ' When idle, the first pending row (state 0) triggers one prompt; Exit For keeps
            ' further pending rows from asking again.
            For Each r As DataGridViewRow In dvImages.Rows
                If r.Cells("state").Value = 0 Then
                    Dim result As MsgBoxResult = MsgBox("某些图像没有被处理，你确定你要退出吗?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "信息")
                    If result = MsgBoxResult.No Then
                        e.Cancel = True
                        Exit Sub
                    Else
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub chkSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSize.CheckedChanged
        If chkSize.Checked = True Then
            txtSize.Enabled = True
            cboUnit.Enabled = True

            ' The caret goes to the end of the text and the box takes focus, so the user can type
            ' straight away.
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
        ' The caption doubles as a mode flag: btnStart_Click changes it for the length of a run,
        ' when a click only requests cancellation, and bg_RunWorkerCompleted restores it.
        If btnExit.Text = "退出" Then
            Me.Close()
        Else
            bg.CancelAsync()
        End If
    End Sub

    Private Sub txtSize_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSize.KeyPress
        ' Digits, the decimal point and backspace (char 8) pass; other typed keys are dropped. Val
        ' later reads up to the first non-numeric character, so "1.5.2" counts as 1.5.
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If e.KeyChar <> "." AndAlso Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtWidth_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWidth.KeyPress
        ' Width and height take whole numbers only: digits and backspace, no decimal point.
        If (e.KeyChar < "0" OrElse e.KeyChar > "9") AndAlso Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtHeight_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHeight.KeyPress
        If (e.KeyChar < "0" OrElse e.KeyChar > "9") AndAlso Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        If dvImages.RowCount <= 0 Then
            MsgBox("请添加您要处理的图像。", MsgBoxStyle.Exclamation, "信息")
            Exit Sub
        End If

        If String.IsNullOrEmpty(txtSaveLocation.Text) Then
            MsgBox("请选择您希望保存文件的位置。", MsgBoxStyle.Exclamation, "信息")
            Exit Sub
        End If

        If chkSize.Checked = False AndAlso chkWidth.Checked = False AndAlso chkHeight.Checked = False Then
            MsgBox("请选择如何调整图像的大小。", MsgBoxStyle.Exclamation, "信息")
            Exit Sub
        End If

        If chkSize.Checked = True Then
            If cboUnit.SelectedIndex = 0 Then
                ' The byte count must fit an Integer: 2097151 KB passes, while 2097152 KB gives
                ' 2147483648 bytes and is rejected. Empty text gives Val = 0 and is rejected too.
                If Val(txtSize.Text) <= 0 OrElse (Val(txtSize.Text) * 1024) > Int32.MaxValue Then
                    MsgBox("图像文件大小无效。" + Space(10), MsgBoxStyle.Exclamation, "信息")
                    txtSize.Focus()
                    Exit Sub
                End If
            Else
                If Val(txtSize.Text) <= 0 OrElse (Val(txtSize.Text) * 1024 * 1024) > Int32.MaxValue Then
                    MsgBox("图像文件大小无效。" + Space(10), MsgBoxStyle.Exclamation, "信息")
                    txtSize.Focus()
                    Exit Sub
                End If
            End If
        End If

        If chkWidth.Checked = True Then
            ' Empty text gives Val = 0, so an unchecked-looking blank box is refused here.
            If Val(txtWidth.Text) <= 0 OrElse Val(txtWidth.Text) > Int32.MaxValue Then
                MsgBox("图像宽度无效。" + Space(10), MsgBoxStyle.Exclamation, "信息")
                txtWidth.Focus()
                Exit Sub
            End If
        End If

        If chkHeight.Checked = True Then
            If Val(txtHeight.Text) <= 0 OrElse Val(txtHeight.Text) > Int32.MaxValue Then
                MsgBox("图像高度无效。" + Space(10), MsgBoxStyle.Exclamation, "信息")
                txtHeight.Focus()
                Exit Sub
            End If
        End If

        ' errorFiles is cleared so it holds only this run's failures.
        errorFiles.Clear()
        ' Start and the list upkeep stay disabled until bg_RunWorkerCompleted: a busy worker can't
        ' run again, and progress reports address rows by their index.
        btnStart.Enabled = False
        btnClearAll.Enabled = False

        Dim options As ProcessingOptions = New ProcessingOptions()
        options.FileNames = New List(Of String)
        options.RootPaths = New List(Of String)

        ' Every row is queued again, including rows already done, and its state is reset to 0 so
        ' earlier icons disappear. Row order fixes the index i used by progress reports.
        For Each r As DataGridViewRow In dvImages.Rows
            options.FileNames.Add(CStr(r.Cells("fileName").Value))
            options.RootPaths.Add(CStr(r.Cells("root").Value))
            r.Cells("state").Value = 0
        Next

        options.SaveFolder = txtSaveLocation.Text

        If chkSize.Checked = True Then
            If cboUnit.SelectedIndex = 0 Then
                ' Fractions are floored to whole bytes: 1.5 KB gives 1536, and 0.7 MB gives
                ' floor(734003.2) = 734003.
                options.MaxFileSize = CInt(Math.Floor(Val(txtSize.Text) * 1024))
            Else
                options.MaxFileSize = CInt(Math.Floor(Val(txtSize.Text) * 1024 * 1024))
            End If
        End If
        If chkWidth.Checked = True Then options.MaxWidth = CInt(Val(txtWidth.Text))
        If chkHeight.Checked = True Then options.MaxHeight = CInt(Val(txtHeight.Text))

        btnExit.Text = "取消"

        ' RunWorkerAsync returns at once; bg_DoWork runs on a pool thread with options as
        ' e.Argument.
        bg.RunWorkerAsync(options)

        dvImages.Focus()
    End Sub

    Private Sub btnBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowser.Click
        Dim fd As New FolderBrowserDialog
        fd.Description = "请选择您希望保存文件的位置。"

        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtSaveLocation.Text = fd.SelectedPath
        End If

        ' The online check starts on the first browse after a registered launch; the flag is set
        ' before the thread starts, so later clicks don't start a second check. A background
        ' thread does not keep the process alive on exit.
        If LicenseSettings.IsRegistered AndAlso Not LicenseSettings.IsOnlineCheckDone Then
            LicenseSettings.IsOnlineCheckDone = True

            Dim verifiedLicenseKey As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf VerifyLicenseKey))
            verifiedLicenseKey.IsBackground = True
            verifiedLicenseKey.Start()
        End If
    End Sub

    Private Sub btnAddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fd As New OpenFileDialog
        fd.Title = "请选择您要添加的图像。"
        fd.Filter = "图像文件|*.jpg;*.jpeg;*.png;*.bmp;*.tif;*.tiff"
        fd.Multiselect = True

        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim lastIndex As Integer = -1

            ' Each file is its own root, so its result goes straight into the save folder.
            For Each file As String In fd.FileNames
                ' AddImageIntoList returns the new row's index, which is used to scroll the last
                ' added file into view.
                lastIndex = AddImageIntoList(file, Path.GetDirectoryName(file))
            Next

            If lastIndex <> -1 Then
                dvImages.FirstDisplayedScrollingRowIndex = lastIndex
            End If
        End If
    End Sub

    Private Sub btnAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFolder.Click
        Dim fd As New FolderBrowserDialog
        fd.Description = "请选择一个文件夹，这个文件夹及其子文件夹下的所有图像将被添加到列表中。"
        fd.ShowNewFolderButton = False

        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Start stays disabled while DoEvents lets the UI repaint during a long recursive
            ' scan, and after it while a run is busy.
            btnStart.Enabled = False

            Dim folder As String = fd.SelectedPath
            Dim lastIndex As Integer = -1

            ' A subfolder that can't be read ends the scan before any row is added, with a message
            ' that names it.
            Try
                ' The chosen folder is the root for every file found, so subfolder paths are kept
                ' under the save folder. DoEvents keeps the window responsive during a deep scan.
                For Each file As String In My.Computer.FileSystem.GetFiles(folder, FileIO.SearchOption.SearchAllSubDirectories, "*.jpg", "*.jpeg", "*.png", "*.bmp", "*.tif", "*.tiff")
                    lastIndex = AddImageIntoList(file, folder)

                    Application.DoEvents()
                Next
            Catch ex As UnauthorizedAccessException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "信息")
            End Try

            If lastIndex <> -1 Then
                dvImages.FirstDisplayedScrollingRowIndex = lastIndex
            End If

            ' Start comes back only if no run began while DoEvents was pumping.
            btnStart.Enabled = Not bg.IsBusy
        End If

        If LicenseSettings.IsRegistered AndAlso Not LicenseSettings.IsOnlineCheckDone Then
            LicenseSettings.IsOnlineCheckDone = True

            Dim verifiedLicenseKey As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf VerifyLicenseKey))
            verifiedLicenseKey.IsBackground = True
            verifiedLicenseKey.Start()
        End If
    End Sub

    ''' <summary>
    ''' Adds a pending row and returns its index. A file that can't be read as an image is still
    ''' listed, with no image size, and fails when a run reaches it.
    ''' </summary>
    Private Function AddImageIntoList(ByVal file As String, ByVal root As String) As Integer
        ' Dimensions stay empty when the file can't be loaded. Disposing the image through Using
        ' releases the file lock that Image.FromFile holds.
        Dim dimensions As String = ""
        Try
            Using img As Image = Image.FromFile(file)
                dimensions = img.Width & " x " & img.Height
            End Using
        Catch ex As Exception
        End Try

        ' Values follow the grid's column order: path, size, dimensions, state 0 (pending), root.
        ' Size is rounded up to whole KB: 1025 bytes shows as 2 KB, and 2500000 bytes as 2,442 KB.
        Return dvImages.Rows.Add(file, Math.Ceiling(FileLen(file) / 1024).ToString("#,##0") + " KB", dimensions, 0, root)
    End Function

    Private Sub btnClearAll_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.ButtonClick
        Dim result As MsgBoxResult = MsgBox("您确定要删除所有项目吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "信息")
        If result = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Setting RowCount to 0 removes every row at once.
        dvImages.RowCount = 0
    End Sub

    Private Sub btnRemoveSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSelected.Click
        Dim result As MsgBoxResult = MsgBox("您确定要删除选定的项目吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "信息")
        If result = MsgBoxResult.No Then
            Exit Sub
        End If

        For Each r As DataGridViewRow In dvImages.SelectedRows
            dvImages.Rows.Remove(r)
        Next
    End Sub

    Private Sub btnRemoveFinished_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFinished.Click
        Dim result As MsgBoxResult = MsgBox("您确定要删除完成的项目吗?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "信息")
        If result = MsgBoxResult.No Then
            Exit Sub
        End If

        ' The walk runs backwards so RemoveAt doesn't shift rows not yet visited.
        For i As Integer = dvImages.RowCount - 1 To 0 Step -1
            If dvImages.Rows(i).Cells("state").Value = 1 Then
                dvImages.Rows.RemoveAt(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on its own background thread. It posts the machine name, license key and action 1 as a
    ''' form body, reads the XML reply, and treats a return value of "-1" as a rejection:
    ''' registration is cleared and an empty key is saved. Any failure, such as no network or
    ''' unparsable XML, is swallowed and leaves the license state as it was.
    ''' </summary>
    Private Sub VerifyLicenseKey()
        Try
            Dim outputString As String = "guid=" & LicenseSettings.MachineGuid & _
                                         "&licensekey=" & LicenseSettings.LicenseKey & _
                                         "&action=" & "1"
            Dim output As Byte() = System.Text.Encoding.ASCII.GetBytes(outputString)

            ' Prepares the request
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(LicenseSettings.ServerBaseUrl & "/vl-imageresizer.php")
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = output.Length

            ' Writes to the request
            Using requestStream = request.GetRequestStream
                requestStream.Write(output, 0, output.Length)
            End Using

            Dim result As String = ""

            ' Gets the response
            Using response As System.Net.HttpWebResponse = request.GetResponse()
                Using stream As New System.IO.StreamReader(response.GetResponseStream())
                    result = stream.ReadToEnd()
                End Using
            End Using

            ' Creates the XML document
            Dim xmlResponse As New XmlDocument
            ' With no resolver, external DTDs and entities in the reply are not fetched.
            xmlResponse.XmlResolver = Nothing
            xmlResponse.LoadXml(result)

            ' Gets the return
            Dim xmlRoot As XmlElement = xmlResponse.DocumentElement
            ' Only a "return" element directly under the root element counts; if it is absent,
            ' nothing changes.
            Dim success As XmlElement = xmlRoot.SelectSingleNode("return")

            If Not (success Is Nothing) Then
                If success.InnerText = "-1" Then
                    LicenseSettings.IsRegistered = False
                    LicenseSettings.LicenseKey = ""

                    SaveSetting(LicenseSettings.SettingsAppName, "Settings", "LicenseKey", LicenseSettings.LicenseKey)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The output keeps the source format; an extension outside the list falls back to JPEG.
    ''' </summary>
    Private Function GetImageFormat(ByVal extension As String) As ImageFormat
        Dim result As ImageFormat = ImageFormat.Jpeg

        Select Case extension.ToLower
            Case ".jpg", ".jpeg"
                result = ImageFormat.Jpeg
            Case ".png"
                result = ImageFormat.Png
            Case ".bmp"
                result = ImageFormat.Bmp
            Case ".tif", ".tiff"
                result = ImageFormat.Tiff
        End Select

        Return result
    End Function

    Private Function GetEncoder(ByVal format As ImageFormat) As ImageCodecInfo
        ' Scans the installed codec list for an entry whose FormatID equals the format's Guid, and
        ' returns Nothing if none matches.
        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()

        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If (codec.FormatID = format.Guid) Then
                Return codec
            End If
        Next codec
        Return Nothing
    End Function

    Private Sub dvImages_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvImages.GotFocus
        ' With focus, selected rows use the grid's normal selection colours; LostFocus swaps them
        ' to grey on black text. Invalidate repaints the rows in the new colours.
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
        ' Paints the state column itself: background first, then an ok icon for 1, an error icon
        ' for -1 and nothing for 0 (pending). Setting Handled stops the raw number from being
        ' drawn over it.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 AndAlso dvImages.Columns(e.ColumnIndex).Name = "state" Then
            e.PaintBackground(e.CellBounds, True)

            If e.Value = 1 Then
                e.Graphics.DrawImage(Me.ImageList1.Images("ok"), e.CellBounds.X + 17, e.CellBounds.Y + 3)
            ElseIf e.Value = -1 Then
                e.Graphics.DrawImage(Me.ImageList1.Images("error"), e.CellBounds.X + 17, e.CellBounds.Y + 3)
            End If

            e.Handled = True
        End If
    End Sub

    Private Sub btnHomepage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHomepage.Click
        Try
            ' If no browser can be started, the message still shows the address so the user can
            ' open it by hand.
            System.Diagnostics.Process.Start(LicenseSettings.WebsiteUrl)
        Catch ex As Exception
            Dim details As String = "Sorry, something's wrong. You can find the resources you need at " + LicenseSettings.WebsiteUrl
            MsgBox(details, MsgBoxStyle.Critical, LicenseSettings.ProductNameEnglish)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            System.Diagnostics.Process.Start(LicenseSettings.WebsiteUrl + "/help.html")
        Catch ex As Exception
            Dim details As String = "对不起，出什么事了。你可以找到你需要的资源在 " + LicenseSettings.WebsiteUrl
            MsgBox(details, MsgBoxStyle.Critical, LicenseSettings.ProductNameEnglish)
        End Try
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        My.Forms.frmRegisterEN.ShowDialog()
    End Sub

    Private Sub bg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Each file produces two reports: (-1, i) marks row i as current before work starts, then
        ' (i, 1) on success or (i, -1) on failure. -1 can serve as the flag because row indices
        ' are never negative.
        Dim options As ProcessingOptions = e.Argument

        For i As Integer = 0 To options.FileNames.Count - 1
            If bg.CancellationPending Then
                e.Cancel = True
                Exit For
            End If

            bg.ReportProgress(-1, i)

            Dim file As String = options.FileNames(i)
            Try
                ' The result keeps the file's path below its root, inside the save folder.
                Dim target As String = Path.Combine(options.SaveFolder, file.Substring(options.RootPaths(i).Length).TrimStart(Path.DirectorySeparatorChar))
                Dim format As ImageFormat = GetImageFormat(Path.GetExtension(file))
                ' The extension decides both the output format and the encoder, so the result
                ' keeps its original type and name.
                App.Imaging.ImageShrinker.Shrink(file, target, format, GetEncoder(format), options.MaxFileSize, options.MaxWidth, options.MaxHeight)
                bg.ReportProgress(i, 1)
            Catch ex As Exception
                errorFiles.Add(file)
                bg.ReportProgress(i, -1)
            End Try
        Next
    End Sub

    Private Sub bg_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        ' -1 selects the current row and scrolls so it sits eight rows below the top: row 20 puts
        ' row 12 first, and rows 0 to 7 leave the list at the top. Any other value is a row index
        ' whose state cell receives the result.
        Select Case e.ProgressPercentage
            Case -1
                dvImages.ClearSelection()
                dvImages.Rows(e.UserState).Selected = True

                If e.UserState >= 8 Then
                    dvImages.FirstDisplayedScrollingRowIndex = e.UserState - 8
                Else
                    dvImages.FirstDisplayedScrollingRowIndex = 0
                End If
            Case Else
                dvImages.Rows(e.ProgressPercentage).Cells("state").Value = e.UserState
        End Select

        ' Only the grid is repainted: pumping messages here would nest each next report inside
        ' this one until the stack overflows.
        dvImages.Update()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the loop ends or is cancelled. Rows skipped by a cancel keep
    ''' state 0, so closing will still warn that some images are pending.
    ''' </summary>
    Private Sub bg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        btnStart.Enabled = True
        btnClearAll.Enabled = True
        btnExit.Text = "退出"
    End Sub
End Class
End Namespace
