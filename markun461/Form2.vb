Public Class Form2
    ' Index into ListBox1.SelectedItems of the next page to print.
    Private print_no As Integer

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Form1 moves ListBox1 before showing this form, so the buttons follow it.
        Button3.Left = ListBox1.Left
        Button1.Left = ListBox1.Left
        Button2.Left = ListBox1.Left
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        ' A listed file that cannot be read leaves the last picture in place.
        On Error Resume Next
        PictureBox1.Image = Image.FromFile(ListBox1.Items(ListBox1.SelectedIndex))
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim i As Integer
        For i = 0 To ListBox1.Items.Count - 1
            ListBox1.SetSelected(i, True)
        Next i
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ListBox1.SelectedItems.Count = 0 Then Exit Sub
        print_no = 0
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' Draws one selected file per page, scaled to fit the margins with its aspect ratio kept.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim img As Image = Image.FromFile(ListBox1.SelectedItems(print_no))
        Dim r As Rectangle = e.MarginBounds
        Dim s As Double = Math.Min(r.Width / img.Width, r.Height / img.Height)
        e.Graphics.DrawImage(img, r.Left, r.Top, CInt(img.Width * s), CInt(img.Height * s))
        img.Dispose()
        print_no = print_no + 1
        e.HasMorePages = print_no < ListBox1.SelectedItems.Count
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ' disp_result disabled and minimised Form1 while this form shows.
    Private Sub Form2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Form1.Enabled = True
        Form1.WindowState = FormWindowState.Normal
    End Sub
End Class
