' Runs one FTP job when the form loads, chosen by Str_pt: folder upload, resumed upload, remote
' delete, download, or resumed download. Each job runs on its own BackgroundWorker, while
' ProgressBar1 and Label1 show progress. Upload and download first write a log of pending records
' into .\log or .\log_dl. Each record is a "0,<local path>" line followed by a remote path line.
' They then transfer the items in that same order and collect the finished "1," records in sw.
' Button1 sets cancel_flg, which the workers check between items. CancelBackup then rewrites the
' current log so that finished records replace their pending ones, and the resume workers later
' redo only the pending records. The fields i, k and title carry the current item to the label
' methods, which the workers call through Invoke.
Imports TKFP
Imports TKFP.IO
Imports TKFP.Net
Imports System.IO
Imports System.Text
Imports System.windows.forms

''' <summary>
''' The form is used once per job: fields such as i, Bgw and logstr_i start at zero and are not
''' reset when Load runs.
''' </summary>
Public Class ProgressBar
    Private Delegate Sub CallDelegate()
    ''' <summary>
    ''' Created in Connect. The worker that runs afterwards uses it and closes it on its normal and
    ''' cancel paths.
    ''' </summary>
    Private FtpClient As FtpClient
    Public hashTable As New SortedDictionary(Of String, Integer)
    Public log_hashTable As New SortedDictionary(Of String, Integer)
    ''' <summary>
    ''' Record text shared by the workers and CancelBackup. While a log is being built it holds "0,"
    ''' records. While items transfer it holds the "1," records finished so far for the current log.
    ''' Each record is two lines joined by vbCrLf.
    ''' </summary>
    Private sw As String = ""
    ''' <summary>
    ''' Full paths of the log files. Upload and download fill one slot per row or item; the resume
    ''' workers replace it with the list of files in the log folder. A slot stays Nothing when no
    ''' log was written for it.
    ''' </summary>
    Private logstr() As String
    ''' <summary>
    ''' Upload rows: column 0 is a local folder and column 1 is the remote base path that the
    ''' timestamped copy goes under. str.Length counts both columns, so str.Length / 2 is the row
    ''' count.
    ''' </summary>
    Public str(,) As String
    Public Str_Del() As String
    ''' <summary>
    ''' Selects the worker that Load starts. The compared values are the Japanese operation names;
    ''' any other value starts nothing.
    ''' </summary>
    Public Str_pt As String
    ''' <summary>
    ''' Stored unchanged in the RESTORATION_PATH_LIST_POINT section of SETUP.ini after each uploaded
    ''' row.
    ''' </summary>
    Public restoration As String     'リストア
    ''' <summary>
    ''' List row for a remote directory: its name, then the last write time as yyyy/MM/dd HH:mm, the
    ''' permission code, the fixed text "&lt;dir&gt;", and image 0.
    ''' </summary>
    Private Class DirectoryItem
        Inherits ListViewItem
        Public Directory As TKFP.IO.DirectoryInfo
        Public Sub New(ByVal Directory As TKFP.IO.DirectoryInfo)
            Me.Directory = Directory
            Me.Text = Directory.Name
            Me.SubItems.Add(Format(Directory.LastWriteTime, "yyyy/MM/dd HH:mm"))
            Me.SubItems.Add(Directory.Permission.PermissionCode)
            Me.SubItems.Add("<dir>")
            Me.ImageIndex = 0
        End Sub
    End Class
    ''' <summary>
    ''' Upload row index, read by LabelWright on the UI thread. The download worker reuses it as the
    ''' queue position in its breadth-first walk.
    ''' </summary>
    Private i As Integer = 0
    ''' <summary>
    ''' Set only by Button1_Click. Workers check it before each item, so the item already in
    ''' progress finishes first.
    ''' </summary>
    Private cancel_flg As Boolean = False
    ''' <summary>
    ''' Running percentage for the current row or item. It is increased by w at each progress step
    ''' and clamped to 100 when reported.
    ''' </summary>
    Private Bgw As Integer = 0
    ''' <summary>
    ''' Index into logstr of the log that CancelBackup rewrites. It must point at the log of the row
    ''' or item currently being transferred.
    ''' </summary>
    Private logstr_i As Integer = 0
    ''' <summary>
    ''' Remote paths to delete. Each one is treated as a folder if it exists as a directory, and as
    ''' a file otherwise.
    ''' </summary>
    Public DDN() As String
    ''' <summary>
    ''' Remote paths to download into DLP. Each one keeps its last path segment as the local name.
    ''' </summary>
    Public DL() As String
    ''' <summary>
    ''' Local download root. IsInsideDownloadFolder accepts only paths strictly below it.
    ''' </summary>
    Public DLP As String
    Delegate Sub ProcBridge(ByVal str As String)
    Private itemx As String
    ''' <summary>
    ''' Local root path of the log being resumed, taken from the log's first line and shown by
    ''' LabelWright3 and LabelWright6.
    ''' </summary>
    Private title As String
    ''' <summary>
    ''' Index of the current DDN or DL entry, read by LabelWright4 and LabelWright5 through Invoke.
    ''' </summary>
    Private k As Integer = 0

