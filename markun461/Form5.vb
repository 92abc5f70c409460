''' <summary>
''' Shows one of two grids, chosen by the radio buttons: a scoring-results grid and an analysis-data
''' grid whose row 0 holds a mark string for each column. Either grid can be saved as
''' comma-separated text or have the bounding block of its selection copied to the clipboard as
''' tab-separated text. In the analysis grid, clicking row-0 cells opens Panel2 and fills ComboBox1
''' with candidate mark sequences cut to the selected strings' length. Button7 then writes the
''' chosen sequence into those header cells and recodes each answer cell position by position.
''' Closing hides this form and re-enables Form1.
''' </summary>
Public Class Form5
    ''' <summary>
    ''' Candidate mark sequences; only slots 0 to 9 are filled, in DataGridView2_CellMouseUp, so
    ''' Button7 reads cmbo_text_sub by combo index and relies on that handler having run first. The
    ''' two arrays differ only at 8 and 9.
    ''' </summary>
    Dim cmbo_text(13), cmbo_text_sub(13) As String

    ''' <summary>
    ''' Hides rather than closes, so the grids keep their contents for the next Show, and re-enables
    ''' Form1 so it can take input again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Form1.WindowState = FormWindowState.Maximized
        Form1.Enabled = True
        Me.Hide()
    End Sub
    Private Sub siyourei()
        Dim suji1(100) As String
        Dim i As Integer
        For i = 0 To 100
            suji1(i) = Str(i + 1)
        Next
        DataGridView1.Columns.Clear()
        DataGridView1.ColumnCount = 101
        For i = 0 To 100
            DataGridView1.Columns(i).Name = suji1(i)
            DataGridView1.Columns(i).Width = 40
        Next
        DataGridView1.Rows.Add(suji1)
    End Sub
    ''' <summary>
    ''' Matches grid and link visibility to the radio buttons at load, since
    ''' RadioButton2_CheckedChanged only fires on a later change.
    ''' </summary>
    Private Sub Form5_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        If RadioButton1.Checked Then
            DataGridView1.Visible = True
            DataGridView2.Visible = False
            LinkLabel1.Visible = False
        Else
            DataGridView2.Visible = True
            DataGridView1.Visible = False
            LinkLabel1.Visible = True
        End If
        ' Sorting is turned off so clicking a header cannot move rows; the mark-editing handlers
        ' expect the mark strings to stay in row 0 of DataGridView2.
        For i = 0 To DataGridView1.ColumnCount - 1
            DataGridView1.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        For i = 0 To DataGridView2.ColumnCount - 1
            DataGridView2.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Activate()
    End Sub
    Private Sub Form5_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Both grids share one layout. For example, a form height of 600 and a Panel1 height of
        ' 100 give 600 - 110 - 60 = 430, and the Double result is converted to the Integer
        ' property.
        DataGridView1.Height = Me.Height - Panel1.Height * 1.1 - 60
        DataGridView1.Width = Me.Width * 0.98
        DataGridView2.Height = Me.Height - Panel1.Height * 1.1 - 60
        DataGridView2.Width = Me.Width * 0.98
    End Sub


    ''' <summary>
    ''' A single handler covers both buttons, because unchecking RadioButton2 means RadioButton1 was
    ''' checked.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            DataGridView1.Hide()
            DataGridView2.Show()
            LinkLabel1.Show()
        Else
            DataGridView2.Hide()
            DataGridView1.Show()
            LinkLabel1.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Writes the visible grid row by row, with a comma after every cell including the last and a
    ''' line break after each row. The scoring grid quotes each cell and the analysis grid writes
    ''' cells bare.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim retVal As DialogResult
        Dim file_nam, cell_nam As String
        Dim i, j As Integer
        If DataGridView1.Visible Then
            SaveFileDialog1.Title = "採点結果(○×，得点)一覧の保存"
            retVal = SaveFileDialog1.ShowDialog()
            If retVal = DialogResult.Cancel Then
                Exit Sub
            End If
            On Error Resume Next
            SaveFileDialog1.InitialDirectory = RTrim(LTrim(Form1.TextBox10.Text))
            On Error GoTo 0
            file_nam = SaveFileDialog1.FileName
            ' Closes file number 1 first so a handle left open elsewhere does not make FileOpen
            ' fail.
            FileClose(1)
            FileOpen(1, file_nam, OpenMode.Output)
            For j = 0 To DataGridView1.RowCount - 1
                For i = 0 To DataGridView1.ColumnCount - 1
                    cell_nam = DataGridView1.Item(i, j).Value
                    Print(1, """" & cell_nam & """,")
                Next
                PrintLine(1, "")
            Next
            FileClose(1)
        Else
            On Error Resume Next
            SaveFileDialog1.Title = "分析データ一覧の保存"
            SaveFileDialog1.InitialDirectory = RTrim(LTrim(Form1.TextBox10.Text))
            On Error GoTo 0
            retVal = SaveFileDialog1.ShowDialog()
            If retVal = DialogResult.Cancel Then
                Exit Sub
            End If
            file_nam = SaveFileDialog1.FileName

            FileClose(1)
            FileOpen(1, file_nam, OpenMode.Output)
            For j = 0 To DataGridView2.RowCount - 1
                For i = 0 To DataGridView2.ColumnCount - 1
                    cell_nam = DataGridView2.Item(i, j).Value
                    Print(1, cell_nam & ",")
                Next
                PrintLine(1, "")
            Next
            FileClose(1)
        End If


    End Sub
    ''' <summary>
    ''' Copies the smallest rectangle that covers every selected cell, so unselected cells inside it
    ''' are copied too. For example, selecting (row 1, col 2) and (row 3, col 0) copies rows 1 to 3
    ''' and columns 0 to 2, which is nine cells, each followed by a tab, with CRLF after each row.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim i, j, cell_idx, imi, imx, jmi, jmx, sel_count As Integer
        Dim input_buf As String = ""

        If DataGridView1.Visible Then
            sel_count = DataGridView1.GetCellCount(DataGridViewElementStates.Selected)
            If sel_count > 0 Then
                ' Minimums start high and maximums start at 0, so the first selected cell replaces
                ' both.
                imi = 100000
                imx = 0
                jmi = 1000000
                jmx = 0
                ' When everything is selected, the whole grid is taken directly instead of
                ' scanning each selected cell.
                If DataGridView1.AreAllCellsSelected(True) Then
                    imi = 0
                    imx = DataGridView1.RowCount - 1
                    jmi = 0
                    jmx = DataGridView1.ColumnCount - 1
                Else
                    With DataGridView1
                        For i = 0 To sel_count - 1
                            cell_idx = .SelectedCells(i).RowIndex
                            If imi > cell_idx Then imi = cell_idx
                            If imx < cell_idx Then imx = cell_idx
                            cell_idx = .SelectedCells(i).ColumnIndex
                            If jmi > cell_idx Then jmi = cell_idx
                            If jmx < cell_idx Then jmx = cell_idx
                        Next
                    End With
                End If
                My.Computer.Clipboard.Clear()
                input_buf = ""
                For i = imi To imx
                    For j = jmi To jmx
                        input_buf = input_buf + DataGridView1.Item(j, i).Value + Microsoft.VisualBasic.vbTab
                    Next
                    input_buf = input_buf & vbCrLf
                Next
                My.Computer.Clipboard.SetText(input_buf)
            End If

        Else
            sel_count = DataGridView2.GetCellCount(DataGridViewElementStates.Selected)
            If sel_count > 0 Then
                imi = 100000
                imx = 0
                jmi = 1000000
                jmx = 0
                If DataGridView2.AreAllCellsSelected(True) Then
                    imi = 0
                    imx = DataGridView2.RowCount - 1
                    jmi = 0
                    jmx = DataGridView2.ColumnCount - 1
                Else
                    With DataGridView2
                        For i = 0 To sel_count - 1
                            cell_idx = .SelectedCells(i).RowIndex
                            If imi > cell_idx Then imi = cell_idx
                            If imx < cell_idx Then imx = cell_idx
                            cell_idx = .SelectedCells(i).ColumnIndex
                            If jmi > cell_idx Then jmi = cell_idx
                            If jmx < cell_idx Then jmx = cell_idx
                        Next
                    End With

                End If
                My.Computer.Clipboard.Clear()
                input_buf = ""
                For i = imi To imx
                    For j = jmi To jmx
                        input_buf = input_buf + DataGridView2.Item(j, i).Value + Microsoft.VisualBasic.vbTab
                    Next
                    input_buf = input_buf & vbCrLf
                Next
                My.Computer.Clipboard.SetText(input_buf)
            End If
        End If
        ' The analysis-grid message adds advice to set the target cells to text format before
        ' pasting, presumably so mark strings are not read as numbers.
        If RadioButton1.Checked Then
            input_buf = "選択されたデータをクリップボードにコピーしました。"
        Else
            input_buf = "選択されたデータをクリップボードにコピーしました。" & vbCrLf &
                "データをMicrosoftEXcelなど表計算ソフトのワークシートに貼り付ける場合、あらかじめ貼り付け先のセルの表示形式を「文字」としてから貼り付けてください。"
        End If

        MsgBox(input_buf)
    End Sub
    ''' <summary>
    ''' Keeps the sum of fill weights small; the grid rejects a total above 65535, so wide grids
    ''' need each weight at 1.
    ''' </summary>
    Private Sub DataGridView1_ColumnAdded(sender As Object, e As DataGridViewColumnEventArgs) Handles DataGridView1.ColumnAdded
        e.Column.FillWeight = 1
    End Sub

    ''' <summary>
    ''' Runs only for a click in row 0 of a grid with at least two rows, on a column from 1 to
    ''' ColumnCount-3; any other click hides Panel2.
    ''' </summary>
    Private Sub DataGridView2_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView2.CellMouseUp
        Dim cmb_nam As String
        Dim i As Integer

        If DataGridView2.RowCount < 2 Or e.RowIndex <> 0 Then
            Panel2.Hide()
            Exit Sub
        End If
        If e.ColumnIndex = 0 Or e.ColumnIndex > DataGridView2.ColumnCount - 3 Then
            Panel2.Hide()
            Exit Sub
        End If
        ' The ten candidate mark sequences are rebuilt on every click and are each 20 characters
        ' long.
        cmbo_text(0) = "0123456789ABCDEFGHIJ"
        cmbo_text(4) = "-±0123456789ABCDEFGH"
        cmbo_text(2) = "-0123456789ABCDEFGHI"
        cmbo_text(1) = "123456789ABCDEFGHIJK"
        cmbo_text(3) = "1234567890ABCDEFGHIJ"
        cmbo_text(5) = "ABCDEFGHIJKLMNOPQRST"
        cmbo_text(6) = "あいうえおかきくけこさしすせそたちつてと"
        cmbo_text(7) = "アイウエオカキクケコサシスセソタチツテト"
        cmbo_text(8) = "0 1 2 3 4 5 6 7 8 9"
        cmbo_text(9) = "1 2 3 4 5 6 7 8 9 0"
        For i = 0 To 9
            cmbo_text_sub(i) = cmbo_text(i)
        Next
        ' The copies used by Button7 replace the spaced forms at 8 and 9 with letter-interleaved
        ' forms; the combo box still shows the spaced ones.
        cmbo_text_sub(8) = "0a1b2c3d4e5f6g7h8i9"
        cmbo_text_sub(9) = "1a2b3c4d5e6f7g8h9i0"
        Dim list_len, lens As Integer
        lens = 0
        list_len = 0
        ' list_len becomes the longest selected row-0 string, capped at 20. If a cell already
        ' equals sequence 0, its row-1 value is measured instead.
        For i = 1 To DataGridView2.ColumnCount - 3
            If DataGridView2.Item(i, 0).Selected Then
                If DataGridView2.Item(i, 0).Value = cmbo_text(0) Then
                    cmb_nam = DataGridView2.Item(i, 1).Value
                Else
                    cmb_nam = DataGridView2.Item(i, 0).Value
                End If
            Else
                Continue For
            End If
            lens = Len(cmb_nam)
            If lens > 20 Then
                lens = 20
            End If
            If lens > list_len Then
                list_len = lens
            End If
            ' When column 1 is selected, list_len is reset to the number in Label4. Later selected
            ' columns can still raise it.
            If i = 1 Then
                list_len = Val(Label4.Text)
            End If
        Next
        ' Each item is the first list_len characters of a sequence. For example, list_len 4 gives
        ' "0123", "1234", "-01" followed by its next character, and so on.
        ComboBox1.Items.Clear()
        For j As Integer = 0 To 9
            cmb_nam = cmbo_text(j)
            ComboBox1.Items.Add(Strings.Left(cmb_nam, list_len))
        Next
        Panel2.Show()
    End Sub
    Private Sub sel_cancel()
        Dim i As Integer
        For i = 1 To DataGridView2.ColumnCount - 3
            DataGridView2.Item(i, 0).Selected = False
        Next
    End Sub

    Private Sub DataGridView2_ColumnAdded(sender As Object, e As DataGridViewColumnEventArgs) Handles DataGridView2.ColumnAdded
        e.Column.FillWeight = 1
    End Sub
    ''' <summary>
    ''' Deselects the editable row-0 cells, clears the combo choice and closes the mark panel, so
    ''' Button7 cannot act on a stale selection.
    ''' </summary>
    Private Sub selct_cancel()
        Dim i As Integer

        For i = 1 To DataGridView2.ColumnCount - 3
            DataGridView2.Item(i, 0).Selected = False
        Next
        ComboBox1.SelectedIndex = -1
        Panel2.Hide()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        selct_cancel()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs)
        Dim i As Integer, cmb_nam As String
        cmb_nam = ComboBox1.SelectedItem

        For i = 1 To DataGridView2.ColumnCount - 3
            DataGridView2.Item(i, 0).Value = cmb_nam
        Next
    End Sub

    ''' <summary>
    ''' Clearing the combo index makes Button7 take the typed text in TextBox1 instead of a listed
    ''' sequence.
    ''' </summary>
    Private Sub TextBox1_Click(sender As Object, e As EventArgs) Handles TextBox1.Click
        ComboBox1.SelectedIndex = -1
        ComboBox1.Text = "マーク文字列(未選択)"
        ComboBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Relabels each selected column from column 2 onward. The old mark string is read before row 0
    ''' is overwritten, because every answer cell is mapped through the old string's character
    ''' positions.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim i, j, n, lens As Integer
        Dim txt_cmb, txt_bft, read_txt, cmb_nam, cmb_new, chg_buf, cb_bf As String
        Dim c_sel As String()

        ' Typed text may not contain "･", since that character separates multiple marks within one
        ' answer cell.
        If ComboBox1.SelectedIndex = -1 Then
            txt_cmb = RTrim(LTrim((TextBox1.Text)))
            If InStr(txt_cmb, "･") Then
                MsgBox("マーク文字に'･'は使用しないでください。")
                Exit Sub
            End If
        Else
            txt_cmb = cmbo_text_sub(ComboBox1.SelectedIndex)
        End If

        For i = 2 To DataGridView2.ColumnCount - 3
            If DataGridView2.Item(i, 0).Selected Then
                cmb_nam = DataGridView2.Item(i, 0).Value
                ' Pads with 20 underscores and then trims to the old length, so the new string
                ' always matches the old one's length. For example, old "ABCDE" with typed "12"
                ' gives "12___".
                cmb_new = txt_cmb & "____________________"
                cmb_new = cmb_new.Substring(0, Len(cmb_nam))
                DataGridView2.Item(i, 0).Value = cmb_new
                For j = 1 To DataGridView2.RowCount - 1
                    chg_buf = ""
                    read_txt = DataGridView2.Item(i, j).Value
                    lens = Len(read_txt)
                    ' Empty answer cells are left unchanged.
                    If lens < 1 Then
                        Continue For
                    End If
                    ' Each mark in the cell is trimmed and replaced by the character at its first
                    ' position in the old string. For example, old "ABCD", new "1234" and cell
                    ' "B･D" give "2･4".
                    c_sel = Split(read_txt, "･")
                    txt_bft = ""
                    For n = 0 To c_sel.Length - 1
                        cb_bf = c_sel(n)
                        cb_bf = RTrim(LTrim(cb_bf))
                        ' Marks not found in the old string are dropped from the rewritten cell.
                        If cmb_nam.Contains(cb_bf) Then
                            txt_bft = txt_bft & cmb_new.Substring(cmb_nam.IndexOf(cb_bf), 1) & "･"
                        Else
                            Continue For
                        End If
                    Next
                    ' Removes the separator left after the last kept mark; a cell whose marks all
                    ' dropped becomes empty.
                    If Len(txt_bft) > 0 Then
                        If txt_bft.Substring(Len(txt_bft) - 1, 1) = "･" Then
                            txt_bft = txt_bft.Substring(0, Len(txt_bft) - 1)
                        End If
                    End If
                    DataGridView2.Item(i, j).Value = txt_bft
                Next
            End If
            DataGridView2.Refresh()
        Next
        selct_cancel()
        Panel2.Hide()

    End Sub

    ''' <summary>
    ''' Panel3 is shown in place of the link, and Button4 reverses this.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Panel3.Show()
        Panel3.Visible = True
        LinkLabel1.Hide()
    End Sub


    Private Sub Button4_Click_1(sender As Object, e As EventArgs) Handles Button4.Click
        Panel3.Hide()
        LinkLabel1.Show()
    End Sub


End Class
