Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Setup form that tests an FTP login and directory listing with the entered host, user, password
''' and path, and writes them to SETUP.ini only when that test succeeds.
''' </summary>
Public Class SET_UP

    ''' <summary>
    ''' Both fields are set by Connect, which replaces FtpClient on every call.
    ''' </summary>
    Private FtpClient As TKFP.Net.FtpClient
    Private CurrentDirectory As TKFP.IO.DirectoryInfo

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        ' Answering No returns before any connection attempt or file write.
        If MessageBox.Show("設定ファイルを書き換えてもよろしいですか？", "確認", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
            Return
        End If

        '接続テスト
        Dim sucess As Boolean = Connect()

        ' A failed test leaves the form open and SETUP.ini unchanged, so the user can correct the
        ' fields and retry.
        If Not sucess Then
            Dim message As String = "接続に失敗しました" + vbCrLf + vbCrLf + "設定情報を見直してください"
            MessageBox.Show(message, "接続失敗")
            Return
        End If

        '接続成功の場合パスワードの暗号化
        Dim ini As New IniFileHandler("SETUP.ini")
        ' Only the password is encrypted; the other values are stored as typed, and reading the
        ' password back needs DecryptString with this same key string.
        Dim PassWord As String = EncryptString(パスワード.Text, "YOUR_ENCRYPTION_KEY")

        ' Each value is written under a section and key of the same name.
        ini.SetProfileString("BACKUP_PLACE", "BACKUP_PLACE", ホスト.Text)
        ini.SetProfileString("USER", "USER", ユーザー.Text)
        ini.SetProfileString("PASSWORD", "PASSWORD", PassWord)
        ini.SetProfileString("PATH", "PATH", TextBox1.Text)

        MessageBox.Show("設定を変更しました")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns True only when logon to port 21 in passive mode succeeds and the path in TextBox1
    ''' can be listed; the session is closed before returning either way.
    ''' </summary>
    Private Function Connect() As Boolean

        Dim logon As New TKFP.Net.BasicFtpLogon(ユーザー.Text, パスワード.Text)
        FtpClient = New TKFP.Net.FtpClient(logon, ホスト.Text, 21)
        FtpClient.ConnectionMode = TKFP.Net.ConnectionModes.Passive
        FtpClient.ListType = TKFP.Net.ListType.Unix
        FtpClient.ListCacheValidityInterval = 60
        FtpClient.FileSystemCacheValidityInterval = 60


        FtpClient.ListDataLoader = New TKFP.IO.UnixListDataLoader()

        Try
            FtpClient.Connect()
            CurrentDirectory = New TKFP.IO.DirectoryInfo(FtpClient, TextBox1.Text)
            Try
                ' The listing result is discarded; the call only proves the path exists and can be
                ' read.
                CurrentDirectory.GetDirectories()
                Return True
            Catch ex As Exception
                Return False
            Finally
                ' Runs on both the True and False returns, so a connection that opened is not left
                ' open.
                FtpClient.Close()
            End Try
        Catch ex As Exception
            ' Reached when Connect or the DirectoryInfo constructor throws; FtpClient is cleared
            ' so no half-opened client is kept.
            FtpClient.Close()
            FtpClient = Nothing
            Return False
        End Try

    End Function

    Private Sub キャンセル_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles キャンセル.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Shared Function EncryptString(ByVal str As String, ByVal key As String) As String

        Dim desp As New System.Security.Cryptography.DESCryptoServiceProvider()
        '文字列をバイト型配列に
        Dim strBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(str)
        '共有キーとIVを設定
        '共有キーは、8バイト必須
        'IVは、8バイト必須
        Dim bytesKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        ' Key and IV are both derived from the same key bytes, so DecryptString must derive them
        ' identically to reverse the result.
        desp.Key = ResizeBytesArray(bytesKey, desp.Key.Length)
        desp.IV = ResizeBytesArray(bytesKey, desp.IV.Length)

        Dim encStream As New System.IO.MemoryStream()
        '暗号化オブジェクトの作成
        Dim encryptor As System.Security.Cryptography.ICryptoTransform = desp.CreateEncryptor()
        'ストリームの作成
        Dim encCryptStream As New System.Security.Cryptography.CryptoStream( _
                encStream, encryptor, _
                System.Security.Cryptography.CryptoStreamMode.Write)
        '暗号化する
        encCryptStream.Write(strBytes, 0, strBytes.Length)
        ' Writes the final padded block; without it ToArray would lack the last block of
        ' ciphertext.
        encCryptStream.FlushFinalBlock()
        '暗号化されたデータを取得
        Dim encBytes As Byte() = encStream.ToArray()

        '後始末
        encCryptStream.Close()
        encStream.Close()
        '文字列に変換
        Return System.Convert.ToBase64String(encBytes)

    End Function
    ''' <summary>
    ''' 文字列復号
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="key">暗号化と同じキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DecryptString(ByVal str As String, ByVal key As String) As String

        Dim desp As New System.Security.Cryptography.DESCryptoServiceProvider()
        Dim bytesKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        desp.Key = ResizeBytesArray(bytesKey, desp.Key.Length)
        desp.IV = ResizeBytesArray(bytesKey, desp.IV.Length)

        ' Throws FormatException if the stored text is not valid Base64.
        Dim encBytes As Byte() = System.Convert.FromBase64String(str)

        Dim decStream As New System.IO.MemoryStream(encBytes)
        Dim decryptor As System.Security.Cryptography.ICryptoTransform = desp.CreateDecryptor()
        Dim decCryptStream As New System.Security.Cryptography.CryptoStream( _
            decStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Read)
        Dim sr As New System.IO.StreamReader(decCryptStream, System.Text.Encoding.UTF8)
        Dim decStr As String = sr.ReadToEnd()
        '後始末
        sr.Close()
        decCryptStream.Close()
        decStream.Close()

        Return decStr

    End Function
    ''' <summary>
    ''' サイズの変更
    ''' </summary>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()

        ' Result is always newSize bytes, starting as zeros: shorter input is copied and
        ' zero-padded, longer input is XOR-folded.
        Dim newBytes(newSize - 1) As Byte
        If bytes.Length <= newSize Then
            Dim i As Integer
            For i = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next i
        Else
            Dim j As Integer = 0
            Dim i As Integer
            For i = 0 To bytes.Length - 1
                ' Example with 10 input bytes and newSize 8: bytes 0 to 7 fill positions 0 to 7,
                ' then bytes 8 and 9 are XORed into positions 0 and 1.
                newBytes(j) = newBytes(j) Xor bytes(i)
                j += 1
                ' Wraps the write position back to the start once every position has been used.
                If newBytes.Length <= j Then
                    j = 0
                End If
            Next i
        End If
        Return newBytes

    End Function

    ''' <summary>
    ''' Only the saved PATH is loaded, with "*" when the entry is missing.
    ''' </summary>
    Private Sub SET_UP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'バックアップ先が書き込まれている
        Dim ini As New IniFileHandler("SETUP.ini")
        'テキストボックスに文字列の貼り付け
        Me.TextBox1.Text = ini.GetProfileString("PATH", "PATH", "*")

    End Sub
End Class
