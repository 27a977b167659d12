Imports TKFP.Net, TKFP.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Main window of an FTP backup tool. On load it reads SETUP.ini, logs in to the FTP server named
''' there, and then lets the user browse the remote folder in lviFolder. It also keeps a backup list
''' (ListView1) and a restore list (ListView2), both stored in the INI file, and hands upload,
''' download and delete jobs to the ProgressBar dialog as path arrays. All remote work goes through
''' the one FtpClient and the CurrentDirectory it browses, so Connect must set both before the
''' browsing and list handlers can reach the server.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Created anew on every Connect call and set back to Nothing when the server refuses the
    ''' login; the drag-drop and parent-folder handlers test it for Nothing before using it.
    ''' </summary>
    Private FtpClient As FtpClient
    ''' <summary>
    ''' Remote folder shown in lviFolder. Child paths are built by appending a name straight to its
    ''' FullName, with no separator added, so the code relies on FullName ending with a slash, as
    ''' the "/home/" test in ShowFolder also assumes.
    ''' </summary>
    Private CurrentDirectory As DirectoryInfo
    ''' <summary>
    ''' Host, login name and decrypted password read from SETUP.ini in Form1_Load; Connect builds
    ''' its logon from them, and the settings menu copies them into the SET_UP dialog.
    ''' </summary>
    Public target, user, password As String
    Private default_path As String = System.IO.Directory.GetCurrentDirectory()
    Private default_currentdirectory As String = System.IO.Directory.GetCurrentDirectory()
    ''' <summary>
    ''' Remote folder opened first after login, read from the PATH entry of SETUP.ini.
    ''' </summary>
    Private Defaultarea As String

    'iniファイルから値を取得してログイン作業
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each setting is read with "*" as the default, so a missing entry yields the literal "*".
        ' The SETUP flag picks the flow: "0" sends the user to the setup dialog first, any other
        ' value tries a login at once.
        Dim ini_handler As IniFileHandler = New IniFileHandler("SETUP.ini")
        ' Stored in an Integer and later compared with the strings "0" and "1", which Visual Basic
        ' converts between; a non-numeric entry such as the "*" default makes this assignment
        ' throw.
        Dim setup_valid As Integer = ini_handler("SETUP", "SETUP", "*")
        target = ini_handler("BACKUP_PLACE", "BACKUP_PLACE", "*")
        user = ini_handler("USER", "USER", "*")
        Try
            ' The stored password is the Base64 DES text produced by EncryptString with the same
            ' key text; text that cannot be decoded or decrypted throws, and the catch turns that
            ' into an empty password so a login is still attempted.
            password = Form1.DecryptString(ini_handler("PASSWORD", "PASSWORD", "*"), "YOUR_ENCRYPTION_KEY")
        Catch ex As Exception
            password = ""
        End Try
        Defaultarea = ini_handler("PATH", "PATH", "*")

        ' First run: after the setup dialog returns OK the flag is written as "1" and this routine
        ' is called again from the top, rereading the values the dialog saved. Exit Sub stops this
        ' outer pass from continuing with the old values; on Cancel the form stays open with no
        ' connection.
        If (setup_valid = "0") Then
            MessageBox.Show("接続設定画面に進みます", "SETUP")
            Dim setupForm As New SET_UP
            setupForm.ShowDialog()
            If (setupForm.DialogResult = Windows.Forms.DialogResult.OK) Then
                ini_handler.SetProfileString("SETUP", "SETUP", "1")
                Call Form1_Load(sender, e)
            End If
            Exit Sub
        End If
        Dim isConnected As Boolean = Me.Connect()
        ' A failed login opens the setup dialog again, and on OK the routine is re-entered, so
        ' each wrong setting adds one nested call until a login succeeds or the user cancels.
        If (isConnected = False) Then
            If (setup_valid = "1") Then
                MessageBox.Show("接続に失敗しました。" & vbCrLf & "設定情報が間違えているか、インターネットに接続していません", "接続失敗")
            Else
                MessageBox.Show("接続設定画面に進みます", "SETUP")
            End If
            Dim setupForm As New SET_UP
            setupForm.ShowDialog()
            If (setupForm.DialogResult = Windows.Forms.DialogResult.OK) Then
                Call Form1_Load(sender, e)
            End If
        Else
            ' ShowFolder fills the remote browser and also reloads the restore list; the backup
            ' list is loaded here.
            Me.ShowFolder()
            call Show_ListView()
            Call Show_ListView2()
        End If
        ' These steps run at the end of every pass through this routine, nested passes included;
        ' only the first-run branch leaves through Exit Sub before reaching them.
        ListView1.CheckBoxes = True
        ListView2.CheckBoxes = True
        ToolStripManager.VisualStylesEnabled = False
        ' The four list action buttons start disabled; the ItemChecked and tab-change handlers
        ' enable them once rows are checked.
        ToolStripButton1.Enabled = False
        ToolStripButton6.Enabled = False
        ToolStripButton3.Enabled = False
        ToolStripButton4.Enabled = False
        ' Published through the shared property only when a pass reaches this point, so
        ' Form1Instance stays Nothing until a load completes.
        Form1Instance = Me
    End Sub


    'ログインメソッド
    Private Function Connect() As Boolean
        ' Every call replaces FtpClient and attaches the two message handlers to the new client,
        ' which uses port 21 in passive mode, automatic list type and the Unix listing parser,
        ' with both cache intervals set to 60.
        Dim logon As TKFP.Net.BasicFtpLogon = New BasicFtpLogon(Me.user, Me.password)
        Me.FtpClient = New FtpClient(logon, Me.target, 21)
        Me.FtpClient.ConnectionMode = ConnectionModes.Passive
        Me.FtpClient.ListType = ListType.Auto
        Me.FtpClient.ListCacheValidityInterval = 60
        Me.FtpClient.FileSystemCacheValidityInterval = 60
        'ListDataLoader=TKFP.IO.UnixListDataLoader型
        Me.FtpClient.ListDataLoader = New UnixListDataLoader()
        AddHandler Me.FtpClient.MessageReceive, AddressOf Me.FtpClient_MessageReceive
        AddHandler Me.FtpClient.MessageSend, AddressOf Me.FtpClient_MessageSend

        Try
            ' On refusal the client is closed and cleared so later handlers see Nothing. On
            ' success CurrentDirectory opens at the PATH folder, and GetDirectories is called once
            ' so that a failure to list it is raised here, inside the Try.
            If Not (Me.FtpClient.Connect()) Then
                statusBar1.Text = ""
                statusBar1.Text += "接続失敗"
                Me.FtpClient.Close()
                Me.FtpClient = Nothing
                Return False
            Else
                statusBar1.Text = ""
                statusBar1.Text += "接続成功"
                ' The status bar gets an extra marker when the library reports the session as
                ' encrypted.
                If Me.FtpClient.IsEncrypted Then
                    statusBar1.Text += " (暗号化)"
                End If
                Me.CurrentDirectory = New DirectoryInfo(Me.FtpClient, Defaultarea)
                Me.CurrentDirectory.GetDirectories()
                Return True
            End If
        Catch ex As Exception
            ' After this message the function reaches its end without a Return, so Visual Basic
            ' returns the Boolean default False and Form1_Load treats it as a failed login;
            ' FtpClient is left set in this case.
            MessageBox.Show("ネットワーク接続していません")
        End Try
    End Function

    'FTP接続時に受け取った情報を表示
    Private Sub FtpClient_MessageReceive(ByVal sender As Object, ByVal e As MessageArgs)
        ' Server replies are logged in black and commands sent in blue; both append the raw
        ' protocol text and repaint at once, so the log updates during long operations.
        RichTextBox1.SelectionColor = Color.Black
        RichTextBox1.AppendText(e.Message)
        RichTextBox1.Focus()
        RichTextBox1.Refresh()
    End Sub

    'FTP接続時に送った情報を表示
    Private Sub FtpClient_MessageSend(ByVal sender As Object, ByVal e As MessageArgs)
        RichTextBox1.SelectionColor = Color.Blue
        RichTextBox1.AppendText(e.Message)
        RichTextBox1.Focus()
        RichTextBox1.Refresh()
    End Sub


    'バックアップリストを表示する
    Private Sub Show_ListView()
        Dim listItem As ListViewItem
        Dim str As String
        ' Rebuilds ListView1 from SETUP.ini on each call. Every BACKUP_PATH_LIST entry holds a
        ' local path, and that path is then the key into BACKUP_PATH_LIST_SAVE ("*" if missing)
        ' and BACKUP_PATH_LIST_TITLE. The columns end up as path, SAVE value, title, and
        ' ReturnCheckedItems reads SubItems(1) relying on that order.
        ListView1.Items.Clear()
        Dim ini_handler As IniFileHandler = New IniFileHandler("SETUP.ini")
        Dim filearry() As String = ini_handler.GetSectionName("BACKUP_PATH_LIST")
        ' When GetSectionName returns Nothing the list is simply left empty.
        If Not (filearry Is Nothing) Then
            For Each file In filearry
                listItem = New ListViewItem
                listItem.Text = ini_handler("BACKUP_PATH_LIST", file, "*")
                str = ini_handler("BACKUP_PATH_LIST_SAVE", listItem.Text, "*")
                listItem.SubItems.Add(str)
                str = ini_handler("BACKUP_PATH_LIST_TITLE", listItem.Text, "タイトルなし")
                listItem.SubItems.Add(str)
                ListView1.Items.Add(listItem)
            Next
        End If
    End Sub

    'リストアリストを表示する
    Private Sub Show_ListView2()
        Dim listItem As ListViewItem
        Dim str As String
        ' Same pattern for ListView2: RESTORATION_NAME entries give the item names, which key
        ' RESTORATION_PATH_LIST, RESTORATION_PATH_LIST_SAVE and RESTORATION_PATH_LIST_POINT.
        ' SubItems(2), the _SAVE value, is the remote folder that ReturnCheckedItems_RESTOR joins
        ' to the name.
        ListView2.Items.Clear()
        Dim ini_handler As IniFileHandler = New IniFileHandler("SETUP.ini")
        Dim filearry() As String = ini_handler.GetSectionName("RESTORATION_NAME")
        If Not (filearry Is Nothing) Then
            For Each file In filearry
                listItem = New ListViewItem
                listItem.Text = ini_handler("RESTORATION_NAME", file, "*")
                str = ini_handler("RESTORATION_PATH_LIST", listItem.Text, "*")
                listItem.SubItems.Add(str)
                str = ini_handler("RESTORATION_PATH_LIST_SAVE", listItem.Text, "*")
                listItem.SubItems.Add(str)
                str = ini_handler("RESTORATION_PATH_LIST_POINT", listItem.Text, "指定なし")
                listItem.SubItems.Add(str)
                ListView2.Items.Add(listItem)
            Next
        End If
    End Sub

    'バックアップに関する設定変更
    Private Sub バックアップ設定ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles バックアップ設定ToolStripMenuItem.Click
        ' Opens the settings dialog prefilled with the current values; this handler neither
        ' rereads SETUP.ini nor reconnects afterwards, so the form keeps using its loaded values
        ' until the next load.
        Dim set_up As SET_UP = New SET_UP
        set_up.ホスト.Text = Me.target
        set_up.ユーザー.Text = Me.user
        set_up.パスワード.Text = Me.password
        set_up.TextBox1.Text = Me.Defaultarea
        set_up.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is closed and
        ' disposed explicitly here.
        set_up.Close()
        set_up.Dispose()
    End Sub

    '暗号化を行う
    Public Shared Function EncryptString(ByVal str As String, ByVal key As String) As String
        'DESCryptoServiceProviderオブジェクトの作成
        Dim cdc As New System.Security.Cryptography.DESCryptoServiceProvider

        '文字列をバイト型配列に変換する 暗号化の文字をキーに設定
        Dim byteKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        ' Key and IV both come from the same UTF-8 bytes of the key text through ResizeBytesArray,
        ' sized to the provider's Key and IV lengths (8 bytes each for DES); DecryptString must
        ' get the identical key text to rebuild the same pair.
        cdc.Key = ResizeBytesArray(byteKey, cdc.Key.Length)
        cdc.IV = ResizeBytesArray(byteKey, cdc.IV.Length)

        '文字列をバイト型配列に変換する 暗号化対象の文字列
        Dim byteString As Byte() = System.Text.Encoding.UTF8.GetBytes(str)

        'MemoryStreamの作成
        Dim ms As New System.IO.MemoryStream
        '暗号化されたデータを書き込むためのCryptoStreamの作成
        Dim encStream As New System.Security.Cryptography.CryptoStream( _
            ms,
            cdc.CreateEncryptor(),
            System.Security.Cryptography.CryptoStreamMode.Write)
        '書き込む
        encStream.Write(byteString, 0, byteString.Length)
        ' FlushFinalBlock writes the last padded block; the MemoryStream is read only after it,
        ' otherwise the final block would be missing from the output.
        encStream.FlushFinalBlock()

        '暗号化されたデータを取得
        Dim encryptedData As Byte() = ms.ToArray()

        '閉じる
        encStream.Close()
        ms.Close()

        ' Base64 turns the ciphertext into plain text that can be stored in the INI file.
        Dim base64String As String = Convert.ToBase64String(encryptedData)

        '文字列を返す
        Return base64String
    End Function

    '復号化を行う
    Public Shared Function DecryptString( _
    ByVal str As String, ByVal key As String) As String

        'DESCryptoServiceProviderオブジェクトの作成
        Dim cdc As New System.Security.Cryptography.DESCryptoServiceProvider

        '文字列をバイト型配列に変換する 暗号化の文字をキーに設定
        Dim byteKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        ' Same key and IV derivation as EncryptString, which is what lets it reverse that
        ' function's output.
        cdc.Key = ResizeBytesArray(byteKey, cdc.Key.Length)
        cdc.IV = ResizeBytesArray(byteKey, cdc.IV.Length)

        'Base64で文字列を復号化したバイト配列を得る 復号化
        Dim byteString As Byte() = System.Convert.FromBase64String(str)
        'MemoryStreamの作成
        Dim ms As New System.IO.MemoryStream(byteString)
        '読み込むためのCryptoStreamの作成
        Dim encStream As New System.Security.Cryptography.CryptoStream( _
            ms,
            cdc.CreateDecryptor(),
            System.Security.Cryptography.CryptoStreamMode.Read)
        '読み込む
        Dim sr As New System.IO.StreamReader( _
            encStream, System.Text.Encoding.UTF8)
        ' The plaintext is decoded as UTF-8, matching the encoding EncryptString used.
        Dim result As String = sr.ReadToEnd()

        '閉じる
        sr.Close()
        encStream.Close()
        ms.Close()

        '文字列を返す
        Return result
    End Function

    'リサイズ
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        ' Fits any byte array to exactly newSize bytes. A shorter input is copied to the front and
        ' the remaining slots stay zero; a longer one is folded by XOR, cycling over the output.
        ' With newSize 8, a 5-byte input gives its 5 bytes followed by three zeros, while a
        ' 10-byte input fills slots 0 to 7 and then XORs byte 8 into slot 0 and byte 9 into slot
        ' 1.
        Dim newBytes As Byte() = New Byte(newSize - 1) {}
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            Dim pos As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                newBytes(pos) = newBytes(pos) Xor bytes(i)
                pos += 1
                ' pos wraps back to 0 after the last slot, so input longer than twice newSize
                ' keeps folding round the output.
                If pos >= newBytes.Length Then
                    pos = 0
                End If
            Next
        End If
        Return newBytes
    End Function

    'テキストボックスに表示
    Public Property richTextBox() As String
        Get
            ' Exposes the protocol log in RichTextBox1 as a plain string for reading and
            ' replacing.
            Return RichTextBox1.Text
        End Get
        Set(ByVal richTextBoxText As String)
            RichTextBox1.Text = richTextBoxText
        End Set
    End Property

    'フォームのインスタンスを保持
    Public Shared Property Form1Instance() As Form1
        Get
            ' Shared, so there is one value for the whole program; Form1_Load sets it at the end
            ' of a completed load.
            Return _form1Instance
        End Get
        Set(ByVal instance As Form1)
            _form1Instance = instance
        End Set
    End Property
    Private Shared _form1Instance As Form1


    'ファイル情報
    Private Class FileItem
        Inherits ListViewItem
        ''' <summary>
        ''' A list row that carries the remote FileInfo it shows, so the double-click and rename
        ''' handlers can get it back with TypeOf and DirectCast. Columns are name, last write time
        ''' as "yyyy/MM/dd HH:mm", permission code and size with thousands separators (1234567 shows
        ''' as 1,234,567); image 1 marks files.
        ''' </summary>
        Public File As FileInfo
        Public Sub New(ByVal File As FileInfo)
            Me.File = File
            Me.Text = File.Name
            Me.SubItems.Add(Format(File.LastWriteTime, "yyyy/MM/dd HH:mm"))
            Me.SubItems.Add(File.Permission.PermissionCode)
            Me.SubItems.Add(File.Length.ToString("#,##0"))
            Me.ImageIndex = 1
        End Sub
    End Class

    'ディレクトリ情報
    Private Class DirectoryItem
        Inherits ListViewItem

        ''' <summary>
        ''' Folder counterpart of FileItem, with the same columns except "&lt;dir&gt;" in the size
        ''' column and image 0.
        ''' </summary>
        Public Directory As TKFP.IO.DirectoryInfo
        Public Sub New(ByVal Directory As DirectoryInfo)
            Me.Directory = Directory
            Me.Text = Directory.Name
            Me.SubItems.Add(Format(Directory.LastWriteTime, "yyyy/MM/dd HH:mm"))
            Me.SubItems.Add(Directory.Permission.PermissionCode)
            Me.SubItems.Add("<dir>")
            Me.ImageIndex = 0
        End Sub
    End Class

    Public Delegate Sub MySubDelegate(ByVal x As String)

    '内部で使うデリゲート
    Private Delegate Sub CallDelegate()

    ''' <summary>
    ''' Double-click branches on row type. A folder row becomes the new CurrentDirectory by
    ''' appending its name to the current path. A file row is copied into TMP under the working
    ''' folder, overwriting an earlier copy, and opened with the program tied to its extension; an
    ''' exception from Process.Start is reported as a missing association.
    ''' </summary>
    Private Sub lviFolder_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lviFolder.DoubleClick
        If lviFolder.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim Item As ListViewItem = lviFolder.SelectedItems(0)
        If TypeOf Item Is Form1.DirectoryItem Then
            Me.CurrentDirectory = New DirectoryInfo(Me.FtpClient, Me.CurrentDirectory.FullName & Me.lviFolder.SelectedItems(0).Text)
            Me.ShowFolder()
        Else
            Dim fi As FileInfo = DirectCast(Item, Form1.FileItem).File
            Dim filePath As String = IO.Directory.GetCurrentDirectory() + "\TMP\" + fi.Name
            ' Repaints the form before the copy, which runs on the UI thread and blocks it.
            Me.Refresh()
            fi.CopyTo(filePath, True)

            Try
                Process.Start(filePath)
            Catch ex As System.Exception
                MessageBox.Show("拡張子" + System.IO.Path.GetExtension(filePath) + "は関連付けられていません")
            End Try

        End If
    End Sub


    Private Sub FtpClient_CertificateValidation(ByVal sender As Object, ByVal e As TKFP.Net.CertificateValidationArgs)
        e.Cancel = True
    End Sub

    '現在のディレクトリに存在するファイルやフォルダを表示
    Private Sub ShowFolder()
        Dim Directory As DirectoryInfo
        Dim file As FileInfo
        ' Lists subfolders first and files after. Each listing has its own Try, so a failure in
        ' one does not skip the attempt at the other. "/home/" is treated as the top: the
        ' parent-folder button is disabled there.
        Me.TextBox1.Text = Me.CurrentDirectory.FullName

        If (Me.CurrentDirectory.FullName = "/home/") Then
            Me.ToolStripButton5.Enabled = False
        Else
            Me.ToolStripButton5.Enabled = True
        End If

        Me.lviFolder.Items.Clear()

        Try
            For Each Directory In Me.CurrentDirectory.GetDirectories()
                Me.lviFolder.Items.Add(New Form1.DirectoryItem(Directory))
            Next
        Catch ex As Exception
            MessageBox.Show("ネットワーク接続していません")
        End Try

        Try
            For Each file In Me.CurrentDirectory.GetFiles()
                Me.lviFolder.Items.Add(New Form1.FileItem(file))
            Next
        Catch ex As Exception
            MessageBox.Show("ネットワーク接続していません")
        End Try

        ' Every folder change also reloads the restore list from SETUP.ini.
        Me.Show_ListView2()
    End Sub

    Private Sub lviFolder_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lviFolder.DragEnter
        ' Only file-system drops are accepted; anything else shows the no-drop cursor.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lviFolder_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lviFolder.DragDrop
        ' Only the first dropped path is used; other items in a multi-item drop are ignored.
        Dim file() As String = e.Data.GetData(DataFormats.FileDrop)

        If Me.FtpClient Is Nothing Then
            Return
        End If

        If (MessageBox.Show(file(0) & "をアップロードしてよろしですか？", "確認", _
            MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No) Then
            Exit Sub
        End If

        '指定されたパスがディレクトリかどうか調べる
        If System.IO.Directory.Exists(file(0)) Then
            ' A folder goes through the ProgressBar dialog in the same N×2 layout
            ' ReturnCheckedItems builds: column 0 the local path, column 1 the remote target, here
            ' a single row aimed at the current remote folder.
            Dim upload_progress As New ProgressBar
            upload_progress.Str_pt = "アップロード"
            Dim str(0, 1) As String
            str(0, 0) = file(0)
            str(0, 1) = Me.CurrentDirectory.FullName
            upload_progress.str = str
            upload_progress.ShowDialog()
            If (upload_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
                statusBar1.Text = "アップロード完了"
            End If
        Else
            ' A single file is written straight into the current remote folder under its local
            ' name, without a progress dialog.
            Dim fl As System.IO.FileInfo = New System.IO.FileInfo(file(0))
            Dim uploadURL As String = Me.CurrentDirectory.FullName & fl.Name
            Dim uploadfile As FileInfo = New FileInfo(Me.CurrentDirectory.FtpClient, uploadURL)
            uploadfile.ReadFrom(fl.FullName)
        End If

        ' The cached listing is refreshed before redrawing; the final status text also overwrites
        ' the one set for a completed folder upload.
        Me.CurrentDirectory.Refresh()
        Me.ShowFolder()
        statusBar1.Text = "アップロードが完了しました"
    End Sub

    'ftp上のフォルダをダウンロードする
    Private Sub DownloadFolder(ByVal LocalPath As String, ByVal ItemName As String)
        '指定されたftp上のディレクトリの情報を取得する
        Dim itemDir As DirectoryInfo = New DirectoryInfo(FtpClient, ItemName)

        'ディレクトリがある場合は、それもコピーする
        For Each dires As TKFP.IO.DirectoryInfo In itemDir.GetDirectories()
            'まずディレクトリを作成する
            IO.Directory.CreateDirectory(LocalPath & "\" & dires.Name)
            'フォルダの再帰処理
            Call DownloadFolder(LocalPath & "\" & dires.Name, dires.FullName)
        Next

        'ファイルをコピーする
        For Each fi As TKFP.IO.FileInfo In itemDir.GetFiles()
            ' Mirrors the remote tree depth-first: each subfolder is created locally before its
            ' contents are fetched, then this folder's files are copied, overwriting local files
            ' of the same name. ItemName must be a full remote path, since it goes straight to
            ' DirectoryInfo.
            fi.CopyTo(LocalPath & "\" & fi.Name, True)
        Next
    End Sub

    '禁止文字の有無を調べる
    Private Function InvalidChars(str As String) As Boolean
        'ファイル名に使用できない文字がないか調べる
        Dim chars() As Char = System.IO.Path.GetInvalidFileNameChars()
        ' Returns True when the name is usable and False at the first forbidden character, so
        ' callers go ahead on True. InStr gives a 1-based position, and any nonzero value counts
        ' as True. The set includes '/' and '\', so a name cannot contain a path separator; an
        ' empty name passes.
        For Each acs As Char In chars
            If InStr(str, acs) Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Download, rename and delete act on lviFolder.SelectedItems, so they are enabled only
        ' while at least one row is selected.
        If lviFolder.SelectedItems.Count = 0 Then
            ダウンロードToolStripMenuItem.Enabled = False
            名称変更ToolStripMenuItem.Enabled = False
            削除ToolStripMenuItem.Enabled = False
        Else
            ダウンロードToolStripMenuItem.Enabled = True
            名称変更ToolStripMenuItem.Enabled = True
            削除ToolStripMenuItem.Enabled = True
        End If
    End Sub

    'ディレクトリを作成するpopとした当時の作成メニュー
    Private Sub ディレクトリ作成ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ディレクトリ作成ToolStripMenuItem.Click
        ' Creates the folder named in the dialog under the current remote path. Any exception from
        ' Create is reported as an existing name; on Cancel the code still falls through to the
        ' refresh.
        Dim diredtory As directory_create = New directory_create()
        diredtory.ShowDialog()
        If (diredtory.DialogResult = Windows.Forms.DialogResult.OK) Then

            If InvalidChars(diredtory.TextBox1.Text) Then
                Dim dir As TKFP.IO.DirectoryInfo = New DirectoryInfo(FtpClient, Me.CurrentDirectory.FullName & diredtory.TextBox1.Text)
                Try
                    dir.Create()
                Catch ex As Exception
                    MessageBox.Show("同じディレクトリ名が存在します")
                    Exit Sub
                End Try
                statusBar1.Text = "ディレクトリを作成しました"
            Else
                MessageBox.Show("使用禁止文字が使用されています")
                Exit Sub
            End If

        End If
        Me.CurrentDirectory.Refresh()
        Me.ShowFolder()
    End Sub

    'ファイルのリネーム
    Private Sub 名称変更ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 名称変更ToolStripMenuItem.Click
        ' Renames only the first selected row. A file row uses the FileInfo it carries, while a
        ' folder row rebuilds its DirectoryInfo from the current path plus the row text.
        Dim reBox As Rename = New Rename()
        reBox.TextBox1.Text = lviFolder.SelectedItems(0).Text
        reBox.ShowDialog()
        If (reBox.DialogResult = Windows.Forms.DialogResult.OK) Then
            If InvalidChars(reBox.TextBox1.Text) Then
                Dim vLV As ListViewItem = lviFolder.SelectedItems(0)
                If TypeOf vLV Is Form1.FileItem Then
                    Dim fi As FileInfo = DirectCast(vLV, Form1.FileItem).File
                    fi.ReName(reBox.TextBox1.Text)
                    MessageBox.Show("ファイル名を変更しました")
                Else
                    Dim dir As DirectoryInfo = New DirectoryInfo(FtpClient, Me.CurrentDirectory.FullName & Me.lviFolder.SelectedItems(0).Text)
                    dir.ReName(reBox.TextBox1.Text)
                    MessageBox.Show("フォルダ名を変更しました")
                End If
            Else
                MessageBox.Show("使用禁止文字が使用されています")
                Exit Sub
            End If
        End If
        Me.CurrentDirectory.Refresh()
        Me.ShowFolder()
    End Sub

    'ファイルの削除
    Private Sub 削除ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 削除ToolStripMenuItem.Click

        ' The count shown is of selected rows, and ReturnCheckedItems_FTP sends those same rows,
        ' as full remote paths, to the ProgressBar dialog through DDN.
        If (MessageBox.Show(lviFolder.SelectedItems.Count & "個のアイテムを削除してもよろしいですか？", "確認", _
            MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No) Then
            Exit Sub
        End If

        Dim delete_progress As New ProgressBar
        delete_progress.Str_pt = "削除"
        delete_progress.DDN = ReturnCheckedItems_FTP()
        delete_progress.ShowDialog()
        If (delete_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
            statusBar1.Text = "削除完了"
            Me.CurrentDirectory.Refresh()
            Me.ShowFolder()
        End If

        ' The listing is refreshed again whatever the dialog returned.
        Me.CurrentDirectory.Refresh()
        Me.ShowFolder()
    End Sub

    'ファイルのダウンロード
    Private Sub ダウンロードToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ダウンロードToolStripMenuItem.Click
        Dim dl_progress As New ProgressBar

        ' Files left in log_dl mark an unfinished download. With none, the user picks a target
        ' folder and the selected remote paths go to the dialog through DL, with the folder in
        ' DLP. Otherwise the user may resume, where the dialog gets only the mode text and no
        ' paths, or start over. The log_dl folder must exist, because Directory.GetFiles throws on
        ' a missing folder.
        If (System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log_dl").Length = 0) Then

            Dim FolderBrowserDialog1 As New FolderBrowserDialog
            FolderBrowserDialog1.Description = "ダウンロードフォルダを指定してください。"
            FolderBrowserDialog1.ShowNewFolderButton = True

            If (FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                dl_progress.Str_pt = "ダウンロード"
                dl_progress.DL = ReturnCheckedItems_FTP()
                dl_progress.DLP = FolderBrowserDialog1.SelectedPath
                dl_progress.ShowDialog()
                If (dl_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
                    statusBar1.Text = "ダウンロード完了"
                    Me.CurrentDirectory.Refresh()
                    Me.ShowFolder()
                End If
            End If
        Else
            If (MessageBox.Show("前回の続きからバックアップを開始しますか？", "確認", _
        MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                dl_progress.Str_pt = "リジュームダウンロード"
                dl_progress.ShowDialog()
                If (dl_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
                    statusBar1.Text = "ダウンロード完了"
                    Me.CurrentDirectory.Refresh()
                    Me.ShowFolder()
                End If
            Else
                ' Declining to resume deletes every file in log_dl, discarding the saved state
                ' before a fresh download.
                Dim delpath() As String = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log_dl")
                For Each str As String In delpath
                    System.IO.File.Delete(str)
                Next
                Dim FolderBrowserDialog1 As New FolderBrowserDialog
                FolderBrowserDialog1.Description = "ダウンロードフォルダを指定してください。"
                FolderBrowserDialog1.ShowNewFolderButton = True

                If (FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                    dl_progress.Str_pt = "ダウンロード"
                    dl_progress.DL = ReturnCheckedItems_FTP()
                    dl_progress.DLP = FolderBrowserDialog1.SelectedPath
                    dl_progress.ShowDialog()
                    If (dl_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
                        statusBar1.Text = "ダウンロード完了"
                        Me.CurrentDirectory.Refresh()
                        Me.ShowFolder()
                    End If
                End If
            End If
        End If

        Me.CurrentDirectory.Refresh()
        Me.ShowFolder()
    End Sub

    'バックアップリストのメニュー表示
    Private Sub ContextMenuStrip2_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
        ' Remove and start act on checked rows, while properties acts on the selected row, hence
        ' two separate tests.
        If ListView1.CheckedItems.Count = 0 Then
            バックアップリストから削除ToolStripMenuItem.Enabled = False
            バックアップ開始ToolStripMenuItem.Enabled = False
        Else
            バックアップリストから削除ToolStripMenuItem.Enabled = True
            バックアップ開始ToolStripMenuItem.Enabled = True
        End If
        If ListView1.SelectedItems.Count = 0 Then
            プロパティToolStripMenuItem.Enabled = False
        Else
            プロパティToolStripMenuItem.Enabled = True
        End If
    End Sub

    'バックアップリストへパスの追加
    Private Sub バックアップリストに追加ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles バックアップリストに追加ToolStripMenuItem.Click
        ' Rejects a path equal to the text of an existing row, then opens backup_set prefilled
        ' with the path and the current remote folder. The list is reloaded from SETUP.ini
        ' whatever that dialog returned, so only what it saved appears.
        Dim i As Integer
        Dim Input_path As PathIn = New PathIn
        Input_path.ShowDialog()
        If (Input_path.DialogResult = Windows.Forms.DialogResult.OK) Then
            For i = 0 To ListView1.Items.Count - 1
                If (Input_path.TextBox1.Text = ListView1.Items(i).Text) Then
                    MessageBox.Show("同じパスが存在します")
                    Exit Sub
                End If
            Next
            Dim backupset As backup_set = New backup_set
            backupset.backup_path.Text = Input_path.TextBox1.Text
            backupset.TextBox2.Text = Me.CurrentDirectory.FullName
            backupset.ShowDialog()
            Show_ListView()
        End If
    End Sub

    'バックアップリストから削除
    Private Sub バックアップリストから削除ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles バックアップリストから削除ToolStripMenuItem.Click
        If (ListView1.CheckedItems.Count = 0) Then
            MessageBox.Show("削除するパスにチェックを入れてください", "チェックを入れてください")
            Exit Sub
        End If

        If (MessageBox.Show("バックアップリストから削除してもよろしいですか？", "確認", _
            MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No) Then
            Exit Sub
        End If

        Dim i As Integer
        Dim str As String
        Dim file() As String
        Dim ini_handler As IniFileHandler = New IniFileHandler("SETUP.ini")
        'リストから一括削除する
        i = 0
        ' i never advances: removing a row also drops it from CheckedItems, so index 0 always
        ' names the next checked row and the loop ends when none remain. For each path the SAVE
        ' entry is deleted by key, and every BACKUP_PATH_LIST entry whose value equals the path is
        ' deleted, duplicates included.
        While i < ListView1.CheckedItems.Count
            str = ListView1.CheckedItems(i).Text
            statusBar1.Text = str + "を削除しています"
            Me.Refresh()
            ListView1.Items.RemoveAt(ListView1.CheckedItems(i).Index)
            ini_handler.DelertKey("BACKUP_PATH_LIST_SAVE", str)
            file = ini_handler.GetSectionName("BACKUP_PATH_LIST")
            For Each files In file
                If (str = ini_handler("BACKUP_PATH_LIST", files, "*")) Then
                    ini_handler.DelertKey("BACKUP_PATH_LIST", files)
                End If
            Next
        End While
        Show_ListView()
        statusBar1.Text = "削除しました"
    End Sub

    'バックアップ処理
    Private Sub バックアップ開始ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles バックアップ開始ToolStripMenuItem.Click
        Dim backupstart As ProgressBar = New ProgressBar

        ' Files in the log folder mark an unfinished backup; the user can resume in "リジュームアップロード"
        ' mode or clear the log and start a normal upload. Either way the checked rows go to the
        ' dialog as the N×2 path and SAVE array. The log folder must exist for GetFiles.
        If (System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log").Length = 0) Then
            backupstart.Str_pt = "アップロード"
        Else
            If (MessageBox.Show("前回の続きからバックアップを開始しますか？", "確認", _
            MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                backupstart.Str_pt = "リジュームアップロード"
            Else
                Dim delpath() As String = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log")
                For Each str As String In delpath
                    System.IO.File.Delete(str)
                Next
                backupstart.Str_pt = "アップロード"
            End If
        End If

        backupstart.str = ReturnCheckedItems()
        backupstart.ShowDialog()
        If (backupstart.DialogResult = Windows.Forms.DialogResult.OK) Then
            statusBar1.Text = "バックアップ完了"
            Me.CurrentDirectory.Refresh()
            Me.ShowFolder()
        End If
    End Sub

    'バックアップリストのプロパティを表示
    Private Sub プロパティToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles プロパティToolStripMenuItem.Click
        Dim propertyForm As BackUpItem_property
        propertyForm = New BackUpItem_property()
        ' Shows the first selected row's path in a modeless property window; Show rather than
        ' ShowDialog leaves the main form usable while it is open.
        propertyForm.Label4.Text = ListView1.SelectedItems.Item(0).Text
        propertyForm.Text = "EasyBackUpper - [" + ListView1.SelectedItems.Item(0).Text + "のプロパティ]"
        propertyForm.Show()
    End Sub

    'バックアップスでパスの追加
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Toolbar version of the add-to-list command, with the same duplicate check, backup_set
        ' dialog and reload.
        Dim i As Integer
        Dim Input_path As PathIn = New PathIn
        Input_path.ShowDialog()
        If (Input_path.DialogResult = Windows.Forms.DialogResult.OK) Then
            For i = 0 To ListView1.Items.Count - 1
                If (Input_path.TextBox1.Text = ListView1.Items(i).Text) Then
                    MessageBox.Show("同じパスが存在します")
                    Exit Sub
                End If
            Next
            Dim backupset As backup_set = New backup_set
            backupset.backup_path.Text = Input_path.TextBox1.Text
            backupset.TextBox2.Text = Me.CurrentDirectory.FullName
            backupset.ShowDialog()
            Show_ListView()
        End If

    End Sub

    'バックアップリストから削除する場合
    Private Sub  ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        If (ListView1.CheckedItems.Count = 0) Then
            MessageBox.Show("削除するパスにチェックを入れてください", "チェックを入れてください")
            Exit Sub
        End If

        If (MessageBox.Show("バックアップリストから削除してもよろしいですか？", "確認", _
            MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No) Then
            Exit Sub
        End If

        Dim i As Integer
        Dim delpath As String
        Dim file() As String
        Dim ini_handler As IniFileHandler = New IniFileHandler("SETUP.ini")
        'リストから一括削除する
        i = 0
        ' Same removal loop as the menu command, except that the BACKUP_PATH_LIST_NOTE entry is
        ' deleted as well; afterwards the remove and start buttons are disabled if the list is
        ' empty.
        While i < ListView1.CheckedItems.Count
            delpath = ListView1.CheckedItems(i).Text
            statusBar1.Text = delpath + "を削除しています"
            Me.Refresh()
            ListView1.Items.RemoveAt(ListView1.CheckedItems(i).Index)
            ini_handler.DelertKey("BACKUP_PATH_LIST_SAVE", delpath)
            ini_handler.DelertKey("BACKUP_PATH_LIST_NOTE", delpath)
            file = ini_handler.GetSectionName("BACKUP_PATH_LIST")
            For Each files In file
                If (delpath = ini_handler("BACKUP_PATH_LIST", files, "*")) Then
                    ini_handler.DelertKey("BACKUP_PATH_LIST", files)
                End If
            Next
        End While
        Show_ListView()
        If ListView1.Items.Count = 0 Then
            ToolStripButton3.Enabled = False
            ToolStripButton4.Enabled = False
        End If
        statusBar1.Text = "削除しました"

    End Sub

    'バックアップ処理
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        ' Toolbar version of the backup-start command, with the same log-folder test and resume
        ' choice.
        Dim backupstart As ProgressBar = New ProgressBar

        If (System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log").Length = 0) Then
            backupstart.Str_pt = "アップロード"
        Else
            If (MessageBox.Show("前回の続きからバックアップを開始しますか？", "確認", _
            MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                backupstart.Str_pt = "リジュームアップロード"
            Else
                Dim delpath() As String = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log")
                For Each str As String In delpath
                    System.IO.File.Delete(str)
                Next
                backupstart.Str_pt = "アップロード"
            End If
        End If

        backupstart.str = ReturnCheckedItems()
        backupstart.ShowDialog()
        If (backupstart.DialogResult = Windows.Forms.DialogResult.OK) Then
            statusBar1.Text = "バックアップ完了"
            Me.CurrentDirectory.Refresh()
            Me.ShowFolder()
        End If
    End Sub

    '上のフォルダへ移動する場合
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        If Me.FtpClient Is Nothing Then
            Exit Sub
        End If

        ' Parent moves one level up; ShowFolder disables this button at "/home/".
        Me.CurrentDirectory = Me.CurrentDirectory.Parent

        Me.ShowFolder()
    End Sub

    Private Sub ListView1_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        ' Keeps the remove and start buttons in step with whether any backup row is checked.
        If (ListView1.CheckedItems.Count() = 0) Then
            ToolStripButton3.Enabled = False
            ToolStripButton4.Enabled = False
        Else
            ToolStripButton3.Enabled = True
            ToolStripButton4.Enabled = True
        End If
    End Sub

    Private Sub ListView2_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView2.ItemChecked
        ' Same for the restore list's download and remove buttons.
        If (ListView2.CheckedItems.Count() = 0) Then
            ToolStripButton1.Enabled = False
            ToolStripButton6.Enabled = False
        Else
            ToolStripButton1.Enabled = True
            ToolStripButton6.Enabled = True
        End If
    End Sub

    'チェックしたアイテムのリストを返す
    Public Function ReturnCheckedItems() As String(,)
        Dim i As Integer = 0
        ' Builds an N×2 array from the checked backup rows: column 0 the path, column 1
        ' SubItems(1), the SAVE value. Two checked rows give rows 0 and 1; with nothing checked
        ' the bounds are (-1, 1), which Visual Basic creates as an empty 0×2 array.
        Dim checkeditems As String(,) = New String(ListView1.CheckedItems.Count() - 1, 1) {}
        While i < ListView1.CheckedItems.Count()
            checkeditems(i, 0) = ListView1.CheckedItems(i).Text
            checkeditems(i, 1) = ListView1.CheckedItems(i).SubItems(1).Text
            i += 1
        End While
        Return checkeditems
    End Function

    'チェックしたアイテムのリストアリストを返す
    Public Function ReturnCheckedItems_RESTOR() As String()
        Dim i As Integer = 0
        ' Joins each checked restore row's _SAVE folder (SubItems(2)) with its name, e.g.
        ' "/backup/" and "docs" give "/backup/docs", and checks that it exists on the server. The
        ' first missing folder makes the whole result Nothing. No separator is added, so the _SAVE
        ' value has to end with one.
        Dim checkeditems As String() = New String(ListView2.CheckedItems.Count() - 1) {}
        While i < ListView2.CheckedItems.Count()
            checkeditems(i) = ListView2.CheckedItems(i).SubItems.Item(2).Text & ListView2.CheckedItems(i).Text
            Dim dir As DirectoryInfo = New DirectoryInfo(Me.FtpClient, ListView2.CheckedItems(i).SubItems.Item(2).Text & ListView2.CheckedItems(i).Text)
            If (dir.Exists = False) Then
                Return Nothing
            End If
            i += 1
        End While
        Return checkeditems
    End Function

    'ftp上の選択されたコンテンツを返す
    Private Function ReturnCheckedItems_FTP() As String()
        Dim i As Integer = 0
        ' Uses selected, not checked, rows of lviFolder and prefixes each name with the current
        ' remote path, giving full remote paths; with no selection the array is empty.
        Dim checkeditems As String() = New String(lviFolder.SelectedItems.Count() - 1) {}

        While i < lviFolder.SelectedItems.Count()
            checkeditems(i) = Me.CurrentDirectory.FullName & Me.lviFolder.SelectedItems(i).Text
            i += 1
        End While
        Return checkeditems
    End Function

    'フォルダ、ファイルのダウンロードボタクリック時の処理
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Restore download: follows the same log_dl flow as the menu download, but the paths come
        ' from ReturnCheckedItems_RESTOR. Its Nothing result is tested before the folder dialog
        ' opens, so a missing remote folder stops the job before anything is chosen.
        Dim dl_progress As New ProgressBar
        If (System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log_dl").Length = 0) Then

            Dim FolderBrowserDialog1 As New FolderBrowserDialog
            FolderBrowserDialog1.Description = "ダウンロードフォルダを指定してください。"
            FolderBrowserDialog1.ShowNewFolderButton = True

            If (ReturnCheckedItems_RESTOR() Is Nothing) Then
                MessageBox.Show("FTPサーバにフォルダが存在しません")
                Exit Sub
            End If
            If (FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                dl_progress.Str_pt = "ダウンロード"
                dl_progress.DL = ReturnCheckedItems_RESTOR()
                dl_progress.DLP = FolderBrowserDialog1.SelectedPath
                dl_progress.ShowDialog()
                If (dl_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
                    statusBar1.Text = "ダウンロード完了"
                    Me.CurrentDirectory.Refresh()
                    Me.ShowFolder()
                End If
            End If
        Else
            If (MessageBox.Show("前回の続きからバックアップを開始しますか？", "確認", _
        MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                dl_progress.Str_pt = "リジュームダウンロード"
                dl_progress.ShowDialog()
                If (dl_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
                    statusBar1.Text = "ダウンロード完了"
                    Me.CurrentDirectory.Refresh()
                    Me.ShowFolder()
                End If
            Else
                ' Starting over clears log_dl first, as the menu download does.
                Dim delpath() As String = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log_dl")
                For Each str As String In delpath
                    System.IO.File.Delete(str)
                Next
                Dim FolderBrowserDialog1 As New FolderBrowserDialog
                FolderBrowserDialog1.Description = "ダウンロードフォルダを指定してください。"
                FolderBrowserDialog1.ShowNewFolderButton = True

                If (FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                    dl_progress.Str_pt = "ダウンロード"
                    dl_progress.DL = ReturnCheckedItems_RESTOR()
                    dl_progress.DLP = FolderBrowserDialog1.SelectedPath
                    dl_progress.ShowDialog()
                    If (dl_progress.DialogResult = Windows.Forms.DialogResult.OK) Then
                        statusBar1.Text = "ダウンロード完了"
                        Me.CurrentDirectory.Refresh()
                        Me.ShowFolder()
                    End If
                End If
            End If
        End If
        Me.CurrentDirectory.Refresh()
        Me.ShowFolder()

    End Sub

    'リストアアイテムから削除を行う場合
    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' Same shrinking-CheckedItems loop as the backup list: for each name it deletes the
        ' RESTORATION_PATH_LIST and RESTORATION_PATH_LIST_SAVE entries keyed by it, plus every
        ' RESTORATION_NAME entry whose value equals it.
        If (MessageBox.Show("リストアリストから削除してもよろしいですか？", "確認", _
           MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No) Then
            Exit Sub
        End If

        Dim i As Integer
        Dim delpath As String
        Dim file() As String
        Dim ini_handler As IniFileHandler = New IniFileHandler("SETUP.ini")
        'リストから一括削除する
        i = 0
        While i < ListView2.CheckedItems.Count
            delpath = ListView2.CheckedItems(i).Text
            statusBar1.Text = delpath + "を削除しています"
            Me.Refresh()
            ListView2.Items.RemoveAt(ListView2.CheckedItems(i).Index)
            ini_handler.DelertKey("RESTORATION_PATH_LIST", delpath)
            ini_handler.DelertKey("RESTORATION_PATH_LIST_SAVE", delpath)
            file = ini_handler.GetSectionName("RESTORATION_NAME")
            For Each files In file
                If (delpath = ini_handler("RESTORATION_NAME", files, "*")) Then
                    ini_handler.DelertKey("RESTORATION_NAME", files)
                End If
            Next
        End While
        Call Show_ListView2()
        statusBar1.Text = "削除しました"
    End Sub

    'ボタンの有効無効化
    Private Sub TabControl2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl2.SelectedIndexChanged
        ' Tab 1 holds the restore list: the backup buttons 2, 3 and 4 are turned off and restore
        ' buttons 1 and 6 follow its checked rows. Any other tab does the reverse, with button 2
        ' (add) always on.
        If TabControl2.SelectedIndex = 1 Then
            Me.ToolStripButton2.Enabled = False
            Me.ToolStripButton3.Enabled = False
            Me.ToolStripButton4.Enabled = False
            If (ListView2.CheckedItems.Count() = 0) Then
                ToolStripButton1.Enabled = False
                ToolStripButton6.Enabled = False
            Else
                ToolStripButton1.Enabled = True
                ToolStripButton6.Enabled = True
            End If
        Else
            Me.ToolStripButton1.Enabled = False
            Me.ToolStripButton6.Enabled = False
            Me.ToolStripButton2.Enabled = True
            If (ListView1.CheckedItems.Count() = 0) Then
                ToolStripButton3.Enabled = False
                ToolStripButton4.Enabled = False
            Else
                ToolStripButton3.Enabled = True
                ToolStripButton4.Enabled = True
            End If
        End If
    End Sub

    'Form_Closeに一時保存フォルダtmpを空にする
    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' TMP holds the copies made by double-clicking remote files. The routine returns at once
        ' when TMP's top level has no files, leaving any subfolders in place; otherwise it deletes
        ' those files first.
        If (System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\TMP\").Length = 0) Then
            Exit Sub
        End If
        Dim Ara As ArrayList = New ArrayList
        Dim file() As String
        Dim i As Integer = 0
        For Each str As String In System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\TMP\")
            System.IO.File.Delete(str)
        Next
        i = 0
        file = System.IO.Directory.GetDirectories(System.IO.Directory.GetCurrentDirectory() & "\TMP\")
        ' Walks breadth-first. Each pass queues the folders listed by the previous pass, then
        ' takes Ara(i), lists its subfolders for the next pass and deletes its files. For TMP\A\B:
        ' pass 1 queues A, deletes A's files and lists [B]; pass 2 queues B and deletes B's files;
        ' pass 3 finds nothing new, i equals Ara.Count, and the loop stops.
        Do
            For Each dirName As String In file
                Ara.Add(dirName)
            Next
            If (i >= Ara.Count) Then
                Exit Do
            End If
            file = System.IO.Directory.GetDirectories(Ara(i).ToString)
            Dim folder() As String
            folder = System.IO.Directory.GetFiles(Ara(i).ToString)
            For Each filePath As String In folder
                System.IO.File.Delete(filePath)
            Next
            i += 1
        Loop
        ' Deleting from the last queued folder back to the first removes children before their
        ' parents, because a folder is always queued after the one that contains it; with Ara =
        ' [A, B], B goes first, then A, each already emptied of files.
        i = Ara.Count
        For i = i To 1 Step -1
            '空のフォルダであれば削除する
            System.IO.Directory.Delete(Ara(i - 1).ToString)
        Next
    End Sub

End Class
