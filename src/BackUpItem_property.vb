Imports TKFP.Net
Imports TKFP.IO

Public Class BackUpItem_property

    Private FtpClient As FtpClient
    Private CurrentDirectory As DirectoryInfo
    Private target As String
    Private user As String
    Private password As String

    ''' <summary>
    ''' Asks for confirmation first, then calls Connect to check that the save path in TextBox2 can
    ''' be listed on the FTP server. Only then are the INI values written, so a path that cannot be
    ''' reached is never stored.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        'Check
        If MessageBox.Show("プロパティを書き換えますか?", "確認", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        ' Connect depends on target, user and password, which the Load handler fills in. The
        ' dialog must therefore have loaded before OK is pressed.
        If Connect() Then
            Dim inifile As New IniFileHandler("SETUP.ini")

            'Write
            inifile.SetProfileString("BACKUP_PATH_LIST_SAVE", Label4.Text, TextBox2.Text)
            ' Each value is stored under its own section, with Label4.Text as the key, so one
            ' item's save path, title and note share the same key name. A multi-line title becomes
            ' a single INI line by storing each line break as the two characters "\n".
            inifile.SetProfileString("BACKUP_PATH_LIST_TITLE", Label4.Text, TextBox3.Text.Replace(vbNewLine, "\n"))
            ' The note is stored the same way, with each line break as "\n". The Load handler
            ' turns "\n" back into Environment.NewLine for TextBox1.
            inifile.SetProfileString("BACKUP_PATH_LIST_NOTE", Label4.Text, TextBox1.Text.Replace(Environment.NewLine, "\n"))

            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("保存先が存在しません", "ERROR")
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when the login succeeds and the directory named in TextBox2 can be listed.
    ''' The client is built fresh on every call and closed on every path out, so no connection
    ''' outlives the check.
    ''' </summary>
    Private Function Connect() As Boolean

        Dim logon As New BasicFtpLogon(Me.user, Me.password)
        ' Port 21 is fixed. The host comes from BACKUP_PLACE, and if that key is missing, the host
        ' is the "*" default.
        Me.FtpClient = New FtpClient(logon, Me.target, 21)

        Me.FtpClient.ConnectionMode = TKFP.Net.ConnectionModes.Active
        Me.FtpClient.ListType = TKFP.Net.ListType.List
        Me.FtpClient.ListCacheValidityInterval = 60
        Me.FtpClient.FileSystemCacheValidityInterval = 60

        Me.FtpClient.ListDataLoader = New UnixListDataLoader() ' Reads long list format

        ' A failed connect closes the client and clears the field before returning False, so
        ' DirectoryInfo is never built on a dead client.
        If Not FtpClient.Connect() Then
            FtpClient.Close()
            FtpClient = Nothing
            Return False
        End If

        CurrentDirectory = New DirectoryInfo(FtpClient, TextBox2.Text)

        'OK
        Try
            ' The listing result is thrown away. Only whether it throws matters, and any exception
            ' counts as "path does not exist".
            CurrentDirectory.GetDirectories()
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Finally runs before either Return value leaves the function, so the connection is
            ' closed on success and on failure.
            FtpClient.Close()
        End Try
    End Function

    Private Sub BackUpItem_property_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim inifile As New IniFileHandler("SETUP.ini")
        Me.target = inifile.GetProfileString("BACKUP_PLACE", "BACKUP_PLACE", "*")
        Me.user = inifile.GetProfileString("USER", "USER", "*")
        Try
            ' If the stored value is not valid Base64 or does not decrypt, the exception is
            ' swallowed and the password becomes empty. This includes the "*" default returned
            ' when the key is missing, which is not valid Base64.
            Me.password = DecryptString(inifile.GetProfileString("PASSWORD", "PASSWORD", "*"), "YOUR_ENCRYPTION_KEY")
        Catch ex As Exception
            Me.password = ""
        End Try

        'Init Textbox
        Me.TextBox2.Text = inifile.GetProfileString("BACKUP_PATH_LIST_SAVE", Me.Label4.Text, "*")
        Me.TextBox1.Text = inifile.GetProfileString("BACKUP_PATH_LIST_NOTE", Me.Label4.Text, "*").Replace("\n", Environment.NewLine)
        ' Unlike the note on the line above, the title is read without turning "\n" back into line
        ' breaks.
        Me.TextBox3.Text = inifile.GetProfileString("BACKUP_PATH_LIST_TITLE", Me.Label4.Text, "*")

    End Sub

    ''' <summary>
    ''' The same key bytes are resized to the DES key length and to the IV length, so Key and IV are
    ''' derived from one string. DecryptString must use the identical key to reverse this. The
    ''' output is Base64 so it fits in an INI value.
    ''' </summary>
    Public Shared Function EncryptString(ByVal str As String, ByVal key As String) As String
        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(key)

        'DESCryptoServiceProviderオブジェクトの作成
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()

        '共有鍵と初期化ベクターを決定する
        des.Key = ResizeBytesArray(keyBytes, des.Key.Length)
        des.IV = ResizeBytesArray(keyBytes, des.IV.Length)

        '暗号化する
        Dim encrypted As Byte()
        Using ms As New System.IO.MemoryStream()
            'ICryptoTransformの作成
            Dim encrytor As System.Security.Cryptography.ICryptoTransform = _
                des.CreateEncryptor()
            'CryptoStreamの作成
            Using cs As New System.Security.Cryptography.CryptoStream(ms, _
                encrytor, System.Security.Cryptography.CryptoStreamMode.Write)
                '書き込む
                cs.Write(strBytes, 0, strBytes.Length)
                ' FlushFinalBlock pads and writes the last partial block. Without it, ms would be
                ' missing the final block. It must run before ms.ToArray reads the bytes.
                cs.FlushFinalBlock()

                encrypted = ms.ToArray()
            End Using
        End Using

        'バイト型配列を文字列にして返す
        Return Convert.ToBase64String(encrypted)
    End Function

    ''' <summary>
    ''' Mirrors EncryptString: Base64 decode, then the same Key and IV derivation. A wrong key or
    ''' corrupted text makes reading throw, which the Load handler catches.
    ''' </summary>
    Public Shared Function DecryptString(ByVal str As String, ByVal key As String) As String
        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = Convert.FromBase64String(str)
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(key)

        'DESCryptoServiceProviderオブジェクトの作成
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()

        '共有鍵と初期化ベクターを決定する
        des.Key = ResizeBytesArray(keyBytes, des.Key.Length)
        des.IV = ResizeBytesArray(keyBytes, des.IV.Length)

        '復号化する
        Dim decrypted As String
        Using ms As New System.IO.MemoryStream(strBytes)
            'ICryptoTransformの作成
            Dim decryptor As System.Security.Cryptography.ICryptoTransform = _
                des.CreateDecryptor()
            'CryptoStreamの作成
            Using cs As New System.Security.Cryptography.CryptoStream(ms, _
                decryptor, System.Security.Cryptography.CryptoStreamMode.Read)
                'CryptoStreamから読み込むときに、文字コードを指定して、文字列に変換する
                Using sr As New System.IO.StreamReader(cs, _
                    System.Text.Encoding.UTF8)
                    decrypted = sr.ReadToEnd()
                End Using
            End Using
        End Using

        Return decrypted
    End Function

    ''' <summary>
    ''' Fits the key bytes to newSize. Shorter input is copied and zero-padded. Longer input is
    ''' XOR-folded, so byte i lands at index i Mod newSize. For example, 10 bytes into 8 gives
    ''' newBytes(0) = b0 Xor b8, newBytes(1) = b1 Xor b9, and b2..b7 unchanged.
    ''' </summary>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal _
        newSize As Integer) As Byte()
        Dim newBytes(newSize - 1) As Byte

        If bytes.Length <= newSize Then
            '新しい配列の方が大きい時はコピー
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next i
        Else
            '新しい配列の方が小さい時はXORをとりながらコピー
            Dim newIndex As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                ' newBytes starts as all zeros, so the first pass simply copies and later passes
                ' XOR into what is already there.
                newBytes(newIndex) = newBytes(newIndex) Xor bytes(i)
                newIndex += 1
                If newIndex >= newBytes.Length Then
                    newIndex = 0
                End If
            Next i
        End If

        Return newBytes
    End Function

End Class
