Imports System.IO

<Collection("ftp")>
Public Class BackupTests

    ' A backup-list entry as backup_set writes it.
    Private Shared Sub AddEntry(ByVal number As Integer, ByVal local As String, ByVal save As String, ByVal title As String)
        FtpServer.Seed("BACKUP_PATH_LIST", "BACKUP_PATH" & number, local)
        FtpServer.Seed("BACKUP_PATH_LIST_SAVE", local, save)
        FtpServer.Seed("BACKUP_PATH_LIST_TITLE", local, title)
        FtpServer.Seed("BACKUP_PATH_LIST_NOTE", local, "note " & title)
    End Sub

    ' A restore-list entry as a backup writes it.
    Private Shared Sub AddRestore(ByVal number As Integer, ByVal name As String, ByVal local As String, ByVal save As String)
        FtpServer.Seed("RESTORATION_NAME", "RESTORATION_NAME" & number, name)
        FtpServer.Seed("RESTORATION_PATH_LIST", name, local)
        FtpServer.Seed("RESTORATION_PATH_LIST_SAVE", name, save)
    End Sub

    Private Shared Sub Check(ByVal list As ListView, ByVal text As String)
        list.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = text).Checked = True
    End Sub

    Private Shared Function Texts(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    ' PathIn then backup_set add a local folder with its destination, title and note; the
    ' same path twice is refused.
    <Fact>
    Public Sub AddToTheBackupList()
        FtpServer.Reset()
        Dim local As String = Path.Combine(FtpServer.Work, "photos")
        Directory.CreateDirectory(local)
        Ui.Run(Sub(main)
                   Ui.Start()
                   For Each attempt As Integer In {1, 2}
                       Ui.Enter(Of FILE_BACKUP.PathIn)(local)
                   Next
                   Ui.OnDialog(Of FILE_BACKUP.backup_set)(Sub(d)
                                                             Assert.Equal(local, d.backup_path.Text)
                                                             Assert.Equal("/", d.TextBox2.Text)
                                                             d.TextBox3.Text = "写真"
                                                             d.TextBox1.Text = "メモ" & Environment.NewLine & "二行目"
                                                             d.OK_Button.PerformClick()
                                                         End Sub)
                   main.ToolStripButton2.PerformClick()
                   Dim row As ListViewItem = main.ListView1.Items(0)
                   Assert.Equal({local, "/", "写真"}, {row.Text, row.SubItems(1).Text, row.SubItems(2).Text})
                   main.バックアップリストに追加ToolStripMenuItem.PerformClick()
                   Assert.Equal("同じパスが存在します", Ui.Messages.Last())
                   Assert.Single(main.ListView1.Items)
               End Sub)
        Dim text As String = FtpServer.IniText()
        For Each line As String In {"BACKUP_PATH1=" & local, local & "=/", local & "=写真", local & "=メモ\n二行目"}
            Assert.Contains(line & vbCrLf, text)
        Next
    End Sub

    ' The checked entries leave SETUP.ini and the list.
    <Fact>
    Public Sub RemoveFromTheBackupList()
        FtpServer.Reset()
        AddEntry(1, "/keep", "/", "keep")
        AddEntry(2, "/drop", "/", "drop")
        Ui.Run(Sub(main)
                   Ui.Start()
                   Check(main.ListView1, "/drop")
                   main.ToolStripButton3.PerformClick()
                   Assert.Equal({"/keep"}, Texts(main.ListView1))
               End Sub)
        Assert.DoesNotContain("=/drop" & vbCrLf, FtpServer.IniText())
        Assert.DoesNotContain("/drop=/" & vbCrLf, FtpServer.IniText())
    End Sub

    ' The property dialog shows an entry's destination, title and note (its lines as lines)
    ' and rewrites them, a line added in the box kept on the note's one row, leaving one row for the path.
    <Fact>
    Public Sub EditBackupEntryProperties()
        FtpServer.Reset()
        Directory.CreateDirectory(Path.Combine(FtpServer.Root, "elsewhere"))
        AddEntry(1, "/src", "/", "old title")
        FtpServer.Seed("BACKUP_PATH_LIST_NOTE", "/src", "first\nsecond")
        EditFirstEntry(Sub(d)
                           Assert.Equal({"/", "old title"}, {d.TextBox2.Text, d.TextBox3.Text})
                           Assert.Equal({"first", "second"}, d.TextBox1.Lines)
                           d.TextBox2.Text = "/elsewhere"
                           d.TextBox3.Text = "new title"
                           d.TextBox1.AppendText(Environment.NewLine & "third")
                           d.OK_Button.PerformClick()
                       End Sub)
        Dim text As String = FtpServer.IniText()
        Assert.Contains("/src=/elsewhere" & vbCrLf, text)
        Assert.Contains("/src=new title" & vbCrLf, text)
        Assert.Contains("/src=first\nsecond\nthird" & vbCrLf, text)
        Assert.Single(text.Split({vbCrLf}, StringSplitOptions.None).Where(Function(l) l.EndsWith("=/src")))
        ' Settings that hold no password, for an anonymous login, still open the dialog.
        File.WriteAllText(FtpServer.Ini, System.Text.RegularExpressions.Regex.Replace(text, "\[PASSWORD\]\r\nPASSWORD=.*\r\n", "").Replace("USER=tester", "USER=anonymous"))
        EditFirstEntry(Sub(d)
                           Assert.Equal("/elsewhere", d.TextBox2.Text)
                           d.Cancel_Button.PerformClick()
                       End Sub)
    End Sub

    ' Starts the main window, opens the property dialog of the list's first entry from its menu,
    ' answers it with handle and waits until it is closed.
    Private Shared Sub EditFirstEntry(ByVal handle As Action(Of FILE_BACKUP.BackUpItem_property))
        Ui.Run(Sub(main)
                   Ui.Start()
                   main.ListView1.Items(0).Selected = True
                   Dim shown As FILE_BACKUP.BackUpItem_property = Nothing
                   Ui.OnDialog(Of FILE_BACKUP.BackUpItem_property)(Sub(d)
                                                                      shown = d
                                                                      handle(d)
                                                                  End Sub)
                   main.プロパティToolStripMenuItem.PerformClick()
                   Ui.WaitFor(Function() shown IsNot Nothing AndAlso shown.IsDisposed)
               End Sub)
    End Sub

    ' Each checked folder goes up with its subfolders and files into destination/NAME_date,
    ' a restore-list entry is added, the log is gone at the end, and a missing folder is reported.
    <Fact>
    Public Sub RunABackup()
        FtpServer.Reset()
        Dim local As String = Path.Combine(FtpServer.Work, "work")
        FtpServer.Put(local, "top.txt", "top")
        FtpServer.Put(Path.Combine(local, "a", "b"), "deep.txt", "deep")
        Directory.CreateDirectory(Path.Combine(FtpServer.Root, "backups"))
        AddEntry(1, local, "/backups/", "work")
        AddEntry(2, Path.Combine(FtpServer.Work, "missing"), "/backups/", "missing")
        Ui.Run(Sub(main)
                   Ui.Start()
                   Check(main.ListView1, local)
                   Check(main.ListView1, Path.Combine(FtpServer.Work, "missing"))
                   main.ToolStripButton4.PerformClick()
                   Assert.Equal("バックアップ完了", main.statusBar1.Text)
                   Assert.Single(Ui.Messages.Where(Function(m) m.StartsWith(Path.Combine(FtpServer.Work, "missing") & vbCrLf) AndAlso m.EndsWith("はローカルにフォルダが存在しないかパスが間違えています")))
                   Assert.Matches("^work_\d{14}$", main.ListView2.Items(0).Text)
               End Sub)
        Dim uploaded As String = Directory.GetDirectories(Path.Combine(FtpServer.Root, "backups")).Single()
        Assert.Equal("top", File.ReadAllText(Path.Combine(uploaded, "top.txt")))
        Assert.Equal("deep", File.ReadAllText(Path.Combine(uploaded, "a", "b", "deep.txt")))
        Dim name As String = Path.GetFileName(uploaded)
        For Each line As String In {"RESTORATION_NAME1=" & name, name & "=" & local, name & "=/backups/"}
            Assert.Contains(line & vbCrLf, FtpServer.IniText())
        Next
        Assert.Empty(Directory.GetFiles(FtpServer.Local("log")))
    End Sub

    ' The checked backups are downloaded into the chosen local folder.
    <Fact>
    Public Sub RestoreABackup()
        FtpServer.Reset()
        Dim backup As String = Path.Combine(FtpServer.Root, "work_20260101000000")
        FtpServer.Put(backup, "top.txt", "top")
        FtpServer.Put(Path.Combine(backup, "a"), "in.txt", "in")
        AddRestore(1, "work_20260101000000", "/local/work", "/")
        Ui.Run(Sub(main)
                   Ui.Start()
                   main.TabControl2.SelectedIndex = 1
                   Check(main.ListView2, "work_20260101000000")
                   Ui.ChooseFolder(FtpServer.Work)
                   main.ToolStripButton1.PerformClick()
                   Assert.Equal("ダウンロード完了", main.statusBar1.Text)
               End Sub)
        Assert.Equal("top", File.ReadAllText(Path.Combine(FtpServer.Work, "work_20260101000000", "top.txt")))
        Assert.Equal("in", File.ReadAllText(Path.Combine(FtpServer.Work, "work_20260101000000", "a", "in.txt")))
    End Sub

    ' The checked entries leave SETUP.ini and the restore list.
    <Fact>
    Public Sub RemoveFromTheRestoreList()
        FtpServer.Reset()
        AddRestore(1, "keep_20260101000000", "/keep", "/")
        AddRestore(2, "drop_20260101000000", "/drop", "/")
        Ui.Run(Sub(main)
                   Ui.Start()
                   main.TabControl2.SelectedIndex = 1
                   Check(main.ListView2, "drop_20260101000000")
                   main.ToolStripButton6.PerformClick()
                   Assert.Equal({"keep_20260101000000"}, Texts(main.ListView2))
               End Sub)
        Assert.DoesNotContain("drop_20260101000000", FtpServer.IniText())
    End Sub

    ' The toolbar buttons follow the tab and the checked items.
    <Fact>
    Public Sub ButtonsFollowTabsAndChecks()
        FtpServer.Reset()
        AddEntry(1, "/src", "/", "src")
        AddRestore(1, "src_20260101000000", "/src", "/")
        Ui.Run(Sub(main)
                   Dim states As Func(Of String) = Function() String.Concat({main.ToolStripButton1, main.ToolStripButton2, main.ToolStripButton3, main.ToolStripButton4, main.ToolStripButton6}.Select(Function(b) If(b.Enabled, "1", "0")))
                   Ui.Start()
                   Assert.Equal("01000", states())
                   main.ListView1.Items(0).Checked = True
                   Assert.Equal("01110", states())
                   main.TabControl2.SelectedIndex = 1
                   Assert.Equal("00000", states())
                   main.ListView2.Items(0).Checked = True
                   Assert.Equal("10001", states())
                   main.ListView2.Items(0).Checked = False
                   Assert.Equal("00000", states())
                   main.TabControl2.SelectedIndex = 0
                   Assert.Equal("01110", states())
               End Sub)
    End Sub

    ' Starts a backup of the checked folders, presses キャンセル once ready holds and returns the one
    ' log that is left.
    Private Shared Function CancelledBackupLog(ByVal ready As Func(Of FILE_BACKUP.ProgressBar, Boolean), ByVal ParamArray folders As String()) As String
        Dim log As String = Nothing
        Ui.Run(Sub(main)
                   Ui.Start()
                   For Each folder As String In folders
                       Check(main.ListView1, folder)
                   Next
                   Ui.OnDialog(Of FILE_BACKUP.ProgressBar)(Sub(d)
                                                              Ui.WaitFor(Function() ready(d))
                                                              d.Button1.PerformClick()
                                                          End Sub)
                   main.ToolStripButton4.PerformClick()
                   Assert.Contains("アップロードが中断されました", Ui.Messages)
                   log = File.ReadAllText(Directory.GetFiles(FtpServer.Local("log")).Single())
               End Sub)
        Return log
    End Function

    ' Starts a backup of folder, which the start offers to resume from the log.
    Private Shared Sub ResumeBackup(ByVal folder As String)
        Ui.Run(Sub(main)
                   Ui.Start()
                   Check(main.ListView1, folder)
                   main.ToolStripButton4.PerformClick()
                   Assert.Contains("前回の続きからバックアップを開始しますか？", Ui.Messages)
                   Assert.Equal("バックアップ完了", main.statusBar1.Text)
               End Sub)
    End Sub

    ' キャンセル stops the backup before its next item and rewrites the log; the resume that
    ' start offers uploads only what is left.
    <Fact>
    Public Sub CancelledBackupResumesWithWhatIsLeft()
        FtpServer.Reset()
        Dim local As String = Path.Combine(FtpServer.Work, "many")
        For n As Integer = 1 To 60
            FtpServer.Put(local, String.Format("f{0:000}.txt", n), n.ToString())
        Next
        AddEntry(1, local, "/", "many")
        Dim log As String = CancelledBackupLog(Function(d) d.Button1.Enabled AndAlso Directory.GetDirectories(FtpServer.Root, "many_*").Any(Function(f) Directory.GetFiles(f).Length >= 5), local)
        Dim uploaded As String = Directory.GetDirectories(FtpServer.Root, "many_*").Single()
        Dim done As String() = Directory.GetFiles(uploaded)
        Assert.InRange(done.Length, 1, 59)
        Assert.Contains("1," & Path.Combine(local, Path.GetFileName(done(0))) & vbCrLf, log)
        Assert.Contains("0," & Path.Combine(local, "f060.txt") & vbCrLf, log)
        ' A file the cancelled run uploaded is removed on the server: the resume must not send it again.
        File.Delete(done(0))
        ResumeBackup(local)
        Assert.Equal(59, Directory.GetFiles(uploaded).Length)
        Assert.False(File.Exists(done(0)))
        Assert.Equal("60", File.ReadAllText(Path.Combine(uploaded, "f060.txt")))
        Assert.Empty(Directory.GetFiles(FtpServer.Local("log")))
    End Sub

    ' A cancel as the second row starts: the first row is done, the second row's log stays
    ' whole (its subfolder's files under their folders) and the resume puts them in place.
    <Fact>
    Public Sub CancelBetweenRowsKeepsTheNextRowsLog()
        FtpServer.Reset()
        Dim first As String = Path.Combine(FtpServer.Work, "first")
        Dim second As String = Path.Combine(FtpServer.Work, "second")
        FtpServer.Put(first, "one.txt")
        FtpServer.Put(Path.Combine(second, "a", "b"), "deep.txt", "deep")
        AddEntry(1, first, "/", "first")
        AddEntry(2, second, "/", "second")
        Dim log As String = CancelledBackupLog(Function(d) d.Label1.Text.StartsWith(second), first, second)
        Assert.StartsWith("0," & second & vbCrLf, log)
        Assert.DoesNotContain(vbCrLf & "1,", log)
        ResumeBackup(second)
        Assert.Single(Directory.GetFiles(Directory.GetDirectories(FtpServer.Root, "first_*").Single()))
        Assert.Equal("deep", File.ReadAllText(Path.Combine(Directory.GetDirectories(FtpServer.Root, "second_*").Single(), "a", "b", "deep.txt")))
    End Sub
End Class
