''' <summary>
''' Modal prompt for a folder name that closes with DialogResult OK only when TextBox1 is non-empty,
''' or with Cancel from the cancel button.
''' </summary>
Public Class directory_create

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An empty name shows a warning and returns early, so the dialog stays open and never
        ' reports OK with empty text.
        If TextBox1.Text = "" Then
            MessageBox.Show("フォルダ名を入力してください")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
