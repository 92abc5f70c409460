''' <summary>Points per question group (Form6, Dialog1), the .mrkn key file and the mark colour picker.</summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PointsTests

    ''' <summary>Form6.pctSource00's position of question q (first frame), in its first choice cell.</summary>
    Private Shared Function RowAt(q As Integer) As Point
        Dim f = Main(), p = Forms.Form6.pctSource00
        ' Column centres lie half a cell before the border index, and question q sits at row q +
        ' 2. For example, question 1 with border 8 gives c = 7.5 and r = 2.5.
        Dim c = f.border_x(1, 1) - 0.5, r = q + 2 - 0.5
        ' The corner of frame 1 plus c steps along the column vector (ux, uy) and r steps along
        ' the row vector (vx, vy), giving image pixels even on a tilted sheet.
        Dim x = f.corner_x(1) + f.ux * c + f.vx * r, y = f.corner_y(1) + f.uy * c + f.vy * r
        ' Scales image pixels to control pixels. The Double values are rounded into the Point's
        ' integers.
        Return New Point(x * p.Width / p.Image.Width, y * p.Height / p.Image.Height)
    End Function

    ''' <summary>Drags with the left button from question q1 to q2 on Form6's image; answer fills in Dialog1.</summary>
    Friend Shared Sub Drag(q1 As Integer, q2 As Integer, answer As Action(Of Dialog1))
        Dim p = Forms.Form6.pctSource00, a = RowAt(q1), b = RowAt(q2)
        ' The answer is queued before Run, because the mouse-up is what opens Dialog1.
        ExpectDialog(answer)
        Run(Sub()
                ' Down at q1, a move to q2 with the left button held, then up at q2.
                Invoke(p, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, a.X, a.Y, 0))
                Invoke(p, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, b.X, b.Y, 0))
                Invoke(p, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, b.X, b.Y, 0))
            End Sub)
    End Sub

    Private Shared Sub Points(q1 As Integer, q2 As Integer, value As String)
        Drag(q1, q2, Sub(d)
                         d.TextBox1.Text = value
                         d.OK_Button.PerformClick()
                     End Sub)
    End Sub

    ''' <summary>Form1.groupe's first n groups as "first-last:code".</summary>
    Private Shared Function Groups(n As Integer) As String()
        Dim f = Main()
        ' Column 1 is taken as the first row, column 2 as the last row and column 3 as the code.
        Return Enumerable.Range(1, n).Select(Function(i) $"{f.groupe(i, 1)}-{f.groupe(i, 2)}:{f.groupe(i, 3)}").ToArray()
    End Function

    <Test>
    Public Sub GivesADraggedRowItsPointsAndEnablesScoring()
        Dim f = StartTrial()
        ReadKey("key.png", Function(d) d.OK_Button)
        ' A click left of the frame, at image x 2, selects nothing.
        Dim p = Forms.Form6.pctSource00, x = CInt(2 * p.Width / p.Image.Width)
        ' This round-trip check makes sure the click really lands at image x 2, whatever the
        ' control's scale.
        Assert.That(CInt(x * p.Image.Width / p.Width), Iz.EqualTo(2))
        Invoke(p, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, 10, 0))
        Invoke(p, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x, 10, 0))
        ' This is the first drag that opens Dialog1; the click outside the frame just before it
        ' expects none.
        Points(2, 2, "3")
        Forms.Form6.Button1.PerformClick()
        Assert.That(f.groupe_count, Iz.EqualTo(1))
        Assert.That(Groups(1), Iz.EqualTo({"2-2:3"}))
        ' One group with points must enable scoring through haiten_ok and LinkLabel15.
        Assert.That(f.haiten_ok AndAlso f.LinkLabel15.Enabled, "scoring enabled")
    End Sub

    <Test>
    Public Sub CodesPerAnswerAndCombinedPointsAndCancelKeepsTheGroups()
        Dim f = StartTrial()
        ReadKey("key.png", Function(d) d.OK_Button)
        ' Rows 1-2 get RadioButton3 with 2 in TextBox2. Rows 3-5 get RadioButton4 with 5 in
        ' TextBox3.
        Drag(1, 2, Sub(d)
                       d.RadioButton3.Checked = True
                       d.TextBox2.Text = "2"
                       d.OK_Button.PerformClick()
                   End Sub)
        Dim caption As String = Nothing
        Drag(3, 5, Sub(d)
                       caption = d.Label5.Text
                       d.RadioButton4.Checked = True
                       d.TextBox3.Text = "5"
                       d.OK_Button.PerformClick()
                   End Sub)
        ' Cancel in Dialog1 must leave both groups as they were.
        Drag(1, 5, Sub(d) d.Cancel_Button.PerformClick())
        Assert.That(caption, Iz.EqualTo("×3"))
        Assert.That(Forms.Form6.Label6.Text, Iz.EqualTo("9"), "total: 2 for each of two answers, 5 for all three")
        Forms.Form6.Button1.PerformClick()
        ' The expected codes are the strings 10002 and 24005.
        Assert.That(Groups(f.groupe_count), Iz.EqualTo({"1-2:10002", "3-5:24005"}))
    End Sub

    <Test>
    Public Sub ADragUpToAnEarlierRowGroupsAsADragDown()
        Dim f = StartTrial()
        ReadKey("key.png", Function(d) d.OK_Button)
        ' Dragging from row 4 up to row 2 must store the group lowest row first.
        Points(4, 2, "3")
        Forms.Form6.Button1.PerformClick()
        Assert.That(Groups(f.groupe_count), Iz.EqualTo({"2-4:3"}))
    End Sub

    <Test>
    Public Sub SplitsAGroupAndExcludesAGroupFromReading()
        Dim f = StartTrial()
        ReadKey("key.png", Function(d) d.OK_Button)
        Points(1, 3, "6")
        ' A drag on one row inside the 1-3 group, answered with RadioButton6, splits that group.
        Drag(2, 2, Sub(d)
                       d.RadioButton6.Checked = True
                       d.OK_Button.PerformClick()
                   End Sub)
        Points(4, 5, "2")
        ' A drag on row 5, answered with RadioButton2, is expected to remove rows 4-5 from
        ' reading.
        Drag(5, 5, Sub(d)
                       d.RadioButton2.Checked = True
                       d.OK_Button.PerformClick()
                   End Sub)
        ' Row 3 is given 4 points after the split, and that is the only group left.
        Points(3, 3, "4")
        Forms.Form6.Button1.PerformClick()
        Assert.That(Groups(f.groupe_count), Iz.EqualTo({"3-3:4"}), "rows 1-3 split into 0-point rows")
        Assert.That({f.ListBox1.Items(3), f.ListBox1.Items(4)}, Has.All.Match("^0+$"), "rows 4-5 no longer read")
    End Sub

    <Test>
    Public Sub GivesEveryReadRowThePointsClearsZoomsAndCancels()
        Dim f = StartTrial()
        ReadKey("key.png", Function(d) d.OK_Button)
        Dim w = Forms.Form6
        w.TextBox1.Text = "2"
        ' Button4 gives the TextBox1 value to every read row. Five marked rows at 2 points each
        ' make 10.
        w.Button4.PerformClick()
        Assert.That(w.Label6.Text, Iz.EqualTo("10"))
        ' Button5 cancels. Form6 is disposed and Form1 still has no groups.
        w.Button5.PerformClick()
        Assert.That(w.IsDisposed AndAlso f.groupe_count = 0, "cancel leaves Form1's groups")
        Click(f.LinkLabel13)
        w = Forms.Form6
        Dim h = w.pctSource00.Height
        ' After two Button3 clicks and one Button6 click, the image must be 1.2 times its first
        ' height, after CInt rounding.
        w.Button3.PerformClick()
        w.Button3.PerformClick()
        w.Button6.PerformClick()
        Assert.That(w.pctSource00.Height, Iz.EqualTo(CInt(h * 1.2)))
        w.TextBox1.Text = "2"
        w.Button4.PerformClick()
        w.Button1.PerformClick()
        ' Each read row becomes its own one-row group with code 2.
        Assert.That(Groups(f.groupe_count), Iz.EqualTo({"1-1:2", "2-2:2", "3-3:2", "4-4:2", "5-5:2"}))
        Click(f.LinkLabel13)
        ' Button2 clears every group, and Button1 commits the empty set.
        Forms.Form6.Button2.PerformClick()
        Forms.Form6.Button1.PerformClick()
        Assert.That(f.groupe_count, Iz.EqualTo(0), "cleared")
    End Sub

    <Test>
    Public Sub SavesTheKeyWithItsPointsAndLoadsItOnTheBlankSheet()
        Dim f = StartTrial()
        ReadKey("key.png", Function(d) d.OK_Button)
        Points(2, 2, "3")
        Forms.Form6.Button1.PerformClick()
        Dim saved = Path.Combine(ResultFolder(), "key.mrkn")
        Dim rows = f.ListBox1.Items.Cast(Of String).ToArray()
        ExpectFiles(f.dlgSave, saved)
        ExpectMessage("に保存しました")
        Run(Sub() Click(f.LinkLabel4))
        Dim c = f.Label25.ForeColor
        ' The expected lines are: 5; border_count 2; the four borders; 60 rows; the rows;
        ' groupe_count 1 and the group's 2, 2, 3; then hsv and the RGB of the mark colour. The
        ' file's lines are trimmed before the comparison.
        Dim expected = {"5", "2", "8", "12", "16", "20", "60"}.Concat(rows).Concat({"1", "2", "2", "3", "hsv", CStr(c.R), CStr(c.G), CStr(c.B)})
        Assert.That(File.ReadAllLines(saved).Select(Function(l) l.Trim()), Iz.EqualTo(expected))
        ' An orange mark colour (255,128,0): its hue is 60 * (1 - 128) / 254 = -30, that is 330.
        File.WriteAllLines(saved, File.ReadAllLines(saved).Take(expected.Count() - 3).Concat({"255", "128", "0"}))

        f = StartTrial()
        ' Index 0 of ComboBox3 is used to load the key onto the blank-sheet template.
        f.ComboBox3.SelectedIndex = 0
        ExpectFiles(f.dlgOpen, saved)
        Run(Sub() Click(f.LinkLabel3))
        ' Rows, groups and frames must come back from the file. The template's analysed image is
        ' saved, and Form6 opens on it.
        Assert.That(f.ListBox1.Items, Iz.EqualTo(rows))
        Assert.That(Groups(f.groupe_count), Iz.EqualTo({"2-2:3"}))
        Assert.That({f.border_count, f.border_x(1, 1), f.border_x(1, 2), f.border_x(2, 1), f.border_x(2, 2)}, Iz.EqualTo({2, 8, 12, 16, 20}), "frames read back from the drawn sheet")
        Assert.That(File.Exists(Path.Combine(ResultFolder(), "(分析済み)正解画像.jpg")))
        Assert.That(Forms.Form6.Visible, "points window on the blank sheet")
        Assert.That(Field(f, "color_h"), Iz.EqualTo(330))

        ' A file that ends after the groups, with no colour: the groups load, the colour stays white.
        File.WriteAllLines(saved, File.ReadAllLines(saved).Take(expected.Count() - 4))
        ' Taking four lines fewer drops the hsv line as well as the three colour values.
        f = StartTrial()
        f.ComboBox3.SelectedIndex = 0
        ExpectFiles(f.dlgOpen, saved)
        Run(Sub() Click(f.LinkLabel3))
        Assert.That(Groups(f.groupe_count), Iz.EqualTo({"2-2:3"}))
        ' With no colour in the file, color_h must be 255.
        Assert.That(Field(f, "color_h"), Iz.EqualTo(255))
    End Sub

    <Test>
    Public Sub SaysWhenTheBlankSheetTemplateIsMissing()
        Dim f = StartTrial()
        Dim template = Path.Combine(Application.StartupPath, "mksheet00.jpg")
        f.ComboBox3.SelectedIndex = 0
        ' GetTempFileName creates an empty file, which is why the copy passes True to overwrite
        ' it.
        Dim away = Path.GetTempFileName()
        File.Copy(template, away, True)
        File.Delete(template)
        Try
            ExpectMessage("指定したファイルがないか他のプログラムで使用中のため、開くことができません。")
            Run(Sub() Click(f.LinkLabel3))
        Finally
            ' The template is restored in Finally, so later tests find it even when this one
            ' fails.
            File.Move(away, template)
        End Try
        Assert.That(f.Enabled)
    End Sub

    <Test>
    Public Sub RefusesAKeyFileWithTwelveFrames()
        Dim f = StartTrial()
        Dim bad = Path.Combine(Path.GetTempPath(), "bad.mrkn")
        ' The second line gives twelve frames.
        File.WriteAllLines(bad, {"5", "12"})
        ExpectFiles(f.dlgOpen, bad)
        ' Two messages are expected in this order: the file-error message and then the
        ' could-not-read message.
        ExpectMessage("ファイルに誤りがあります。続行できません。")
        ExpectMessage("ファイルが読めませんでした")
        Run(Sub() Click(f.LinkLabel3))
        ' After the refusal, the list must be empty and the points window not shown.
        Assert.That(f.ListBox1.Items, Iz.Empty)
        Assert.That(Forms.Form6.Visible, Iz.False)
    End Sub

    <Test>
    Public Sub PicksTheMarkColourAndZoomsTheImage()
        Dim f = StartTrial()
        ReadKey("key.png", Function(d) d.Retry_Button)
        Dim before = f.Label25.ForeColor, p = f.pctSource
        Click(f.LinkLabel11)
        ' The pencil mark of question 1 (choice 2: column 9, row 3), drawn in (40,40,40).
        Dim x = f.corner_x(1) + f.ux * 8.5, y = f.corner_y(1) + f.vy * 2.5
        Invoke(p, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, x * p.Width / p.Image.Width, y * p.Height / p.Image.Height, 0))
        Assert.That(f.Label25.ForeColor.ToArgb(), Iz.EqualTo(Color.FromArgb(40, 40, 40).ToArgb()))
        ' Button3 must be disabled after eight clicks, with the image at Int(3.4 * Panel1.Height).
        For i = 1 To 8
            f.Button3.PerformClick()
        Next
        Assert.That(f.Button3.Enabled, Iz.False)
        Assert.That(p.Height, Iz.EqualTo(CInt(Int(3.4 * f.Panel1.Height))))
        f.Button6.PerformClick()
        Assert.That(f.Button3.Enabled)
        ' Button9 must put the mark colour back to the one shown before the pick.
        f.Button9.PerformClick()
        Assert.That(f.Label25.ForeColor.ToArgb(), Iz.EqualTo(before.ToArgb()))
    End Sub
End Class
