Imports System.IO
Imports System.Drawing.Imaging

''' <summary>
''' Covers listing images into the dvImages grid and the buttons that remove rows, in both window
''' editions.
''' </summary>
Public Class ListTests
    ''' <summary>
    ''' The two editions name their row builder differently, so each case passes in the method name.
    ''' </summary>
    <Theory>
    <InlineData("App.Forms.frmMainEN", "AddImageIntoList")>
    <InlineData("App.Forms.frmMain", "addRow")>
    Public Sub FolderImagesAreListedWithTheirSizesAndRoot(ByVal window As String, ByVal rowBuilder As String)
        Dim folder As String = NewFolder()
        MakeImage(Path.Combine(folder, "a.png"), 40, 30, ImageFormat.Png)
        MakeImage(Path.Combine(folder, "sub", "b.jpg"), 20, 10, ImageFormat.Jpeg)
        ' x.jpg has an image extension but holds text, so it shows what a row looks like for a
        ' file that can't be read as an image.
        File.WriteAllText(Path.Combine(folder, "sub", "x.jpg"), "not an image")

        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   Dim grid As DataGridView = Part(f, "dvImages")
                   For Each file As String In My.Computer.FileSystem.GetFiles(folder, FileIO.SearchOption.SearchAllSubDirectories, "*.jpg", "*.png")
                       ' Arguments are evaluated left to right, so RowCount is read before the
                       ' call; the row builder must therefore return the index of the row it adds,
                       ' 0 for the first file.
                       Assert.Equal(grid.RowCount, Invoke(f, rowBuilder, file, folder))
                   Next

                   ' Rows are sorted by path because the order in which GetFiles yields files is
                   ' not fixed.
                   Dim rows = grid.Rows.Cast(Of DataGridViewRow)().OrderBy(Function(r) CStr(r.Cells("fileName").Value)).ToList()
                   Assert.Equal({Path.Combine(folder, "a.png"), Path.Combine(folder, "sub", "b.jpg"), Path.Combine(folder, "sub", "x.jpg")}, rows.Select(Function(r) CStr(r.Cells("fileName").Value)))
                   ' Readable images show "W x H" and the unreadable file gets an empty size, yet
                   ' its 12 bytes still show as "1 KB".
                   Assert.Equal({"40 x 30", "20 x 10", ""}, rows.Select(Function(r) CStr(r.Cells("imageSize").Value)))
                   Assert.Equal("1 KB", rows(2).Cells("fileSize").Value)
                   ' Every new row starts in state 0 and keeps the root it was given.
                   Assert.All(rows, Sub(r)
                                        Assert.Equal(0, r.Cells("state").Value)
                                        Assert.Equal(folder, r.Cells("root").Value)
                                    End Sub)
                   f.Dispose()
               End Sub)
    End Sub

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub ListUpkeepAsksFirst(ByVal window As String)
        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   Dim grid As DataGridView = Part(f, "dvImages")
                   For Each state As Integer In {1, 0, -1, 1}
                       ' Rows file0 to file3 get states 1, 0, -1 and 1, with cells in the order
                       ' fileName, fileSize, imageSize, state, root.
                       grid.Rows.Add("file" & grid.RowCount, "1 KB", "1 x 1", state, "root")
                   Next

                   Using answerer As New Answerer(DialogResult.Yes)
                       grid.ClearSelection()
                       grid.Rows(1).Selected = True
                       ' Removing the selection drops only file1, the one selected row.
                       Part(f, "btnRemoveSelected").PerformClick()
                       Assert.Equal({"file0", "file2", "file3"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value))

                       ' Remove finished drops the two rows in state 1 and keeps file2, whose
                       ' state is -1.
                       Part(f, "btnRemoveFinished").PerformClick()
                       Assert.Equal({"file2"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value))

                       answerer.Answer = DialogResult.No
                       ' Answering No to Clear all keeps the row and Yes empties the grid; all
                       ' four actions ask first, which gives the four messages.
                       Part(f, "btnClearAll").PerformButtonClick()
                       Assert.Equal(1, grid.RowCount)
                       answerer.Answer = DialogResult.Yes
                       Part(f, "btnClearAll").PerformButtonClick()
                       Assert.Equal(0, grid.RowCount)
                       Assert.Equal(4, answerer.Messages.Count)
                   End Using
                   f.Dispose()
               End Sub)
    End Sub

    ''' <summary>
    ''' setfsuid changes the identity this thread uses for file access and returns the previous one,
    ''' which is restored after the click.
    ''' </summary>
    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function setfsuid(ByVal uid As Integer) As Integer
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function chmod(ByVal path As String, ByVal mode As Integer) As Integer
    End Function

    <Theory>
    <InlineData("App.Forms.frmMainEN")>
    <InlineData("App.Forms.frmMain")>
    Public Sub AddFolderReportsASubfolderItCantRead(ByVal window As String)
        Dim folder As String = NewFolder(), locked As String = Path.Combine(folder, "locked")
        MakeImage(Path.Combine(folder, "a.png"), 10, 10, ImageFormat.Png)
        Directory.CreateDirectory(locked)
        ' Mode 0 removes every permission from the subfolder, so an ordinary account can't list
        ' it.
        chmod(locked, 0)

        Ui.Run(Sub()
                   Dim f As Form = Open(window)
                   Using answerer As New Answerer(DialogResult.OK) With {.Folder = folder}
                       ' This thread reads files as an ordinary account does: root could read them all.
                       Dim own As Integer = setfsuid(65534)
                       Try
                           Part(f, "btnAddFolder").PerformClick()
                       Finally
                           setfsuid(own)
                       End Try
                       ' Exactly one message is shown and it names the locked folder; Start stays
                       ' usable afterwards.
                       Assert.Contains(locked, Assert.Single(answerer.Messages))
                   End Using
                   Assert.True(Part(f, "btnStart").Enabled)
                   f.Dispose()
               End Sub)
    End Sub
End Class
