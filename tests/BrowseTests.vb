Imports System.IO

''' <summary>
''' Sharing the "ftp" collection with BackupTests keeps xUnit from running these tests in parallel
''' with the backup tests, since both drive the same FtpServer folders and settings file.
''' </summary>
<Collection("ftp")>
Public Class BrowseTests

    ' With saved settings the start connects, lists the start folder and logs the FTP
    ' conversation.
    <Fact>
    Public Sub StartListsTheFolderAndLogsTheConversation()
        FtpServer.Reset()
        Directory.CreateDirectory(Path.Combine(FtpServer.Root, "docs"))
        ' The four characters of content make the file four bytes long, which the size column has
        ' to show as "4".
        FtpServer.Put(FtpServer.Root, "a.txt", "1234")
        Ui.Run(Sub(main)
                   Ui.Start()
                   Assert.Equal("接続成功", main.statusBar1.Text)
                   ' Rows are keyed by their name, so each name in the listing must be unique.
                   ' Column 2 holds the permission text and column 3 the size, which folders show
                   ' as "<dir>".
                   Dim rows = main.lviFolder.Items.Cast(Of ListViewItem).ToDictionary(Function(i) i.Text)
                   Assert.Equal("<dir>", rows("docs").SubItems(3).Text)
                   Assert.Equal("-rw-r--r--", rows("a.txt").SubItems(2).Text)
                   Assert.Equal("4", rows("a.txt").SubItems(3).Text)
                   Dim log As String = main.RichTextBox1.Text
                   ' The client's message events end each line with vbCrLf. Dropping the carriage
                   ' returns lets these checks match on line feeds alone.
                   Assert.Contains("USER tester" & vbLf, log.Replace(vbCr, ""))
                   ' Line feeds on both sides make this match EPSV only as a whole line of its
                   ' own.
                   Assert.Contains(vbLf & "EPSV" & vbLf, log.Replace(vbCr, ""))
                   ' The sent USER command should be coloured blue. The reply code 230, which FTP
                   ' uses for a successful login, should stay black, so the log tells sent lines
                   ' from received ones.
                   main.RichTextBox1.Select(log.IndexOf("USER tester"), 4)
                   Assert.Equal(Color.Blue.ToArgb(), main.RichTextBox1.SelectionColor.ToArgb())
                   main.RichTextBox1.Select(log.IndexOf("230"), 3)
                   Assert.Equal(Color.Black.ToArgb(), main.RichTextBox1.SelectionColor.ToArgb())
               End Sub)
    End Sub

    ''' <summary>
    ''' Gives Nothing when no row has that name, so tests can check that a row is absent as well as
    ''' present.
    ''' </summary>
    Private Shared Function Row(ByVal main As FILE_BACKUP.Form1, ByVal name As String) As ListViewItem
        Return main.lviFolder.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = name)
    End Function

    ''' <summary>
    ''' Sets Selected on every row, not only the named ones. Any selection left from an earlier step
    ''' is cleared, so the double-click or menu action works on exactly these names.
    ''' </summary>
    Private Shared Sub SelectOnly(ByVal main As FILE_BACKUP.Form1, ByVal ParamArray names As String())
        For Each item As ListViewItem In main.lviFolder.Items
            item.Selected = names.Contains(item.Text)
        Next
    End Sub

    ' A double-click enters a folder, the up button goes back, and it is disabled at /home/.
    <Fact>
    Public Sub BrowseIntoAFolderAndBackUp()
        ' The start folder here is /home, and the address box shows it with a trailing slash. The
        ' up button must be disabled in that folder.
        FtpServer.Reset("/home")
        ' Putting a file two levels down creates the folder "sub" as well. That gives the start
        ' folder a row to double-click and a file to find inside it.
        FtpServer.Put(Path.Combine(FtpServer.Root, "home", "sub"), "inner.txt")
        Ui.Run(Sub(main)
                   Ui.Start()
                   Assert.Equal("/home/", main.TextBox1.Text)
                   Assert.False(main.ToolStripButton5.Enabled)
                   SelectOnly(main, "sub")
                   ' The double-click is raised on the list view itself and acts on the row
                   ' SelectOnly left selected.
                   Ui.Raise(main.lviFolder, "OnDoubleClick", EventArgs.Empty)
                   Assert.Equal("/home/sub/", main.TextBox1.Text)
                   Assert.NotNull(Row(main, "inner.txt"))
                   Assert.True(main.ToolStripButton5.Enabled)
                   main.ToolStripButton5.PerformClick()
                   Assert.Equal("/home/", main.TextBox1.Text)
                   Assert.NotNull(Row(main, "sub"))
                   Assert.False(main.ToolStripButton5.Enabled)
               End Sub)
    End Sub

    ' A double-click on a file downloads it into TMP and opens it; with no associated
    ' program the extension is named.
    <Fact>
    Public Sub OpenARemoteFile()
        FtpServer.Reset()
        ' The made-up extension .xyz has no program associated with it, so opening the file ends
        ' in the message checked below.
        FtpServer.Put(FtpServer.Root, "note.xyz", "remote text")
        Ui.Run(Sub(main)
                   Ui.Start()
                   SelectOnly(main, "note.xyz")
                   Ui.Raise(main.lviFolder, "OnDoubleClick", EventArgs.Empty)
                   Assert.Equal("remote text", File.ReadAllText(Path.Combine(FtpServer.Local("TMP"), "note.xyz")))
                   Assert.Contains("拡張子.xyzは関連付けられていません", Ui.Messages)
               End Sub)
    End Sub

    ' A dropped file goes into the current folder after a confirmation; a dropped folder
    ' goes up like a backup, into a dated folder.
    <Fact>
    Public Sub UploadByDragAndDrop()
        FtpServer.Reset()
        Dim upload As String = FtpServer.Put(FtpServer.Work, "up.txt", "local text")
        FtpServer.Put(Path.Combine(FtpServer.Work, "tree", "deep"), "d.txt", "deep text")
        Ui.Run(Sub(main)
                   Ui.Start()
                   For Each dropped As String In {upload, Path.Combine(FtpServer.Work, "tree")}
                       ' A FileDrop data object carries an array of paths, as a drop from the file
                       ' manager does. Each drop here carries a single path: first the file, then
                       ' the folder.
                       Dim data As New DataObject(DataFormats.FileDrop, New String() {dropped})
                       Ui.Raise(main.lviFolder, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                   Next
                   ' Each drop asks for its own confirmation, so the two drops must give exactly
                   ' two such messages.
                   Assert.Equal(2, Ui.Messages.Where(Function(m) m.EndsWith("をアップロードしてよろしですか？")).Count())
               End Sub)
        Assert.Equal("local text", File.ReadAllText(Path.Combine(FtpServer.Root, "up.txt")))
        Dim uploaded As String = Directory.GetDirectories(FtpServer.Root, "tree_*").Single()
        ' The uploaded folder's name is the dropped folder's name followed by an underscore and 14
        ' digits.
        Assert.Matches("tree_\d{14}$", uploaded)
        Assert.Equal("deep text", File.ReadAllText(Path.Combine(uploaded, "deep", "d.txt")))
    End Sub

    ' The context menu creates a folder in the current folder.
    <Fact>
    Public Sub CreateARemoteFolder()
        FtpServer.Reset()
        Ui.Run(Sub(main)
                   Ui.Start()
                   ' The name for the directory_create dialog is queued before the menu click that
                   ' opens the dialog.
                   Ui.Enter(Of FILE_BACKUP.directory_create)("made")
                   main.ディレクトリ作成ToolStripMenuItem.PerformClick()
                   Assert.Equal("ディレクトリを作成しました", main.statusBar1.Text)
                   Assert.NotNull(Row(main, "made"))
               End Sub)
        Assert.True(Directory.Exists(Path.Combine(FtpServer.Root, "made")))
    End Sub

    ' The Rename dialog renames the selected file or folder.
    <Fact>
    Public Sub RenameAFileAndAFolder()
        FtpServer.Reset()
        FtpServer.Put(FtpServer.Root, "old.txt", "kept")
        FtpServer.Put(Path.Combine(FtpServer.Root, "olddir"), "in.txt")
        Ui.Run(Sub(main)
                   Ui.Start()
                   ' The file is renamed first and then the folder, and the message check below
                   ' depends on that order.
                   For Each pair As String() In {New String() {"old.txt", "new.txt"}, New String() {"olddir", "newdir"}}
                       SelectOnly(main, pair(0))
                       ' The handler is registered again on each pass, before the click that shows
                       ' the Rename dialog.
                       Ui.OnDialog(Of FILE_BACKUP.Rename)(Sub(d)
                                                             Assert.Equal(pair(0), d.TextBox1.Text)
                                                             d.TextBox1.Text = pair(1)
                                                             d.OK_Button.PerformClick()
                                                         End Sub)
                       main.名称変更ToolStripMenuItem.PerformClick()
                   Next
                   ' The messages must equal exactly these two. Renaming therefore shows no
                   ' confirmation beyond the one result message per item.
                   Assert.Equal({"ファイル名を変更しました", "フォルダ名を変更しました"}, Ui.Messages)
               End Sub)
        Assert.Equal("kept", File.ReadAllText(Path.Combine(FtpServer.Root, "new.txt")))
        Assert.True(File.Exists(Path.Combine(FtpServer.Root, "newdir", "in.txt")))
        Assert.False(File.Exists(Path.Combine(FtpServer.Root, "old.txt")))
        Assert.False(Directory.Exists(Path.Combine(FtpServer.Root, "olddir")))
    End Sub

    ' The selected files and folders, with all they hold, are deleted after a confirmation.
    <Fact>
    Public Sub DeleteFilesAndFolders()
        FtpServer.Reset()
        FtpServer.Put(FtpServer.Root, "gone.txt")
        ' The folder holds nested subfolders as well as a file of its own, so deleting it has to
        ' clear everything beneath it.
        FtpServer.Put(Path.Combine(FtpServer.Root, "gonedir", "a", "b"), "x.txt")
        FtpServer.Put(Path.Combine(FtpServer.Root, "gonedir"), "y.txt")
        FtpServer.Put(FtpServer.Root, "stays.txt")
        Ui.Run(Sub(main)
                   Ui.Start()
                   SelectOnly(main, "gone.txt", "gonedir")
                   main.削除ToolStripMenuItem.PerformClick()
                   ' The count in the prompt is the 2 selected rows, not the files inside the
                   ' folder.
                   Assert.Contains("2個のアイテムを削除してもよろしいですか？", Ui.Messages)
                   Assert.Null(Row(main, "gonedir"))
               End Sub)
        ' After the delete, the root must hold nothing but the file that was not selected.
        Assert.Equal({"stays.txt"}, Directory.GetFileSystemEntries(FtpServer.Root).Select(Function(p) Path.GetFileName(p)))
    End Sub

    ' The selected items are downloaded into the chosen local folder.
    <Fact>
    Public Sub DownloadIntoAChosenFolder()
        FtpServer.Reset()
        FtpServer.Put(FtpServer.Root, "one.txt", "1")
        FtpServer.Put(Path.Combine(FtpServer.Root, "dir", "sub"), "two.txt", "2")
        FtpServer.Put(Path.Combine(FtpServer.Root, "dir"), "three.txt", "3")
        Ui.Run(Sub(main)
                   Ui.Start()
                   SelectOnly(main, "one.txt", "dir")
                   ' The chosen folder is queued before the menu click, so the folder dialog is
                   ' answered with Work.
                   Ui.ChooseFolder(FtpServer.Work)
                   main.ダウンロードToolStripMenuItem.PerformClick()
                   Assert.Equal("ダウンロード完了", main.statusBar1.Text)
               End Sub)
        ' A selected file lands directly in the chosen folder. A selected folder keeps its name
        ' and inner structure there.
        Assert.Equal("1", File.ReadAllText(Path.Combine(FtpServer.Work, "one.txt")))
        Assert.Equal("2", File.ReadAllText(Path.Combine(FtpServer.Work, "dir", "sub", "two.txt")))
        Assert.Equal("3", File.ReadAllText(Path.Combine(FtpServer.Work, "dir", "three.txt")))
        ' A finished download leaves no log in log_dl.
        Assert.Empty(Directory.GetFiles(FtpServer.Local("log_dl")))
    End Sub

    ' A cancelled download leaves its log in log_dl; the next download offers to
    ' resume it and fetches what is left.
    <Fact>
    Public Sub CancelledDownloadResumes()
        FtpServer.Reset()
        ' The format "00" gives the names f01 to f40, and each file holds its own number as text.
        For n As Integer = 1 To 40
            FtpServer.Put(Path.Combine(FtpServer.Root, "big"), String.Format("f{0:00}.txt", n), n.ToString())
        Next
        Dim target As String = Path.Combine(FtpServer.Work, "big")
        Ui.Run(Sub(main)
                   Ui.Start()
                   SelectOnly(main, "big")
                   Ui.ChooseFolder(FtpServer.Work)
                   Ui.OnDialog(Of FILE_BACKUP.ProgressBar)(Sub(d)
                                                              ' The cancel button is pressed only once it is
                                                              ' enabled and at least 3 files have arrived. The
                                                              ' download is then partly done, so it can neither be
                                                              ' empty nor complete at the cancel.
                                                              Ui.WaitFor(Function() d.Button1.Enabled AndAlso Directory.Exists(target) AndAlso Directory.GetFiles(target).Length >= 3)
                                                              d.Button1.PerformClick()
                                                          End Sub)
                   main.ダウンロードToolStripMenuItem.PerformClick()
                   Assert.Contains("ダウンロードを終了しました", Ui.Messages)
                   ' The cancelled download has to have stopped short of the 40 files, with at
                   ' least one already fetched.
                   Assert.InRange(Directory.GetFiles(target).Length, 1, 39)
                   Assert.Single(Directory.GetFiles(FtpServer.Local("log_dl")))
                   ' The second download uses the same selection and meets the log left by the
                   ' first. Its resume prompt has the same text as the backup's.
                   main.ダウンロードToolStripMenuItem.PerformClick()
                   Assert.Contains("前回の続きからバックアップを開始しますか？", Ui.Messages)
               End Sub)
        ' After the resume, all 40 files are present, and the last one holds "40".
        Assert.Equal(40, Directory.GetFiles(target).Length)
        Assert.Equal("40", File.ReadAllText(Path.Combine(target, "f40.txt")))
        Assert.Empty(Directory.GetFiles(FtpServer.Local("log_dl")))
    End Sub
End Class
