Imports System.IO
Imports System.Reflection

' The checks and error paths the jobs rest on.
<Collection("ftp")>
Public Class RuleTests

    ' PathIn refuses an empty path and a missing folder and stays open.
    <Fact>
    Public Sub PathInRefusesEmptyAndMissingFolders()
        FtpServer.Reset()
        Ui.Run(Sub(main)
                   Ui.Start()
                   For Each typed As String In {"", Path.Combine(FtpServer.Work, "nothing")}
                       Ui.Enter(Of FILE_BACKUP.PathIn)(typed)
                   Next
                   Ui.OnDialog(Of FILE_BACKUP.PathIn)(Sub(d) d.Cancel_Button.PerformClick())
                   main.ToolStripButton2.PerformClick()
                   Assert.Equal({"バックアップ対象ディレクトリを選択してください", "フォルダが存在しません"}, Ui.Messages)
                   Assert.Empty(main.ListView1.Items)
               End Sub)
    End Sub

    ' backup_set refuses a destination that doesn't exist on the server and writes nothing.
    <Fact>
    Public Sub BackupSetRefusesAMissingDestination()
        FtpServer.Reset()
        Ui.Run(Sub(main)
                   Ui.Start()
                   Ui.Enter(Of FILE_BACKUP.PathIn)(FtpServer.Work)
                   Ui.OnDialog(Of FILE_BACKUP.backup_set)(Sub(d)
                                                             d.TextBox2.Text = "/missing"
                                                             d.OK_Button.PerformClick()
                                                         End Sub)
                   Ui.OnDialog(Of FILE_BACKUP.backup_set)(Sub(d) d.Cancel_Button.PerformClick())
                   main.ToolStripButton2.PerformClick()
                   Assert.Contains("保存先が存在しません", Ui.Messages)
                   Assert.Empty(main.ListView1.Items)
               End Sub)
        Assert.DoesNotContain("BACKUP_PATH_LIST", FtpServer.IniText())
    End Sub

    ' directory_create refuses an empty name; Form1 refuses forbidden characters and an existing
    ' name; the Rename dialog's forbidden characters are refused too.
    <Fact>
    Public Sub FolderNamesAreChecked()
        FtpServer.Reset()
        Directory.CreateDirectory(Path.Combine(FtpServer.Root, "taken"))
        Ui.Run(Sub(main)
                   Ui.Start()
                   For Each typed As String In {"", "a/b"}
                       Ui.Enter(Of FILE_BACKUP.directory_create)(typed)
                   Next
                   main.ディレクトリ作成ToolStripMenuItem.PerformClick()
                   Ui.Enter(Of FILE_BACKUP.directory_create)("taken")
                   main.ディレクトリ作成ToolStripMenuItem.PerformClick()
                   main.lviFolder.Items(0).Selected = True
                   Ui.Enter(Of FILE_BACKUP.Rename)("x/y")
                   main.名称変更ToolStripMenuItem.PerformClick()
                   Assert.Equal({"フォルダ名を入力してください", "使用禁止文字が使用されています", "同じディレクトリ名が存在します", "使用禁止文字が使用されています"}, Ui.Messages)
               End Sub)
        Assert.Equal({"taken"}, Directory.GetFileSystemEntries(FtpServer.Root).Select(Function(p) Path.GetFileName(p)))
    End Sub

    ' GetSectionName lists a section's keys and gives Nothing for a missing section, which every
    ' caller tests for.
    <Fact>
    Public Sub GetSectionNameListsKeysOrNothing()
        FtpServer.Reset()
        FtpServer.Seed("RESTORATION_NAME", "RESTORATION_NAME1", "a")
        FtpServer.Seed("RESTORATION_NAME", "RESTORATION_NAME2", "b")
        Dim ini As New FILE_BACKUP.IniFileHandler("SETUP.ini")
        Assert.Equal({"RESTORATION_NAME1", "RESTORATION_NAME2"}, ini.GetSectionName("RESTORATION_NAME"))
        Assert.Null(ini.GetSectionName("BACKUP_PATH_LIST"))
    End Sub

    ' A restore whose backup is gone from the server says so and downloads nothing.
    <Fact>
    Public Sub RestoreOfAMissingBackupIsRefused()
        FtpServer.Reset()
        FtpServer.Seed("RESTORATION_NAME", "RESTORATION_NAME1", "gone_20260101000000")
        FtpServer.Seed("RESTORATION_PATH_LIST_SAVE", "gone_20260101000000", "/")
        Ui.Run(Sub(main)
                   Ui.Start()
                   main.TabControl2.SelectedIndex = 1
                   main.ListView2.Items(0).Checked = True
                   main.ToolStripButton1.PerformClick()
                   Assert.Equal({"FTPサーバにフォルダが存在しません"}, Ui.Messages)
               End Sub)
        Assert.Empty(Directory.GetFileSystemEntries(FtpServer.Work))
    End Sub

    ' Downloads write only strictly below the chosen folder.
    <Fact>
    Public Sub DownloadsStayInsideTheChosenFolder()
        Ui.Run(Sub(main)
                   Dim bar As New FILE_BACKUP.ProgressBar With {.DLP = FtpServer.Work}
                   Dim inside As MethodInfo = GetType(FILE_BACKUP.ProgressBar).GetMethod("IsInsideDownloadFolder", BindingFlags.NonPublic Or BindingFlags.Instance)
                   Assert.True(inside.Invoke(bar, {FtpServer.Work & "\a\b.txt"}))
                   Assert.False(inside.Invoke(bar, {FtpServer.Work & "\..\b.txt"}))
                   Assert.False(inside.Invoke(bar, {FtpServer.Work & "-sibling\b.txt"}))
                   Assert.False(inside.Invoke(bar, {FtpServer.Work}))
               End Sub)
    End Sub
End Class
