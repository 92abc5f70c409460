Public Class Dialog4

    ''' <summary>
    ''' Every caller takes OK as a valid key, so OK closes only for a key Form1.chk_pass accepts
    ''' (the stored valid key that Form1_Load shows read-only is one).
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        If Form1.chk_pass(TextBox1.Text) Then
            Me.DialogResult = DialogResult.OK
        Else
            MsgBox("ライセンスキーが正しくありません。", MsgBoxStyle.Exclamation, "ライセンスキー")
        End If
    End Sub
End Class