#Region "バックグラウンド処理    "
    ''' <summary>
    ''' Connects first and starts a worker only if that succeeds. Button1 stays disabled until a
    ''' worker enables it, so a cancel cannot arrive while logs are still being written. On failure
    ''' the form closes without a worker.
    ''' </summary>
    Private Sub ProgressBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        If Connect() = True Then
            Button1.Enabled = False
            Select Case Str_pt

                Case "アップロード"
                    BackgroundWorker1.RunWorkerAsync()

                Case "リジュームアップロード"

                    BackgroundWorker2.RunWorkerAsync()

                Case "削除"

                    BackgroundWorker3.RunWorkerAsync()

                Case "ダウンロード"
                    BackgroundWorker4.RunWorkerAsync()

                Case "リジュームダウンロード"

                    BackgroundWorker5.RunWorkerAsync()

            End Select
        Else
            ' Connect returns False both when the server refuses and when it throws. In the
            ' throwing case it has already shown its own network message.
            MessageBox.Show("接続に失敗しました")
            Me.Close()
            Me.Dispose()

        End If

    End Sub
    ''' <summary>
    ''' Upload in two passes over the rows of str. Pass one writes a log of every folder and file
    ''' for each existing local folder. Pass two creates the remote folders, uploads the files in
    ''' the same order, and records the copy in SETUP.ini. Local folders that do not exist are
    ''' gathered in str2 and reported once at the end.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim str2 As String = ""
        Dim target_d As String
        ' The "/" gives a Double that becomes the upper bound, so there is one slot per row plus
        ' one spare. For example, 3 rows give str.Length 6 and indices 0 to 3.
        Dim count_f() As Integer = New Integer(str.Length / 2) {}
        Dim Modoshisaki() As String = New String(str.Length / 2) {}
        Dim base_str(,) As String = str
        ReDim logstr(str.Length / 2)

        System.Threading.Thread.Sleep(200)
        ' Invoke waits for the UI thread, so the label shows before log building starts.
        Me.Invoke(New CallDelegate(AddressOf LabelWright2))
        target_d = ""
        Dim folder_paths() As String
        Dim folder_paths_l() As String
        Dim file_path_l() As String
        Dim file_paths_l() As String
        Dim folder_up As String
        Dim file_up As String
        Dim file_paths() As String
        Dim folder_p_directoryInfo As TKFP.IO.DirectoryInfo
        Dim ini_handler As IniFileHandler
        Dim restoration_keys() As String
        Dim i_up As Integer

        '　ログファイル作成
        While i < str.Length / 2
            'チェック
            If System.IO.Directory.Exists(base_str(i, 0)) = False Then
                ' Rows whose local folder is missing get no log, so their logstr slot stays
                ' Nothing.
                str2 = str2 & base_str(i, 0) & vbCrLf
            Else

                target_d = base_str(i, 0)                                                '保存先
                'フォルダ内のフォルダパスリスト取得
                folder_paths = System.IO.Directory.GetDirectories(target_d, "*", SearchOption.AllDirectories)
                Array.Sort(folder_paths)
                '子フォルダ内のファイルパスリスト取得
                file_paths = System.IO.Directory.GetFiles(target_d, "*", SearchOption.TopDirectoryOnly)
                '直下のフォルダの上書き先パスを記録
                Modoshisaki(i) = base_str(i, 1) & Path.GetFileName(target_d) & "_" & Now.ToString("yyyyMMddHHmmss")
                ' Modoshisaki(i) is the remote copy root: the remote base, then the local folder
                ' name, "_" and a seconds timestamp. For example, "/backup/" with C:\data gives
                ' "/backup/data_yyyyMMddHHmmss". The root record comes first and the pass-two
                ' order must match it.
                sw = "0," & target_d & vbCrLf & Modoshisaki(i) & vbCrLf
                count_f(i) = 1
                'フォルダのパス上書き先作成
                For Each f_p In folder_paths
                    ' The remote folder path is the local subpath with the local root removed and
                    ' backslashes turned to slashes. For example, C:\data\sub gives "\sub", then
                    ' "/sub", then Modoshisaki(i) & "/sub".
                    folder_up = Modoshisaki(i) & f_p.Replace(target_d, "").Replace("\", "/")
                    sw = sw & "0," & f_p & vbCrLf & folder_up & vbCrLf
                    count_f(i) += 1
                Next

                For Each f_p In file_paths
                    sw = sw & "0," & f_p & vbCrLf & Modoshisaki(i) & "/" & Path.GetFileName(f_p) & vbCrLf
                    count_f(i) += 1
                Next
                '各フォルダごとにファイルパスリスト取得
                For Each f_p In folder_paths
                    file_paths_l = System.IO.Directory.GetFiles(f_p, "*", SearchOption.TopDirectoryOnly)

                    file_up = Modoshisaki(i) & f_p.Replace(target_d, "").Replace("\", "/")

                    For Each f_n In file_paths_l

                        sw = sw & "0," & f_n & vbCrLf & file_up & "/" & Path.GetFileName(f_n) & vbCrLf
                        count_f(i) += 1
                    Next
                Next
                ' Log names, like Modoshisaki, carry only a seconds timestamp. The one-second
                ' pause keeps two rows from getting the same log name.
                System.Threading.Thread.Sleep(1000)
                ' Log order: root, sorted subfolders, top-level files, then each subfolder's
                ' files. CancelBackup depends on pass two finishing items in exactly this order.
                logstr(i) = System.IO.Directory.GetCurrentDirectory() & "\log\" & Now.ToString("yyyyMMddHHmmss") & ".log"
                System.IO.File.WriteAllText(logstr(i), sw)
            End If
            i += 1
        End While
        sw = ""
        i = 0


        'フォルダのアップロード進捗
        While i < str.Length / 2
            'チェック　再チェック
            If System.IO.Directory.Exists(base_str(i, 0)) = False Then
                str2 = str2 & base_str(i, 0) & vbCrLf
            Else
                ' Cancelling becomes possible only now, after every row's log exists for
                ' CancelBackup to rewrite.
                Me.Invoke(New CallDelegate(AddressOf button1_enable))
                Me.Invoke(New CallDelegate(AddressOf LabelWright))
                target_d = base_str(i, 0)                                                    '保存先

                'フォルダ内のフォルダパスリスト取得
                folder_paths_l = System.IO.Directory.GetDirectories(target_d, "*", SearchOption.AllDirectories)
                Array.Sort(folder_paths_l)

                '直下のファイル情報を取得
                file_path_l = System.IO.Directory.GetFiles(target_d, "*", SearchOption.TopDirectoryOnly)
                '最大100%16分割　分割数から追加数を判定
                Dim kai As Double = 100 / count_f(i)
                Dim kai_i As Integer = 1
                Dim w As Object = 0
                Dim kai_w As Integer = 0
                ' Progress step. If 100 / count is at least 0.6, every item adds round(100 /
                ' count). Otherwise kai is multiplied by 10 until it rounds above 1, and kai_i
                ' items then share one step of w. For example, 500 items give kai 0.2, then 2 with
                ' kai_i 10: 50 steps of 2. For 150 items, w is 1 per item, so Bgw passes 100 and
                ' is clamped.
                If kai >= 0.6 Then
                    w = Math.Round(100 / count_f(i), 0)
                Else
                    While Math.Round(kai, 0) <= 1
                        kai = kai * 10
                        kai_i = kai_i * 10
                    End While
                    w = CInt(kai)
                End If

                ' Remote root for this row. The sleep spaces the request before the Create call.
                folder_p_directoryInfo = New TKFP.IO.DirectoryInfo(FtpClient, Modoshisaki(i))
                Threading.Thread.Sleep(100)
                ' sw starts empty for each row, so a cancel before the root folder exists writes no
                ' record of an earlier row into this row's log.
                sw = ""
                '子フォルダを作成
                If cancel_flg = False Then
                    Try
                        ' A failed Create is handled like a cancel: CancelBackup saves what
                        ' finished, and the worker ends, which closes the form through
                        ' RunWorkerCompleted.
                        folder_p_directoryInfo.Create()
                        sw = "1," & target_d & vbCrLf & Modoshisaki(i) & vbCrLf

                    Catch ex As Exception
                        CancelBackup()
                        MessageBox.Show("アップロードが中断されました")
                        Exit Sub
                    End Try
                Else
                    CancelBackup()
                    MessageBox.Show("アップロードが中断されました")
                    Exit Sub
                End If
                'countチェック
                kai_w += 1
                ' Progress is reported only every kai_i items. kai_w is reset after each report,
                ' so leftover items at the end of a row do not add a partial step.
                If kai_w = kai_i Then
                    Bgw += w
                    ' Bgw can pass 100 because w is rounded, so the report is clamped to 100.
                    If Bgw <= 100 Then
                        BackgroundWorker1.ReportProgress(Bgw)
                        Threading.Thread.Sleep(10)
                    Else
                        BackgroundWorker1.ReportProgress(100)
                    End If
                    kai_w = 0
                End If
                '各フォルダごとにフォルダパスリスト取得
                For Each f_p In folder_paths_l
                    file_path_l = System.IO.Directory.GetFiles(f_p, "*", SearchOption.TopDirectoryOnly)
                    ' Each subfolder's remote path is rebuilt from the local relative path. The
                    ' folders come from the same sorted list used in pass one, so the "1," records
                    ' follow the log's order.
                    folder_p_directoryInfo = New TKFP.IO.DirectoryInfo(FtpClient, Modoshisaki(i) & "/" & f_p.Replace(target_d, "").Replace("\", "/"))
                    '子フォルダを作成
                    If cancel_flg = False Then
                        Try
                            folder_p_directoryInfo.Create()
                            sw = sw & "1," & f_p & vbCrLf & folder_p_directoryInfo.FullName & vbCrLf
                        Catch ex As Exception
                            CancelBackup()
                            MessageBox.Show("アップロードが中断されました")
                            Exit Sub
                        End Try
                    Else
                        CancelBackup()
                        MessageBox.Show("アップロードが中断されました")
                        Exit Sub
                    End If
                    'countチェック
                    kai_w += 1
                    If kai_w = kai_i Then
                        Bgw += w
                        If Bgw <= 100 Then
                            BackgroundWorker1.ReportProgress(Bgw)
                            Threading.Thread.Sleep(10)
                        Else
                            BackgroundWorker1.ReportProgress(100)
                            Threading.Thread.Sleep(10)
                        End If
                        kai_w = 0
                    End If
                Next
                '直下のファイル情報を取得
                file_path_l = System.IO.Directory.GetFiles(target_d, "*", SearchOption.TopDirectoryOnly)
                ' Top-level files come after all subfolders, matching the log. The remote path is
                ' the root DirectoryInfo's FullName joined directly to the file name.
                For Each f_n In file_path_l
                    folder_p_directoryInfo = New TKFP.IO.DirectoryInfo(FtpClient, Modoshisaki(i))
                    Dim FileInfo_s As System.IO.FileInfo = New System.IO.FileInfo(f_n)
                    Dim file_path_up As String = folder_p_directoryInfo.FullName & FileInfo_s.Name
                    Dim FileInfo_up As TKFP.IO.FileInfo = New TKFP.IO.FileInfo(folder_p_directoryInfo.FtpClient, file_path_up)
                    'ファイルをコピー
                    If cancel_flg = False Then
                        Try
                            ' Uploads the local file to FileInfo_up. The "1," record is added only
                            ' after this returns, so an upload that throws stays pending in the
                            ' log.
                            FileInfo_up.ReadFrom(FileInfo_s.FullName)
                            sw = sw & "1," & f_n & vbCrLf & file_path_up & vbCrLf
                        Catch ex As Exception
                            CancelBackup()
                            MessageBox.Show("アップロードが中断されました")
                            Exit Sub
                        End Try
                    Else
                        CancelBackup()
                        MessageBox.Show("アップロードが中断されました")
                        Exit Sub
                    End If
                    'countチェック
                    kai_w += 1
                    If kai_w = kai_i Then
                        Bgw += w
                        If Bgw <= 100 Then
                            BackgroundWorker1.ReportProgress(Bgw)
                            Threading.Thread.Sleep(10)
                        Else
                            BackgroundWorker1.ReportProgress(100)
                            Threading.Thread.Sleep(10)
                        End If
                        kai_w = 0
                    End If
                Next

                ' Files of each subfolder, in sorted folder order, then in GetFiles order. This
                ' matches the last block of the log.
                For Each f_p In folder_paths_l

                    folder_p_directoryInfo = New TKFP.IO.DirectoryInfo(FtpClient, Modoshisaki(i) & "/" & f_p.Replace(target_d, "").Replace("\", "/"))
                    file_path_l = System.IO.Directory.GetFiles(f_p, "*", SearchOption.TopDirectoryOnly)
                    For Each f_n In file_path_l
                        Dim FileInfo_s As System.IO.FileInfo = New System.IO.FileInfo(f_n)
                        Dim file_path_up As String = folder_p_directoryInfo.FullName & FileInfo_s.Name
                        Dim FileInfo_up As TKFP.IO.FileInfo = New TKFP.IO.FileInfo(folder_p_directoryInfo.FtpClient, file_path_up)
                        'ファイルをコピー
                        If cancel_flg = False Then
                            Try
                                FileInfo_up.ReadFrom(FileInfo_s.FullName)
                                sw = sw & "1," & f_n & vbCrLf & file_path_up & vbCrLf
                            Catch ex As Exception
                                CancelBackup()
                                MessageBox.Show("アップロードが中断されました")
                                Exit Sub
                            End Try
                        Else
                            CancelBackup()
                            MessageBox.Show("アップロードが中断されました")
                            Exit Sub
                        End If
                        'countチェック
                        kai_w += 1
                        If kai_w = kai_i Then
                            Bgw += w
                            If Bgw <= 100 Then
                                BackgroundWorker1.ReportProgress(Bgw)
                                Threading.Thread.Sleep(10)
                            Else
                                BackgroundWorker1.ReportProgress(100)
                                Threading.Thread.Sleep(10)
                            End If
                            kai_w = 0
                        End If
                    Next
                Next

                'Restoration_dataに追加
                ini_handler = New IniFileHandler("SETUP.ini")
                ' Reads the names under RESTORATION_NAME to find the highest number used so far.
                restoration_keys = ini_handler.GetSectionName("RESTORATION_NAME")
                i_up = 0

                If restoration_keys IsNot Nothing Then
                    For Each r In restoration_keys
                        r = r.Replace("RESTORATION_NAME", "")
                        ' r is a String compared with an Integer, so the text after the prefix is
                        ' converted to a number. For example, keys RESTORATION_NAME1 and
                        ' RESTORATION_NAME4 leave i_up at 4.
                        If i_up < r Then
                            i_up = r
                        End If
                    Next
                End If

                ' "+" binds tighter than "&", so the new key is "RESTORATION_NAME" followed by
                ' i_up + 1, for example RESTORATION_NAME5. Its value is the remote folder's Name.
                folder_p_directoryInfo = New TKFP.IO.DirectoryInfo(FtpClient, Modoshisaki(i))
                'リストアにバックアップ結果を追加
                ini_handler.SetProfileString("RESTORATION_NAME", "RESTORATION_NAME" & i_up + 1, folder_p_directoryInfo.Name)
                ' The other three sections are keyed by the remote folder name and store the local
                ' source, the remote base, and the restoration value.
                ini_handler.SetProfileString("RESTORATION_PATH_LIST", folder_p_directoryInfo.Name, target_d)
                ini_handler.SetProfileString("RESTORATION_PATH_LIST_SAVE", folder_p_directoryInfo.Name, base_str(i, 1))
                ini_handler.SetProfileString("RESTORATION_PATH_LIST_POINT", folder_p_directoryInfo.Name, restoration)
                '進捗100％に

                BackgroundWorker1.ReportProgress(100)
                ' Reset so that the next row's progress starts from zero.
                Bgw = 0
            End If
            ' A row that finished without cancelling no longer needs its log. Rows skipped in pass
            ' one have no log to delete.
            If logstr(i) IsNot Nothing Then System.IO.File.Delete(logstr(i))
            ' Advanced for every row, skipped ones included, so logstr_i stays equal to i for
            ' CancelBackup.
            logstr_i += 1
            i += 1
        End While
        ' Missing local folders are reported together after all rows have run.
        If str2 <> "" Then
            MessageBox.Show(str2 & "はローカルにフォルダが存在しないかパスが間違えています")
        End If

        FtpClient.Close()

    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the UI thread. The workers report only values from 0 to 100.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Runs after DoWork returns by any path, including cancel and Exit Sub, so the form always
    ''' closes with OK.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Resumes uploads from every log file in .\log. Existing "1," records are carried into sw.
    ''' Pending folder records are created remotely first, then pending file records are uploaded,
    ''' and each log is deleted once it is fully processed. Unlike the first upload, these calls are
    ''' not wrapped in Try.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        sw = ""

        Dim count_d As Integer

        '　ログファイル取得　空白なしに指定
        Dim logfiles() As String = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log")
        ' logstr and logstr_i point CancelBackup at the log currently being resumed.
        logstr = logfiles
        For logs = 0 To logfiles.Length - 1
            sw = ""
            logstr_i = logs
            count_d = 0
            '　ログファイル取得→ログ内容、ログパースに分割→パースする
            Dim sr As New System.IO.StreamReader(logfiles(logs), System.Text.Encoding.UTF8)
            Dim resu As String = sr.ReadToEnd
            sr.Close()
            '　ログパース
            Dim tmp_c() As Char = vbCrLf.ToCharArray()
            ' Splitting on both CR and LF leaves an empty element between them. Each record
            ' "0,C:\a", CRLF, "/r/a", CRLF therefore takes four elements: status line, empty,
            ' remote path, empty. That is why records are read at j and j + 2 and stepped by 4.
            Dim temp() As String = resu.Split(tmp_c)
            ' The first record is the root folder. Removing its two-character status text ("0," or
            ' "1,") leaves the local root path for the label.
            title = temp(0).Replace(temp(0).Substring(0, 2), "")                         'タイトル取得

            Dim j As Integer = 0
            While j < temp.Length
                If temp(j) <> "" Then
                    ' The first character must be 0 or 1, because Int converts it to a number.
                    ' Only pending records are counted; finished ones are copied into sw so that
                    ' CancelBackup can put them back in place.
                    If Int(Strings.Left(temp(j), 1)) = 0 Then
                        count_d += 1
                    Else
                        'ログ内容比較？
                        sw = sw & temp(j) & vbCrLf & temp(j + 2) & vbCrLf

                    End If
                    j += 4
                Else
                    j += 4
                End If
            End While
            '　進捗状況取得　10回分に分割
            Dim kai As Double = 100 / count_d
            Dim kai_i As Integer = 1
            Dim w As Integer = 0
            Dim kai_w As Integer = 0
            ' Same step calculation as the first upload, but the count covers only pending
            ' records.
            If kai >= 0.6 Then
                w = Math.Round(100 / count_d, 0)
            Else
                While Math.Round(kai, 0) <= 1
                    kai = kai * 10
                    kai_i = kai_i * 10
                End While
                w = Math.Round(kai)
            End If
            Dim r As TKFP.IO.DirectoryInfo
            Me.Invoke(New CallDelegate(AddressOf LabelWright3))
            Me.Invoke(New CallDelegate(AddressOf button1_enable))
            '　フォルダのアップロード進捗
            j = 0
            While j < temp.Length
                If temp(j) <> "" Then
                    '　アップロード成功している場合のフォルダを作成
                    If Int(Strings.Left(temp(j), 1)) = 0 Then
                        ' A pending record whose local path is an existing directory is a folder
                        ' record. Its remote path on line j + 2 is created as written in the log.
                        If System.IO.Directory.Exists(temp(j).Replace(temp(j).Substring(0, 2), "")) = True Then
                            Dim up_tf As String = temp(j + 2)
                            r = New TKFP.IO.DirectoryInfo(FtpClient, up_tf)
                            If cancel_flg = False Then
                                ' The record is rewritten with "1," so that a later CancelBackup
                                ' puts it back as finished.
                                r.Create()
                                sw = sw & temp(j).Replace(temp(j).Substring(0, 2), "1,") & vbCrLf & temp(j + 2) & vbCrLf
                            Else
                                CancelBackup()
                                MessageBox.Show("アップロードが中断されました")
                                Exit Sub
                            End If
                            kai_w += 1
                            If kai_w = kai_i Then
                                Bgw += w
                                If Bgw <= 100 Then
                                    BackgroundWorker2.ReportProgress(Bgw)
                                    Threading.Thread.Sleep(100)
                                Else
                                    BackgroundWorker2.ReportProgress(100)
                                End If
                                kai_w = 0
                            End If
                        End If
                    End If
                End If
                j += 4
            End While
            '　ファイルのアップロード進捗
            j = 0
            While j < temp.Length
                If temp(j) <> "" Then
                    ' Records whose local path is not a directory are taken as files; folder
                    ' records were already handled in the loop above.
                    If System.IO.Directory.Exists(temp(j).Replace(temp(j).Substring(0, 2), "")) = False Then
                        If Int(Strings.Left(temp(j), 1)) = 0 Then
                            Dim up_tf As String = temp(j + 2)
                            ' Drops the file name to get the remote parent path. For example,
                            ' "/b/data_x/sub/a.txt" gives "/b/data_x/sub/", and the file name is
                            ' joined back on below.
                            up_tf = up_tf.Substring(0, up_tf.Length - Path.GetFileName(up_tf).Length)                  '運営側は直下しかみない
                            r = New TKFP.IO.DirectoryInfo(FtpClient, up_tf)
                            Dim FileInfo_s As System.IO.FileInfo = New System.IO.FileInfo(temp(j).Replace(temp(j).Substring(0, 2), ""))
                            Dim file_path_up As String = r.FullName & FileInfo_s.Name
                            Dim FileInfo_up As TKFP.IO.FileInfo = New TKFP.IO.FileInfo(r.FtpClient, file_path_up)
                            If cancel_flg = False Then
                                ' Uploads the local file. An exception here is not caught: it ends
                                ' DoWork, and RunWorkerCompleted still closes the form.
                                FileInfo_up.ReadFrom(FileInfo_s.FullName)
                                sw = sw & temp(j).Replace(temp(j).Substring(0, 2), "1,") & vbCrLf & temp(j + 2) & vbCrLf

                            Else
                                CancelBackup()
                                MessageBox.Show("アップロードが中断されました")
                                Exit Sub
                            End If
                            kai_w += 1
                            If kai_w = kai_i Then
                                Bgw += w
                                If Bgw <= 100 Then
                                    BackgroundWorker2.ReportProgress(Bgw)
                                    Threading.Thread.Sleep(100)
                                Else
                                    BackgroundWorker2.ReportProgress(100)
                                End If
                                kai_w = 0
                            End If
                        End If

                    End If
                End If
                j += 4
            End While
            Bgw = 0
            ' Deleted only after both passes, so a cancelled log stays for the next resume.
            System.IO.File.Delete(logfiles(logs))
        Next
        FtpClient.Close()

    End Sub


    ''' <summary>
    ''' Closes the form with OK when the resume upload ends, however it ended.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread with the clamped percentage from the resume upload.
    ''' </summary>
    Private Sub BackgroundWorker2_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
    End Sub
    ''' <summary>
    ''' Deletes each remote path in DDN. A folder is walked twice, first to count files and folders
    ''' for the progress step, then to delete files level by level, and finally its folders are
    ''' removed deepest first. No log is kept, so a cancel closes the connection and leaves the rest
    ''' in place.
    ''' </summary>
    Private Sub BackgroundWorker3_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker3.DoWork
        Me.Invoke(New CallDelegate(AddressOf button1_enable))

        Dim di As TKFP.IO.DirectoryInfo
        Dim fi As TKFP.IO.FileInfo
        Dim Maxc As Integer
        Dim w As Object
        Dim counter As Integer
        Dim Max As Double
        Dim kai_c As Integer
        Dim l As System.Collections.ArrayList
        Dim j As Integer
        Dim dir As TKFP.IO.DirectoryInfo
        Dim dir2 As TKFP.IO.DirectoryInfo
        ' k is the field read by LabelWright4, so the label shows the current DDN entry.
        For k = 0 To DDN.Length - 1
            '選択されたフォルダ以下のフォルダを取得
            di = New TKFP.IO.DirectoryInfo(FtpClient, DDN(k))


            Me.Invoke(New CallDelegate(AddressOf LabelWright4))
            System.Threading.Thread.Sleep(10)
            'フォルダだった場合
            If di.Exists = True Then

                ' The root counts as one item, because it is deleted at the end like every
                ' subfolder.
                counter = 0
                di = New TKFP.IO.DirectoryInfo(FtpClient, DDN(k))
                counter += 1

                For Each fi In di.GetFiles()
                    counter += 1
                Next

                'ステート用フォルダリストを初期化し、最初にRoot を登録
                l = New System.Collections.ArrayList()
                ' l is both the result list and the queue of a breadth-first walk. The root is at
                ' index 0 and j is the next folder whose children have not been listed yet.
                l.Add(di)

                j = 1
                ' Each pass adds the subfolders of di, then moves to l(j) and counts its files.
                ' For example, root R with subfolders A and B gives l = R, A, B, and then A's and
                ' B's children are added after them.
                Do
                    For Each dir In di.GetDirectories()
                        l.Add(dir)
                        counter += 1
                    Next
                    If j >= l.Count Then Exit Do


                    ' l holds Objects, so FullName, and Delete later, are late-bound calls
                    ' resolved at run time.
                    di = New TKFP.IO.DirectoryInfo(FtpClient, l(j).Fullname)

                    For Each fi In di.GetFiles()
                        counter += 1
                    Next
                    j += 1
                Loop
                ' counter equals the number of file deletions plus folder deletions, so the steps
                ' add up to about 100 by the end.
                Max = 100 / counter
                Maxc = 1
                w = 0
                kai_c = 0
                If Max >= 0.6 Then
                    w = Math.Round(100 / counter, 0)

                Else
                    While Math.Round(Max, 0) <= 1
                        Max = Max * 10
                        Maxc = Maxc * 10
                    End While
                    w = CInt(Max)

                End If

                'ステート用フォルダリストを消去
                l.Clear()
                j = 1

                ' The first walk replaced di, so it is reset to the root before the deleting walk
                ' starts.
                di = New TKFP.IO.DirectoryInfo(FtpClient, DDN(k))
                'ファイル削除
                For Each fi In di.GetFiles()
                    ' A cancel here only closes the connection and returns. Files already deleted
                    ' stay deleted, and RunWorkerCompleted closes the form.
                    If cancel_flg = False Then
                        fi.Delete()
                        kai_c += 1
                        If kai_c = Maxc Then
                            Bgw += w
                            If Bgw <= 100 Then
                                BackgroundWorker3.ReportProgress(Bgw)
                                Threading.Thread.Sleep(10)
                                kai_c = 0
                            Else
                                BackgroundWorker3.ReportProgress(100)
                                kai_c = 0
                            End If
                        End If
                    Else

                        FtpClient.Close()
                        Exit Sub
                    End If


                Next
                ' The walk is rebuilt in the same breadth-first order, deleting the files in each
                ' folder as it is reached.
                l.Add(di)
                Do
                    For Each dir2 In di.GetDirectories()
                        If cancel_flg = False Then
                            l.Add(dir2)
                        Else

                            FtpClient.Close()
                            Exit Sub
                        End If
                    Next
                    ' The loop ends once every queued folder has had its subfolders listed.
                    If j >= l.Count Then Exit Do

                    'ステート用要素を得るためにフォルダリストを1つずらす

                    di = New TKFP.IO.DirectoryInfo(FtpClient, l(j).Fullname)

                    For Each fi In di.GetFiles()
                        If cancel_flg = False Then

                            fi.Delete()
                            kai_c += 1
                            If kai_c = Maxc Then
                                Bgw += w
                                If Bgw <= 100 Then
                                    BackgroundWorker3.ReportProgress(Bgw)
                                    Threading.Thread.Sleep(10)
                                    kai_c = 0
                                Else
                                    BackgroundWorker3.ReportProgress(100)
                                    kai_c = 0
                                End If
                            End If
                        Else

                            FtpClient.Close()
                            Exit Sub
                        End If
                    Next
                    j += 1

                Loop

                '削除をするにあたって子フォルダからにする必要あり
                For j = l.Count To 1 Step -1
                    ' Breadth-first order puts each parent before its children, so walking l
                    ' backwards removes children before their parents and the root last.
                    If cancel_flg = False Then
                        ' Each folder is deleted with False after all of its files and children
                        ' are gone.
                        l(j - 1).Delete(False)
                        kai_c += 1
                        If kai_c = Maxc Then
                            Bgw += w
                            If Bgw <= 100 Then
                                BackgroundWorker3.ReportProgress(Bgw)
                                Threading.Thread.Sleep(10)
                                kai_c = 0
                            Else
                                BackgroundWorker3.ReportProgress(100)
                                kai_c = 0
                            End If
                        End If

                    Else

                        FtpClient.Close()
                        Exit Sub
                    End If

                Next

                'ファイルだった場合
            Else
                ' A path that is not an existing directory is deleted as a file in one step, shown
                ' as 100%.
                fi = New TKFP.IO.FileInfo(FtpClient, DDN(k))
                fi.Delete()
                BackgroundWorker3.ReportProgress(100)
                Threading.Thread.Sleep(10)
            End If
            ' Resets the bar before the next DDN entry starts.
            BackgroundWorker3.ReportProgress(0)
            Threading.Thread.Sleep(10)
        Next
        FtpClient.Close()

    End Sub

    Private Sub BackgroundWorker3_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker3.RunWorkerCompleted
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub BackgroundWorker3_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker3.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
    End Sub
    ''' <summary>
    ''' Downloads each DL entry into DLP in two passes. Pass one logs every folder and file of
    ''' remote folders in breadth-first order. Pass two creates the local folders and copies the
    ''' files in the same order, adding "1," records to sw. Every local path goes through
    ''' IsInsideDownloadFolder, and paths it rejects are left out of both the log and the copy.
    ''' </summary>
    Private Sub BackgroundWorker4_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker4.DoWork
        ' One counter per DL entry, with a spare slot, as in the upload worker.
        Dim countd(DL.Length) As Integer
        Dim targetd As TKFP.IO.DirectoryInfo
        Dim targetf As TKFP.IO.FileInfo
        Dim folder_s As String
        Dim countc As Integer
        Dim folder_paths As System.Collections.ArrayList
        Dim folder_paths_l As System.Collections.ArrayList
        Dim file_s As TKFP.IO.FileInfo
        ReDim logstr(DL.Length)

        Me.Invoke(New CallDelegate(AddressOf LabelWright2))
        For k = 0 To DL.Length - 1
            ' The local root takes only the last segment of the remote path. For example,
            ' "/pub/data" with DLP "D:\dl" gives "D:\dl\data".
            folder_s = DLP & "\" & Path.GetFileName(DL(k))

            sw = ""

            targetd = New TKFP.IO.DirectoryInfo(FtpClient, DL(k))

            If targetd.Exists = True Then
                folder_paths = New System.Collections.ArrayList()
                countc = 1
                folder_paths.Add(targetd)
                countd(k) = 1

                ' The root record is logged only when its local path passes the check. Pass two
                ' applies the same check, so log and completions stay aligned for CancelBackup.
                If IsInsideDownloadFolder(folder_s) Then sw = sw & "0," & folder_s & vbCrLf & DL(k) & vbCrLf

                For Each targetf In targetd.GetFiles
                    If IsInsideDownloadFolder(folder_s & "\" & targetf.Name) Then sw = sw & "0," & folder_s & "\" & targetf.Name & vbCrLf & targetf.FullName & vbCrLf
                    countd(k) += 1
                Next
                ' Breadth-first walk with folder_paths as the queue. Each pass logs the subfolders
                ' of targetd, then moves to the next queued folder and logs its files.
                Do
                    For Each folder_c In targetd.GetDirectories
                        folder_paths.Add(folder_c)
                        countd(k) += 1
                        If IsInsideDownloadFolder(folder_s & "\" & folder_c.Name) Then sw = sw & "0," & folder_s & "\" & folder_c.Name & vbCrLf & folder_c.FullName & vbCrLf
                    Next
                    If countc >= folder_paths.Count Then Exit Do
                    'ステート用要素を得るためにフォルダリストを1つずらす
                    Dim folder_R As String = DLP & "\" & Path.GetFileName(DL(k))
                    ' The nested local folder is the remote path with the DL(k) prefix removed and
                    ' slashes turned into backslashes, appended to the local root.
                    Dim folder_st = folder_paths.Item(countc).FullName.Replace(DL(k), "").Replace("/", "\")
                    folder_s = folder_R & folder_st
                    targetd = New TKFP.IO.DirectoryInfo(FtpClient, folder_paths.Item(countc).Fullname)
                    For Each targetf In targetd.GetFiles()
                        If IsInsideDownloadFolder(folder_s & targetf.Name) Then sw = sw & "0," & folder_s & targetf.Name & vbCrLf & targetf.FullName & vbCrLf
                        countd(k) += 1
                    Next

                    countc += 1
                Loop
                ' Log names carry only a seconds timestamp; the pause keeps the entries' logs
                ' apart.
                System.Threading.Thread.Sleep(1000)
                ' Only remote folders get a log. A single file has nothing to resume, so its
                ' logstr slot stays Nothing.
                logstr(k) = System.IO.Directory.GetCurrentDirectory() & "\log_dl\" & Now.ToString("yyyyMMddHHmmss") & ".log"
                System.IO.File.WriteAllText(logstr(k), sw)
            Else

                ' A path that is not an existing directory counts as one item and is copied as a
                ' file in pass two.
                countd(k) = 1
                'ファイルだった場合
            End If
        Next
        ' Pass two for each entry: the progress bar is reset, the label and cancel button are
        ' updated, and then the step is recomputed from countd(k).
        For k = 0 To DL.Length - 1
            Me.BackgroundWorker4.ReportProgress(0)
            Me.Invoke(New CallDelegate(AddressOf LabelWright5))
            Me.Invoke(New CallDelegate(AddressOf button1_enable))
            ' Same step rule as the upload. countd counts every item, including ones the path
            ' check skips, and kai_w also advances for those.
            Dim kai As Double = 100 / countd(k)
            Dim kai_i As Integer = 1
            Dim w As Object = 0
            Dim kai_w As Integer = 0
            If kai >= 0.6 Then
                w = Math.Round(100 / countd(k), 0)
            Else
                While Math.Round(kai, 0) <= 1
                    kai = kai * 10
                    kai_i = kai_i * 10
                End While
                w = CInt(kai)
            End If


            folder_s = DLP & "\" & Path.GetFileName(DL(k))
            sw = ""
            targetd = New TKFP.IO.DirectoryInfo(FtpClient, DL(k))

            If targetd.Exists = True Then
                folder_paths_l = New System.Collections.ArrayList()
                ' Reuses the field i as the queue position for this walk, starting after the root
                ' at index 0.
                i = 1
                If cancel_flg = False Then

                    folder_paths_l.Add(targetd)
                    If IsInsideDownloadFolder(folder_s) Then
                        ' The local folder is created before any file is copied into it, and is
                        ' logged as finished only when the path check passes.
                        System.IO.Directory.CreateDirectory(folder_s)
                        sw = sw & "1," & folder_s & vbCrLf & DL(k) & vbCrLf
                    End If
                Else
                    CancelBackup()
                    MessageBox.Show("ダウンロードを終了しました")
                    Exit Sub
                End If

                kai_w += 1
                If kai_w = kai_i Then
                    Bgw += w
                    If Bgw <= 100 Then
                        BackgroundWorker4.ReportProgress(Bgw)
                        Threading.Thread.Sleep(10)
                        kai_w = 0
                    Else
                        BackgroundWorker4.ReportProgress(100)
                        kai_w = 0
                    End If
                End If

                For Each targetf In targetd.GetFiles
                    If cancel_flg = False Then
                        If IsInsideDownloadFolder(folder_s & "\" & targetf.Name) Then
                            ' Copies the remote file to the local path, overwriting any existing
                            ' file.
                            targetf.CopyTo(folder_s & "\" & targetf.Name, True)
                            sw = sw & "1," & folder_s & targetf.Name & vbCrLf & targetf.FullName & vbCrLf
                        End If
                    Else
                        CancelBackup()
                        MessageBox.Show("ダウンロードを終了しました")
                        Exit Sub
                    End If
                    kai_w += 1
                    If kai_w = kai_i Then
                        Bgw += w
                        If Bgw <= 100 Then
                            BackgroundWorker4.ReportProgress(Bgw)
                            Threading.Thread.Sleep(10)
                            kai_w = 0
                        Else
                            BackgroundWorker4.ReportProgress(100)
                            kai_w = 0
                        End If
                    End If

                Next
                Do
                    For Each folder_c In targetd.GetDirectories

                        If cancel_flg = False Then

                            folder_paths_l.Add(folder_c)
                            If IsInsideDownloadFolder(folder_s & "\" & folder_c.Name) Then
                                System.IO.Directory.CreateDirectory(folder_s & "\" & folder_c.Name)
                                sw = sw & "1," & folder_s & "\" & folder_c.Name & vbCrLf & folder_c.FullName & vbCrLf
                            End If
                        Else
                            CancelBackup()
                            MessageBox.Show("ダウンロードを終了しました")
                            Exit Sub
                        End If
                        kai_w += 1
                        If kai_w = kai_i Then
                            Bgw += w
                            If Bgw <= 100 Then
                                BackgroundWorker4.ReportProgress(Bgw)
                                Threading.Thread.Sleep(10)
                                kai_w = 0
                            Else
                                BackgroundWorker4.ReportProgress(100)
                                kai_w = 0
                            End If
                        End If
                    Next
                    ' Stops once every queued folder has had its subfolders created.
                    If i >= folder_paths_l.Count Then Exit Do
                    'ステート用要素を得るためにフォルダリストを1つずらす
                    Dim folder_R As String = DLP & "\" & Path.GetFileName(DL(k))
                    Dim folder_st = folder_paths_l.Item(i).FullName.Replace(DL(k), "").Replace("/", "\")
                    folder_s = folder_R & folder_st
                    targetd = New TKFP.IO.DirectoryInfo(FtpClient, folder_paths_l.Item(i).Fullname)
                    For Each targetf In targetd.GetFiles()
                        If cancel_flg = False Then
                            If IsInsideDownloadFolder(folder_s & targetf.Name) Then
                                targetf.CopyTo(folder_s & targetf.Name, True)

                                sw = sw & "1," & folder_s & "\" & targetf.Name & vbCrLf & targetf.FullName & vbCrLf
                            End If

                        Else
                            CancelBackup()
                            MessageBox.Show("ダウンロードを終了しました")
                            Exit Sub
                        End If
                        kai_w += 1
                        If kai_w = kai_i Then
                            Bgw += w
                            If Bgw <= 100 Then
                                BackgroundWorker4.ReportProgress(Bgw)
                                Threading.Thread.Sleep(10)
                                kai_w = 0
                            Else
                                BackgroundWorker4.ReportProgress(100)
                                kai_w = 0
                            End If

                        End If
                    Next


                    i += 1
                Loop
            Else


                ' The entry is taken as a single file and copied straight to DLP\<name> when that
                ' path passes the check.
                file_s = New TKFP.IO.FileInfo(FtpClient, DL(k))

                If IsInsideDownloadFolder(folder_s) Then file_s.CopyTo(folder_s, True)


                BackgroundWorker4.ReportProgress(100)
                Threading.Thread.Sleep(10)

            End If
            Bgw = 0
            ' Logs of entries that finished without cancelling are removed. logstr_i moves in step
            ' with k for CancelBackup.
            If logstr(k) IsNot Nothing Then System.IO.File.Delete(logstr(k))
            logstr_i += 1
        Next

        FtpClient.Close()

    End Sub

    ''' <summary>
    ''' Returns True only when localPath resolves to a path strictly below DLP. Both paths are
    ''' normalised first, so ".." segments are resolved before the comparison. Any exception from
    ''' path handling gives False.
    ''' </summary>
    Private Function IsInsideDownloadFolder(ByVal localPath As String) As Boolean
        Try
            Dim basePath As String = Path.GetFullPath(DLP & "\")
            ' With the trailing separator, the prefix test matches only paths inside DLP. For
            ' example, base "D:\dl\" rejects "D:\dl2\a".
            If Not basePath.EndsWith(Path.DirectorySeparatorChar) Then basePath &= Path.DirectorySeparatorChar
            Dim fullPath As String = Path.GetFullPath(localPath)
            ' The comparison ignores case. The length test rejects DLP itself, and "D:\dl\..\x"
            ' becomes "D:\x" and fails the prefix test.
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs on the UI thread with the clamped percentage from the download worker.
    ''' </summary>
    Private Sub BackgroundWorker4_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker4.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
    End Sub
    ''' <summary>
    ''' Closes the form with OK when the download ends, including after a cancel.
    ''' </summary>
    Private Sub BackgroundWorker4_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker4.RunWorkerCompleted
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Resumes downloads from every log in .\log_dl. Finished records are carried into sw. Each
    ''' pending record is handled in log order: a remote directory becomes a local folder, and
    ''' anything else is copied as a file to the local path on its status line.
    ''' </summary>
    Private Sub BackgroundWorker5_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker5.DoWork
        Dim count_d As Integer
        Dim up As TKFP.IO.DirectoryInfo
        Dim uf As TKFP.IO.FileInfo
        count_d = 0

        ' As in the resume upload, logstr and logstr_i follow the log being processed so that
        ' CancelBackup rewrites that log.
        Dim logfiles() As String = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory() & "\log_dl")
        logstr = logfiles
        For logs = 0 To logfiles.Length - 1
            sw = ""
            logstr_i = logs
            count_d = 0
            '　ログファイル取得　空白なしに指定

            '　ログファイル取得→ログ内容、ログパースに分割→パースする
            Dim sr As New System.IO.StreamReader(logfiles(logs), System.Text.Encoding.UTF8)
            Dim resu As String = sr.ReadToEnd
            sr.Close()
            '　ログパース
            Dim tmp_c() As Char = vbCrLf.ToCharArray()
            Dim temp() As String = resu.Split(tmp_c)
            title = temp(0).Replace(temp(0).Substring(0, 2), "")                         'タイトル取得

            Dim j As Integer = 0
            While j < temp.Length
                If temp(j) <> "" Then
                    If Int(Strings.Left(temp(j), 1)) = 0 Then
                        count_d += 1
                    Else
                        'ログ内容比較？
                        sw = sw & temp(j) & vbCrLf & temp(j + 2) & vbCrLf

                    End If
                    j += 4
                Else
                    j += 4
                End If
            End While
            '　進捗状況取得　10回分に分割
            Dim kai As Double = 100 / count_d
            Dim kai_i As Integer = 1
            Dim w As Integer = 0
            Dim kai_w As Integer = 0
            If kai >= 0.6 Then
                w = Math.Round(100 / count_d, 0)
            Else
                While Math.Round(kai, 0) <= 1
                    kai = kai * 10
                    kai_i = kai_i * 10
                End While
                w = Math.Round(kai)
            End If


            Me.Invoke(New CallDelegate(AddressOf LabelWright6))
            Me.Invoke(New CallDelegate(AddressOf button1_enable))
            '　フォルダのアップロード進捗
            j = 0
            While j < temp.Length
                If temp(j) <> "" Then
                    '　アップロード成功している場合のフォルダを作成
                    If Int(Strings.Left(temp(j), 1)) = 0 Then
                        ' Folder or file is decided from the remote side, with Exists on the path
                        ' from line j + 2.
                        up = New TKFP.IO.DirectoryInfo(FtpClient, temp(j + 2))
                        If up.Exists = True Then
                            If cancel_flg = False Then
                                ' Creates the local folder given on the status line, after
                                ' removing its status text.
                                System.IO.Directory.CreateDirectory(temp(j).Replace(temp(j).Substring(0, 2), ""))
                                sw = sw & temp(j).Replace(temp(j).Substring(0, 2), "1,") & vbCrLf & temp(j + 2) & vbCrLf

                            Else
                                CancelBackup()
                                MessageBox.Show("アップロードが中断されました")
                                Exit Sub
                            End If
                            kai_w += 1
                            If kai_w = kai_i Then
                                Bgw += w
                                If Bgw <= 100 Then
                                    BackgroundWorker5.ReportProgress(Bgw)
                                    Threading.Thread.Sleep(100)
                                Else
                                    BackgroundWorker5.ReportProgress(100)
                                End If
                                kai_w = 0
                            End If
                        Else
                            ' Any pending record whose remote path is not a directory is copied as
                            ' a file.
                            uf = New TKFP.IO.FileInfo(FtpClient, temp(j + 2))
                            If cancel_flg = False Then

                                ' Copies the remote file to the logged local path, overwriting any
                                ' existing file.
                                uf.CopyTo(temp(j).Replace(temp(j).Substring(0, 2), ""), True)
                                sw = sw & temp(j).Replace(temp(j).Substring(0, 2), "1,") & vbCrLf & temp(j + 2) & vbCrLf

                            Else
                                CancelBackup()
                                MessageBox.Show("アップロードが中断されました")
                                Exit Sub
                            End If
                            kai_w += 1
                            If kai_w = kai_i Then
                                Bgw += w

                                If Bgw <= 100 Then
                                    BackgroundWorker5.ReportProgress(Bgw)
                                    Threading.Thread.Sleep(100)
                                Else
                                    BackgroundWorker5.ReportProgress(100)
                                End If
                                kai_w = 0
                            End If

                        End If
                    End If
                End If

                j += 4
            End While

            Bgw = 0
            ' Deleted only after every record is processed, so a cancelled log remains for another
            ' resume.
            System.IO.File.Delete(logfiles(logs))
        Next

        FtpClient.Close()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread with the clamped percentage from the resume download.
    ''' </summary>
    Private Sub BackgroundWorker5_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker5.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
    End Sub
    ''' <summary>
    ''' Closes the form with OK when the resume download ends.
    ''' </summary>
    Private Sub BackgroundWorker5_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker5.RunWorkerCompleted
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub
#Region "接続関連"
    ''' <summary>
    ''' Builds the FTP client from Form1's user, password and target and opens the connection.
    ''' Returns True only when Connect succeeds. A refused connection closes and clears FtpClient.
    ''' An exception shows a network message, and the function then returns its default, False.
    ''' </summary>
    Private Function Connect() As Boolean
        Dim logon As New BasicFtpLogon(Form1.user, Form1.password)
        Dim server As String = Form1.target
        ' Plain FTP control port.
        Dim port As Integer = 21

        '接続
        FtpClient = New FtpClient(logon, server, port)
        ' Passive mode, UNIX-style LIST parsing, and keep-alive sent every 55 seconds, under the
        ' 60-second timeout.
        FtpClient.ConnectionMode = ConnectionModes.Passive
        FtpClient.ListType = ListType.List
        FtpClient.KeepAlive = True
        FtpClient.TimeOutInterval = 60
        FtpClient.KeepAliveInterval = 55
        FtpClient.ListDataLoader = New UnixListDataLoader


        ' Handlers are attached before connecting, so the login exchange also reaches Form1's log.
        AddHandler FtpClient.MessageReceive, AddressOf FtpClient_MessageReceive2
        AddHandler FtpClient.MessageSend, AddressOf FtpClient_MessageSend2
        Try
            If Not FtpClient.Connect() Then

                FtpClient.Close()
                FtpClient = Nothing
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' No Return on this path, so Load receives False and shows its own failure message as
            ' well.
            MessageBox.Show("ネットワーク接続していません")

        End Try


    End Function

    ''' <summary>
    ''' Client messages can arrive on a worker thread, so the text is passed to the UI thread
    ''' through Invoke before it touches Form1's RichTextBox.
    ''' </summary>
    Private Sub FtpClient_MessageReceive2(ByVal sender As Object, ByVal e As TKFP.Net.MessageArgs)
        '文字列を追加するメソッドの
        'デリゲートを作成
        Dim d As New ProcBridge(AddressOf WriteLog_MessageReceive)
        'invokeする
        Me.Invoke(d, e.Message & vbCrLf)
    End Sub

    ''' <summary>
    ''' Same route as received messages, with the sent text passed to WriteLog_MessageSend.
    ''' </summary>
    Private Sub FtpClient_MessageSend2(ByVal sender As Object, ByVal e As TKFP.Net.MessageArgs)
        '文字列を追加するメソッドの
        'デリゲートを作成
        Dim d As New ProcBridge(AddressOf WriteLog_MessageSend)
        'invokeする
        Me.Invoke(d, e.Message & vbCrLf)
    End Sub

    ''' <summary>
    ''' Server replies appear in black. Focus and Refresh make the new text visible while a worker
    ''' is busy.
    ''' </summary>
    Private Sub WriteLog_MessageReceive(ByVal str As String)
        Form1.Form1Instance.RichTextBox1.SelectionColor = Color.Black
        Form1.Form1Instance.RichTextBox1.AppendText(str)
        Form1.Form1Instance.RichTextBox1.Focus()
        Form1.Form1Instance.RichTextBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Commands sent to the server appear in blue.
    ''' </summary>
    Private Sub WriteLog_MessageSend(ByVal str As String)
        Form1.Form1Instance.RichTextBox1.SelectionColor = Color.Blue
        Form1.Form1Instance.RichTextBox1.AppendText(str)
        Form1.Form1Instance.RichTextBox1.Focus()
        Form1.Form1Instance.RichTextBox1.Refresh()

    End Sub
#End Region

    ''' <summary>
    ''' Reads the field i, so it must be invoked while i holds the row being uploaded.
    ''' </summary>
    Private Sub LabelWright()
        Label1.Text = str(i, 0) & "をアップロード中..."
    End Sub
    Private Sub LabelWright2()
        Label1.Text = "ログファイルを作成中..."
    End Sub
    ''' <summary>
    ''' Shows the local root path read from the log being resumed.
    ''' </summary>
    Private Sub LabelWright3()
        Label1.Text = title & "をアップロード中..."
    End Sub
    ''' <summary>
    ''' Reads the field k, set by the delete loop just before the Invoke call.
    ''' </summary>
    Private Sub LabelWright4()
        Label1.Text = DDN(k) & "を削除中..."
    End Sub
    ''' <summary>
    ''' Reads the field k, set by the download loop just before the Invoke call.
    ''' </summary>
    Private Sub LabelWright5()
        Label1.Text = DL(k) & "をダウンロード中..."
    End Sub
    ''' <summary>
    ''' Shows the local root path from the download log being resumed.
    ''' </summary>
    Private Sub LabelWright6()
        Label1.Text = title & "をダウンロード中..."
    End Sub
    Private Sub LabelWright7()
        Form1.Form1Instance.RichTextBox1.SelectionColor = Color.Red
        Form1.Form1Instance.RichTextBox1.AppendText("処理が中断されました" & vbCrLf)
    End Sub
    ''' <summary>
    ''' Called from workers through Invoke, because controls must be changed on the UI thread.
    ''' </summary>
    Private Sub button1_enable()
        Button1.Enabled = True
    End Sub
    ''' <summary>
    ''' Only requests a cancel: the worker sees cancel_flg before its next item, then saves progress
    ''' and closes the form. Disabling the button blocks repeated clicks.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        cancel_flg = True
        Button1.Enabled = False
        Label1.Text = "キャンセル中です..."
    End Sub
#End Region

    '　ログとログパースを比較しアップロード完了したものは後は消去前はログに追加　あればログから成功したものを消す
    Private Sub CancelBackup()
        ' Merges the finished records in sw into the current log by position. The first lines come
        ' from sw, and each later line keeps the log's line at the same index. For example, a log
        ' with A, B and C pending and sw holding the finished A gives "1,A", rA, "0,B", rB, "0,C",
        ' rC. This works only if sw holds finished records in the same order as the log begins.
        Dim sw_ary() As String
        Dim tmp_c() As Char = vbCrLf.ToCharArray()
        Dim joingct As Integer
        Dim joingct2 As Integer
        Dim join_word As String
        Dim sw_l() As String
        Dim sw_rn() As String
        Dim sr As System.IO.StreamReader
        Dim resu As String
        'ログの読み込み
        sr = New System.IO.StreamReader(logstr(logstr_i), System.Text.Encoding.UTF8)
        resu = sr.ReadToEnd
        sr.Close()

        ' Splitting on CR and LF leaves empty elements, which both loops below skip.
        sw_l = sw.Split(tmp_c)
        sw_rn = resu.Split(tmp_c)

        ' Each log line adds a text element and an empty one to sw_rn, so half its length leaves
        ' at least one slot per non-empty line.
        ReDim sw_ary((sw_rn.Length / 2))

        joingct = 0
        ' Finished lines take the first joingct slots.
        For Each s In sw_l
            If s <> "" Then
                sw_ary(joingct) = s
                joingct += 1
            End If
        Next
        joingct2 = 0
        For Each s In sw_rn
            If s <> "" Then
                ' Log lines whose position is already filled from sw are skipped, so each "1,"
                ' line replaces the "0," line at the same position.
                If joingct2 >= joingct Then
                    sw_ary(joingct2) = s
                    joingct2 += 1
                Else
                    joingct2 += 1
                End If
            End If
        Next

        join_word = ""
        ' Empty slots, including the spare at the end, are dropped when joining.
        For Each j In sw_ary
            If j <> "" Then
                join_word = join_word & j & vbCrLf
            End If
        Next
        ' Overwrites the log, so a later resume skips records now marked "1,".
        System.IO.File.WriteAllText(logstr(logstr_i), join_word)

        ' Also closes the connection, so the worker only needs to show its message and return.
        FtpClient.Close()
    End Sub
End Class
