Imports TKFP
Imports TKFP.Net
Imports TKFP.IO

Public Class backup_set

	''' <summary>
	''' Assigned anew on each Connect call and closed before Connect returns, so it is never left
	''' open between clicks; on a failed connect it is reset to Nothing.
	''' </summary>
	Private FtpClient As FtpClient
	''' <summary>
	''' Remote directory built from the path typed in TextBox2; listing it is the only check that
	''' the save location exists.
	''' </summary>
	Private CurrentDirectory As DirectoryInfo
	''' <summary>
	''' target, user and password are filled from SETUP.ini when the form loads and are read only by
	''' Connect, so Connect depends on the Load handler having run first.
	''' </summary>
	Private target As String
	Private user As String
	Private password As String

	'OKボタン
	Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
		'確認
		Dim choice = MessageBox.Show("バックアップリストに登録してもよろしいですか？", "確認", MessageBoxButtons.YesNo)

		'Noならリターン
		If choice = DialogResult.No Then
			Exit Sub
		End If

		'先が存在すれば
		If Connect() Then

			'設定ファイル
			Dim sfh As IniFileHandler = New IniFileHandler("SETUP.ini")

			'List中の最大数を探す
			Dim max As Integer
			Dim section() As String = sfh.GetSectionName("BACKUP_PATH_LIST")

			' Starting from zero means an empty or missing list gets its first entry as
			' BACKUP_PATH1.
			max = 0
			If section IsNot Nothing Then
				For Each str As String In section
					' What remains after stripping the prefix is compared with an Integer through
					' implicit conversion, so it must be numeric; for keys BACKUP_PATH1 and
					' BACKUP_PATH3, max becomes 3 and the new key is BACKUP_PATH4.
					str = str.Replace("BACKUP_PATH", "") '無駄なワードを削除する
					If max < str Then
						max = str
					End If
				Next
			End If

			'バックアップ先繋げる
			sfh.SetProfileString("BACKUP_PATH_LIST", "BACKUP_PATH" & max + 1, backup_path.Text)

			'バックアップ先セーブ
			sfh.SetProfileString("BACKUP_PATH_LIST_SAVE", backup_path.Text, TextBox2.Text)

			'タイトルセーブ
			sfh.SetProfileString("BACKUP_PATH_LIST_TITLE", backup_path.Text, TextBox3.Text.Replace(vbNewLine, "\n"))

			'備考書き込み
			sfh.SetProfileString("BACKUP_PATH_LIST_NOTE", backup_path.Text, TextBox1.Text.Replace(Environment.NewLine, "\n"))

			'Dialogに戻る
			Me.DialogResult = DialogResult.OK
			' The caller sees DialogResult.OK only after all four settings have been written.
			Me.Close()

		Else
			' Reached when the server refuses the connection or when listing the entered directory
			' throws.
			MessageBox.Show("保存先が存在しません", "ERROR")
		End If
	End Sub

	'CANCELボタン
	Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click

		Me.DialogResult = DialogResult.Cancel
		Me.Close()

	End Sub

	''' <summary>
	''' ﾛｸﾞｲﾝ
	''' </summary>
	''' <remarks></remarks>
	Private Function Connect() As Boolean

		'ログイン承認
		Dim Logon As New BasicFtpLogon(user, password)
		'ftpインスタンス生成
		FtpClient = New FtpClient(Logon, target, 21)
		' Passive mode with a directory-only listing parsed in Unix format, and list and
		' file-system caches kept for 60.
		FtpClient.ConnectionMode = ConnectionModes.Passive
		FtpClient.ListType = ListType.GetDirectories
		FtpClient.ListCacheValidityInterval = 60
		FtpClient.FileSystemCacheValidityInterval = 60
		FtpClient.ListDataLoader = New UnixListDataLoader

		'サーバへ接続に失敗したら
		If FtpClient.Connect <> True Then

			'クローズ
			FtpClient.Close()
			FtpClient = Nothing


			Return False
		Else

			'カレントDirectiryを取得する
			CurrentDirectory = New DirectoryInfo(FtpClient, TextBox2.Text)

			' GetDirectories serves only as an existence probe, and any exception counts as
			' missing; Finally closes the client on both the success path and the Return False
			' path.
			Try
				'存在するか確かめる
				CurrentDirectory.GetDirectories()
			Catch ex As Exception

				'いなければ終了
				Return False
			Finally
				FtpClient.Close()
			End Try

			Return True
		End If

	End Function

	Private Sub backup_set_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

		'ftp設定を取得
		Dim sfh As New IniFileHandler("SETUP.ini")
		target = sfh("BACKUP_PLACE", "BACKUP_PLACE", "*")
		user = sfh("USER", "USER", "*")
		Try
			' If the stored value cannot be decrypted, for example because it is not valid Base64,
			' the password falls back to an empty string and Connect still tries to log on with
			' it.
			password = DecryptString(sfh("PASSWORD", "PASSWORD", "*"), "YOUR_ENCRYPTION_KEY")
		Catch ex As Exception
			password = ""
		End Try

	End Sub

	''' <summary>
	''' パスワードをencrypt(暗号化)する
	''' </summary>
	''' <param name="str">暗号化したい文字列</param>
	''' <param name="key">暗号化に使用するキー</param>
	''' <returns>暗号化された文字列</returns>
	''' <remarks></remarks>
	Shared Function EncryptString(ByVal str As String, ByVal key As String) As String
		'文字列をバイト型配列に変換する
		Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
		Dim keyByte As Byte(), encBytes As Byte()
		Dim encStream As System.Security.Cryptography.CryptoStream
		'暗号化作成オブジェクトの作成
		Dim cryptoProvider As New _
			System.Security.Cryptography.DESCryptoServiceProvider()

		'キーの設定
		keyByte = System.Text.Encoding.UTF8.GetBytes(key)
		' The key is made from the UTF-8 bytes of the key string, resized to the provider's key
		' length, and the same bytes also become the IV, so the same input and key always give the
		' same output.
		cryptoProvider.Key = ResizeBytesArray(keyByte, cryptoProvider.Key.Length)
		'初期化ベクトル(IV)の設定
		cryptoProvider.IV = ResizeBytesArray(keyByte, cryptoProvider.IV.Length)

		Dim encryptor As System.Security.Cryptography.ICryptoTransform
		'出力用ストリームを作成
		Dim outStream As New System.IO.MemoryStream
		'暗号化オブジェクトの作成
		encryptor = cryptoProvider.CreateEncryptor()
		'書き込み用のCryptoStreamを作成
		encStream = New System.Security.Cryptography.CryptoStream(outStream, _
			encryptor, System.Security.Cryptography.CryptoStreamMode.Write)

		'書き込む
		encStream.Write(strBytes, 0, strBytes.Length)
		'閉じる
		encStream.FlushFinalBlock()

		' Reading the buffer after FlushFinalBlock makes sure the padded final block is included.
		encBytes = outStream.ToArray()

		encStream.Close()
		outStream.Close()

		'バイト型配列を文字列に変換して返す
		Return System.Convert.ToBase64String(encBytes)
	End Function

	''' <summary>
	''' パスワードをdecrypt(復号化)する
	''' </summary>
	''' <param name="str">復号化したい文字列</param>
	''' <param name="key">復号化に使用するキー</param>
	''' <returns>復号化された文字列</returns>
	''' <remarks></remarks>
	Shared Function DecryptString(ByVal str As String, ByVal key As String) As String
		Dim strBytes As Byte(), keyByte As Byte()
		Dim decStream As System.Security.Cryptography.CryptoStream
		'暗号化作成オブジェクトの作成
		Dim cryptoProvider As New _
			System.Security.Cryptography.DESCryptoServiceProvider()

		'キーの設定
		keyByte = System.Text.Encoding.UTF8.GetBytes(key)
		' This key and IV derivation must match EncryptString exactly, or decryption fails or
		' returns wrong text.
		cryptoProvider.Key = ResizeBytesArray(keyByte, cryptoProvider.Key.Length)
		'初期化ベクトル(IV)の設定
		cryptoProvider.IV = ResizeBytesArray(keyByte, cryptoProvider.IV.Length)

		'文字列をバイト型配列に変換する
		strBytes = System.Convert.FromBase64String(str)

		Dim decryptor As System.Security.Cryptography.ICryptoTransform
		'入力用ストリームを作成
		Dim inStream As New System.IO.MemoryStream(strBytes)
		'復号オブジェクトの作成
		decryptor = cryptoProvider.CreateDecryptor()
		'読み込み用のCryptoStreamを作成
		decStream = New System.Security.Cryptography.CryptoStream(inStream, _
			decryptor, System.Security.Cryptography.CryptoStreamMode.Read)

		Dim result As String
		'復号化された文字列を読み込む
		Dim reader As New System.IO.StreamReader(decStream, System.Text.Encoding.UTF8)
		' Reading through the CryptoStream strips the padding, and the bytes are decoded as UTF-8
		' to mirror the encryption side.
		result = reader.ReadToEnd()

		'閉じる
		reader.Close()
		decStream.Close()
		inStream.Close()

		Return result
	End Function

	''' <summary>
	''' バイト型配列を指定した長さにする
	''' </summary>
	Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
		'新しい大きさの配列を作成し、
		Dim newBytes As Byte() = New [Byte](newSize - 1) {}
		' A shorter input is copied to the front and the rest stays zero: 5 bytes into 8 leaves
		' the last 3 bytes zero.
		If bytes.Length <= newSize Then
			'新しい配列の先頭にコピーする
			Dim i As Integer
			For i = 0 To bytes.Length - 1
				newBytes(i) = bytes(i)
			Next i
		Else
			'大きい時は、長さが足りなくなるまですべて XOR する
			Dim stPos As Integer = 0
			Dim i As Integer
			For i = 0 To bytes.Length - 1
				' A longer input is folded in by XOR, wrapping the position: 10 bytes into 8 XOR
				' input bytes 8 and 9 into positions 0 and 1.
				newBytes(stPos) = newBytes(stPos) Xor bytes(i)
				stPos += 1
				If stPos >= newBytes.Length Then
					stPos = 0
				End If
			Next i
		End If
		Return newBytes
	End Function

End Class
