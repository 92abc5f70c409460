Public Class Dialog1

    ''' <summary>
    ''' Leaves in TextBox1 the code Form6 reads: the typed points, 1 for a survey reading place,
    ''' -999 to split into single rows, -7777 to exclude the rows, or the base 10000/22000
    ''' (interchangeable, points each, 2 or 3 rows) or 20000/24000 (points when all 2 or 3 are
    ''' right). Form6 adds TextBox2 or TextBox3 to the base itself.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        If RadioButton6.Checked Then
            TextBox1.Text = "-999"
        ElseIf RadioButton5.Visible Then
            TextBox1.Text = "1"
        ElseIf RadioButton2.Checked Then
            TextBox1.Text = "-7777"
        ElseIf RadioButton3.Checked Then
            TextBox1.Text = IIf(Label5.Text = "×3", "22000", "10000")
        ElseIf RadioButton4.Checked Then
            TextBox1.Text = IIf(Label5.Text = "×3", "24000", "20000")
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    ' RadioButton6 sits outside GroupBox1 (it also shows in survey mode), so the two sides are
    ' kept exclusive here.
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged
        If sender.Checked Then RadioButton6.Checked = False
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
        End If
    End Sub
End Class
