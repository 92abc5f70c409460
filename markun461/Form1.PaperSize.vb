' Handles a paper-size change: confirms when Form5's grid holds rows, fills three text-box pairs
' from tables indexed by the choice, mirrors the index to the other size lists, then loads the
' table dimensions.
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim res As Integer
        Dim width() As Integer = {74, 59, 50, 36}
        Dim yougakei() As Integer = {33, 30, 23, 33}
        ' A set flag marks a programmatic change, which is ignored once and clears the flag.
        If cmbo_path = True Then
            cmbo_path = False
            Exit Sub
        End If
        If paper_size_index <> ComboBox2.SelectedIndex And Form5.DataGridView1.Rows.Count > 1 Then
            res = MsgBox("読み取る用紙のサイズが変更されました。" & vbCrLf & _
                                  "[はい]をクリックすると、これまでのすべての情報は破棄されます。よろしいですか？", MsgBoxStyle.YesNo)
            ' Declining restores the previous index and skips the updates, keeping the earlier
            ' values.
            If res = vbNo Then
                ComboBox2.SelectedIndex = paper_size_index

                GoTo set_hyou_size
            End If
        End If
        paper_size_index = ComboBox2.SelectedIndex
        ' Index 0 gives 74 and 33, and index 3 gives 36 and 33.
        TextBox9.Text = width(paper_size_index)
        TextBox8.Text = yougakei(paper_size_index)
        TextBox14.Text = width(paper_size_index)
        TextBox15.Text = yougakei(paper_size_index)
        TextBox12.Text = width(paper_size_index)
        TextBox13.Text = yougakei(paper_size_index)
        ' Set before each programmatic change so that a handler testing the flag skips once.
        cmbo_path = True
        ComboBox1.SelectedIndex = ComboBox2.SelectedIndex
        cmbo_path = True
        ComboBox3.SelectedIndex = ComboBox2.SelectedIndex
        Form3.ComboBox3.SelectedIndex = ComboBox2.SelectedIndex

set_hyou_size:
        ' Val reads the box text, so both paths take the sizes the boxes now show.
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)
        ' Putting back an unchanged index raises no event to clear the flag, so it is cleared here.
        cmbo_path = False

    End Sub

End Class
