Imports System.IO

''' <summary>
''' Each test starts the program's main window against the shared local FTP server and checks what
''' the user would see and what lands in SETUP.ini. Every test first calls FtpServer.Reset, which
''' empties the server root, the work folder, log, log_dl and TMP and rewrites SETUP.ini. The test
''' then drives Form1 through Ui.Run, queuing dialog handlers before the action that opens those
''' dialogs. The "ftp" collection runs these tests one at a time, since they all share SETUP.ini,
''' the TMP folder and port 21.
''' </summary>
<Collection("ftp")>
Public Class StartTests

    ' The main window loads its resources, both image-list images among them.
    <Fact>
    Public Sub MainWindowLoadsItsImages()
        ' With no Ui.Start call, the window is built but never shown, so these checks cover only
        ' what construction loads and not Form1_Load.
        FtpServer.Reset()
        Ui.Run(Sub(main)
                   Assert.Equal(2, main.imageList1.Images.Count)
                   Assert.NotNull(main.Icon)
                   Assert.NotNull(main.ToolStripButton5.Image)
               End Sub)
    End Sub

    ' The shipped SETUP.ini leads to the setup screen; a refused login keeps it open; the
    ' right settings are saved, SETUP becomes 1 and the start folder is listed over one login.
    <Fact>
    Public Sub FirstStartRunsTheSetup()
        FtpServer.Reset()
        ' The path climbs four folders up to the source tree and overwrites the SETUP.ini that
        ' Reset just wrote, so the program sees the shipped settings; the folders Reset emptied
        ' stay empty.
        File.Copy(Path.Combine(Directory.GetCurrentDirectory(), "..", "..", "..", "..", "src", "SETUP.ini"), FtpServer.Ini, True)
        FtpServer.Put(FtpServer.Root, "a.txt")
        Ui.Run(Sub(main)
                   ' The three logons are queued in order, and Poll gives each SET_UP dialog the
                   ' first queued handler, so the dialogs get an empty user, then a wrong
                   ' password, then the right pair; this is where the two failure messages counted
                   ' below come from.
                   For Each logon As String() In {({"", FtpServer.Password}), ({FtpServer.User, "wrong"}), ({FtpServer.User, FtpServer.Password})}
                       Dim typed As String() = logon
                       Ui.OnDialog(Of FILE_BACKUP.SET_UP)(Sub(d)
                                                             d.ホスト.Text = "127.0.0.1"
                                                             d.ユーザー.Text = typed(0)
                                                             d.パスワード.Text = typed(1)
                                                             d.TextBox1.Text = "/"
                                                             d.OK.PerformClick()
                                                         End Sub)
                   Next
                   ' The handlers must be queued before Start because the setup dialogs open while
                   ' Form1_Load runs.
                   Ui.Start()
                   Assert.Equal("接続設定画面に進みます", Ui.Messages(0))
                   Assert.Equal(2, Ui.Messages.Where(Function(m) m = "接続に失敗しました" & vbCrLf & vbCrLf & "設定情報を見直してください").Count())
                   Assert.Contains("設定を変更しました", Ui.Messages)
                   Assert.Equal("接続成功", main.statusBar1.Text)
                   Assert.Equal("a.txt", main.lviFolder.Items(0).Text)
                   ' "USER tester" appearing exactly once in RichTextBox1 shows that saving the
                   ' settings and listing the start folder shared one login.
                   Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(main.RichTextBox1.Text, "USER " & FtpServer.User).Count)
               End Sub)
        Dim text As String = FtpServer.IniText()
        For Each line As String In {"SETUP=1", "BACKUP_PLACE=127.0.0.1", "USER=tester", "PATH=/"}
            Assert.Contains(line & vbCrLf, text)
        Next
        ' Substring(9) skips the nine characters of "PASSWORD=", and the rest is decrypted with
        ' the same key Reset encrypts with.
        Dim saved As String = text.Split({vbCrLf}, StringSplitOptions.None).Single(Function(l) l.StartsWith("PASSWORD=")).Substring(9)
        Assert.Equal(FtpServer.Password, FILE_BACKUP.SET_UP.DecryptString(saved, "YOUR_ENCRYPTION_KEY"))
    End Sub

    ' A refused login with saved settings says so, then opens the setup screen.
    <Fact>
    Public Sub FailedStartOpensTheSetup()
        FtpServer.Reset()
        ' Only the user is swapped, so the server refuses the login while every other setting
        ' stays valid.
        File.WriteAllText(FtpServer.Ini, FtpServer.IniText().Replace("USER=tester", "USER=nobody"))
        Dim setupShown As Boolean = False
        Ui.Run(Sub(main)
                   Ui.OnDialog(Of FILE_BACKUP.SET_UP)(Sub(d)
                                                         setupShown = True
                                                         d.キャンセル.PerformClick()
                                                     End Sub)
                   Ui.Start()
                   ' Single also proves that cancelling the setup screen shows no further message
                   ' box.
                   Assert.Equal("接続に失敗しました。" & vbCrLf & "設定情報が間違えているか、インターネットに接続していません", Ui.Messages.Single())
                   Assert.Equal("接続失敗", main.statusBar1.Text)
               End Sub)
        Assert.True(setupShown)
    End Sub

    ' The settings menu opens the setup screen with the current values; OK saves the change.
    <Fact>
    Public Sub ChangeTheSettings()
        FtpServer.Reset()
        Directory.CreateDirectory(Path.Combine(FtpServer.Root, "docs"))
        Ui.Run(Sub(main)
                   Ui.Start()
                   Ui.OnDialog(Of FILE_BACKUP.SET_UP)(Sub(d)
                                                         ' The dialog must show the values Reset wrote, with
                                                         ' the password already decrypted.
                                                         Assert.Equal({"127.0.0.1", FtpServer.User, FtpServer.Password, "/"}, {d.ホスト.Text, d.ユーザー.Text, d.パスワード.Text, d.TextBox1.Text})
                                                         d.TextBox1.Text = "/docs"
                                                         d.OK.PerformClick()
                                                     End Sub)
                   main.バックアップ設定ToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Contains("PATH=/docs" & vbCrLf, FtpServer.IniText())
    End Sub

    ' Closing the main window empties TMP.
    <Fact>
    Public Sub CloseEmptiesTmp()
        FtpServer.Reset()
        ' One file sits at the top of TMP and one sits two folders deep, so emptying TMP has to
        ' reach subfolders too.
        FtpServer.Put(FtpServer.Local("TMP"), "opened.txt")
        FtpServer.Put(Path.Combine(FtpServer.Local("TMP"), "dir", "sub"), "inner.txt")
        Ui.Run(Sub(main)
                   Ui.Start()
                   main.Close()
               End Sub)
        Assert.Empty(Directory.GetFileSystemEntries(FtpServer.Local("TMP")))
    End Sub
End Class
