<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SET_UP
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ユーザー = New System.Windows.Forms.TextBox
        Me.パスワード = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.OK = New System.Windows.Forms.Button
        Me.キャンセル = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.接続先 = New System.Windows.Forms.Label
        Me.ホスト = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ユーザー
        '
        Me.ユーザー.Location = New System.Drawing.Point(241, 25)
        Me.ユーザー.Name = "ユーザー"
        Me.ユーザー.Size = New System.Drawing.Size(211, 19)
        Me.ユーザー.TabIndex = 1
        '
        'パスワード
        '
        Me.パスワード.Location = New System.Drawing.Point(12, 62)
        Me.パスワード.Name = "パスワード"
        Me.パスワード.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.パスワード.Size = New System.Drawing.Size(211, 19)
        Me.パスワード.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(239, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "ユーザー名"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "パスワード"
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(309, 87)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(69, 26)
        Me.OK.TabIndex = 4
        Me.OK.Text = "OK"
        Me.OK.UseVisualStyleBackColor = True
        '
        'キャンセル
        '
        Me.キャンセル.Location = New System.Drawing.Point(383, 87)
        Me.キャンセル.Name = "キャンセル"
        Me.キャンセル.Size = New System.Drawing.Size(69, 26)
        Me.キャンセル.TabIndex = 5
        Me.キャンセル.Text = "キャンセル"
        Me.キャンセル.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(241, 62)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(211, 19)
        Me.TextBox1.TabIndex = 3
        '
        '接続先
        '
        Me.接続先.AutoSize = True
        Me.接続先.Location = New System.Drawing.Point(239, 47)
        Me.接続先.Name = "接続先"
        Me.接続先.Size = New System.Drawing.Size(70, 12)
        Me.接続先.TabIndex = 10
        Me.接続先.Text = "接続先のパス"
        '
        'ホスト
        '
        Me.ホスト.Location = New System.Drawing.Point(12, 25)
        Me.ホスト.Name = "ホスト"
        Me.ホスト.Size = New System.Drawing.Size(211, 19)
        Me.ホスト.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 12)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "ホスト名(アドレス)"
        '
        'SET_UP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 116)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ホスト)
        Me.Controls.Add(Me.接続先)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.キャンセル)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.パスワード)
        Me.Controls.Add(Me.ユーザー)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SET_UP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EasyBackUpper - [バックアップ設定]"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ユーザー As System.Windows.Forms.TextBox
    Friend WithEvents パスワード As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents キャンセル As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents 接続先 As System.Windows.Forms.Label
    Friend WithEvents ホスト As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
