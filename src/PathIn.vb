''' <summary>
''' Collects a directory path in a dialog: the browse button fills TextBox1 from a folder browser,
''' and OK closes the form with DialogResult.OK only when the text names an existing directory,
''' while Cancel closes it with DialogResult.Cancel.
''' </summary>
Public Class PathIn

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If TextBox1.Text = "" Then
            MessageBox.Show("バックアップ対象ディレクトリを選択してください")
            Exit Sub
        End If
        ' Directory.Exists is False for a path that names a file rather than a folder, so a typed
        ' file path is rejected here and the form stays open.
        If Not System.IO.Directory.Exists(TextBox1.Text) Then
            MessageBox.Show("フォルダが存在しません")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        'フォームを閉じる
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancelling the folder browser leaves any earlier text in TextBox1 unchanged.
    ''' </summary>
    Private Sub バックアップ対象フォルダ指定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles バックアップ対象フォルダ指定.Click
        'FolderBrowserDialogクラスのインスタンスを作成
        Dim fbd As New FolderBrowserDialog

        '上部に表示する説明テキストを指定する
        fbd.Description = "バックアップ先フォルダ指定"

        'ダイアログを表示する
        If fbd.ShowDialog(Me) = DialogResult.OK Then
            'TextBoxに選択されたフォルダ名を表示する
            TextBox1.Text = fbd.SelectedPath
        End If

    End Sub

    Private Sub PathIn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
