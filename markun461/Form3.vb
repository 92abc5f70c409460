Public Class Form3

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            TextBox2.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Builds this run's folder from the root as make_saving_folder does: the root is created if
    ''' missing, the dated subfolder only when a result is saved. An unchanged root gives the same
    ''' Label1 again.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim folder_name As String = RTrim(LTrim(TextBox2.Text))
        IO.Directory.CreateDirectory(folder_name)
        If Strings.Right(folder_name, 1) <> "\" Then
            folder_name = folder_name + "\"
        End If
        Label1.Text = folder_name + Label6.Text
        Form1.TextBox10.Text = Label1.Text
        Form1.Enabled = True
        Me.Hide()
    End Sub

    ' The window's close box hides the form like OK, so the default instance keeps its values.
    Private Sub Form3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Form1.Enabled = True
            Me.Hide()
        End If
    End Sub

    ' Form1's combo handler applies the type without asking while cmbo_path2 is set, and sets this
    ' combo back to the same index, which ends here.
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        If ComboBox3.SelectedIndex = Form1.ComboBox3.SelectedIndex Then Exit Sub
        Form1.cmbo_path2 = True
        Form1.ComboBox3.SelectedIndex = ComboBox3.SelectedIndex
        Form1.cmbo_path2 = False
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        Form1.CheckBox2.Checked = CheckBox2.Checked
    End Sub
End Class
