<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ScoringTests

    ''' <summary>Starts the trial, reads key (key6.png: questions 1-6) and gives each of its read rows 2 points in Form6.</summary>
    Friend Shared Function KeyWithPoints(Optional key As String = "key6.png") As Form1
        Dim f = StartTrial()
        ReadKey(key, Function(d) d.OK_Button)
        Forms.Form6.TextBox1.Text = "2"
        Forms.Form6.Button4.PerformClick()
        Forms.Form6.Button1.PerformClick()
        Return f
    End Function

    ''' <summary>Picks the sheets in dlgOpen after a click on link and answers the completion message.</summary>
    Friend Shared Sub Score(link As LinkLabel, ParamArray sheets As String())
        ExpectFiles(Main().dlgOpen, sheets)
        ExpectMessage("指定した答案の採点が終了しました。")
        Run(Sub() Click(link))
    End Sub

    ''' <summary>A file in this run's result folder (Form3.Label1).</summary>
    Friend Shared Function Result(name As String) As String
        Return Path.Combine(ResultFolder(), name)
    End Function

    ''' <summary>The score lines of right6.png (all right) and two_wrong6.png (questions 2 and 4 wrong).</summary>
    Private Shared Function ScoreLines() As String()
        Return {" ,配点→, 2, 2, 2, 2, 2, 2,",
                " 1,'12345,○,○,○,○,○,○,," & Data("right6.png") & ", 12",
                " 2,'23456,○,×,○,×,○,○,," & Data("two_wrong6.png") & ", 8"}
    End Function

    ''' <summary>Pixels of the red that saiten_2 draws the score and the ○× in.</summary>
    Private Shared Function RedPixels(image As String) As Integer
        Using b As New Bitmap(image)
            Return Enumerable.Range(0, b.Width * b.Height).Count(Function(i)
                                                                      Dim c = b.GetPixel(i Mod b.Width, i \ b.Width)
                                                                      Return c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80
                                                                  End Function)
        End Using
    End Function

    <Test>
    Public Sub ScoresTheReadableSheetsAndNamesTheBlankPageInErrLog()
        Dim f = KeyWithPoints()
        Score(f.LinkLabel15, Data("right6.png"), Data("two_wrong6.png"), Data("blank.png"))
        Assert.That(File.ReadAllLines(Result("採点結果.csv"), Text.Encoding.Default), Iz.EqualTo(ScoreLines()))
        Assert.That(File.ReadAllLines(Result("分析データ.csv"), Text.Encoding.Default),
                    Iz.EqualTo({"'12345,2,1,3,5,4,1,," & Data("right6.png") & ",", "'23456,2,2,3,1,4,1,," & Data("two_wrong6.png") & ","}))
        Assert.That(File.ReadAllLines(Result("err_log.csv"), Text.Encoding.Default), Iz.EqualTo({Data("blank.png") & " が読み取れません"}))
        Assert.That(Messages.Single(), Does.Contain("読み取れない用紙がありました"))
        Dim grid = Forms.Form5.DataGridView1
        Assert.That(grid.Rows(1).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value),
                    Iz.EqualTo({"1", "'12345", "○", "○", "○", "○", "○", "○", Nothing, Data("right6.png"), " 12"}))
        Assert.That(grid.Rows(2).Cells(10).Value, Iz.EqualTo(" 8"))
        Assert.That(RedPixels(Result("a_result_of_two_wrong6.jpg")), Iz.GreaterThan(100), "the score and the ○× drawn")
        ' 読み取れなかった答案を見る: the list stands in front of the guide picture until 閉じる.
        Dim steps = {f.GroupBox11, f.GroupBox12, f.GroupBox13}
        Click(f.LinkLabel8)
        Assert.That(ChildAt(f.GroupBox15), Iz.SameAs(f.GroupBox15))
        Assert.That(f.ListBox3.Items, Iz.EqualTo({Data("blank.png")}))
        Assert.That(steps.Select(Function(g) g.Enabled), Has.All.False)
        f.Button13.PerformClick()
        Assert.That(f.GroupBox15.Visible, Iz.False)
        Assert.That(steps.Select(Function(g) g.Enabled), Has.All.True)
    End Sub

    <Test>
    Public Sub ScoresTheSameWithoutTheAnalysisDrawing()
        Dim f = KeyWithPoints()
        Score(f.LinkLabel10, Data("right6.png"), Data("two_wrong6.png"))
        Assert.That(File.ReadAllLines(Result("採点結果.csv"), Text.Encoding.Default), Iz.EqualTo(ScoreLines()))
        Assert.That(RedPixels(Result("a_result_of_two_wrong6.jpg")), Iz.EqualTo(0))
    End Sub

    <Test>
    Public Sub APointsChangeAddsNewHeaderRowsBeforeTheNextScores()
        Dim f = StartTrial()
        ReadKey("key6.png", Function(d) d.OK_Button)
        Forms.Form6.TextBox1.Text = "2"
        Forms.Form6.Button4.PerformClick()
        PointsTests.Drag(1, 2, Sub(d)
                                   d.RadioButton3.Checked = True
                                   d.TextBox2.Text = "2"
                                   d.OK_Button.PerformClick()
                               End Sub)
        Forms.Form6.Button1.PerformClick()
        Assert.That(f.groupe_count, Iz.EqualTo(5), "questions 1 and 2 one group")
        Score(f.LinkLabel15, Data("right6.png"))
        ' Six groups after the change: the grids get a column more for the file name and score.
        Click(f.LinkLabel13)
        Forms.Form6.Button2.PerformClick()
        Forms.Form6.TextBox1.Text = "3"
        Forms.Form6.Button4.PerformClick()
        ExpectMessage("配点変更されたので")
        Run(Sub() Forms.Form6.Button1.PerformClick())
        Score(f.LinkLabel15, Data("right6.png"))
        Dim rows = Forms.Form5.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value).ToArray()).ToArray()
        Assert.That(rows(2), Has.All.EqualTo("/"))
        Assert.That(rows(3).Skip(1), Iz.EqualTo({"(配点変更)", "1", "2", "3", "4", "5", "6", "/", "ファイル名", "得点"}))
        Assert.That(rows(4).Skip(1), Iz.EqualTo({"(配点変更)", "3", "3", "3", "3", "3", "3", "/", "", ""}))
        Assert.That(rows(5)(10), Iz.EqualTo(" 18"))
    End Sub

    <Test>
    Public Sub ScoresTenOfElevenSheetsInTrialMode()
        Dim f = KeyWithPoints()
        Dim sheets = Copies("right6.png", 11)
        ExpectFiles(f.dlgOpen, sheets)
        ExpectMessage("試用版なので合計１０枚まで採点します。")
        ExpectMessage("指定した答案の採点が終了しました。")
        Run(Sub() Click(f.LinkLabel15))
        Dim lines = File.ReadAllLines(Result("採点結果.csv"), Text.Encoding.Default)
        Assert.That(lines.Skip(1).Select(Function(l) l.Split(","c)(9)), Iz.EqualTo(sheets.Take(10)))
        Directory.Delete(Path.GetDirectoryName(sheets(0)), True)
    End Sub

    <Test>
    Public Sub MakesOnePointGroupsOfAKeyFileWithoutPointsUpToItsTerminatorRow()
        Dim f = StartTrial()
        ReadKey("key6.png", Function(d) d.OK_Button)
        Forms.Form6.Button5.PerformClick()
        ' The key file ends its rows at "終端"; the row after it holds a mark all the same.
        Dim rows = f.ListBox1.Items.Cast(Of String).ToArray()
        rows(6) = "終端" : rows(7) = "10000"
        Dim key = Path.Combine(ResultFolder(), "key6.mrkn"), type = f.ComboBox3.SelectedIndex
        File.WriteAllLines(key, {CStr(Field(f, "id_keta")), "1", CStr(f.border_x(1, 1)), CStr(f.border_x(1, 2)), CStr(rows.Length)}.Concat(rows).Concat({"0", "hsv", "255", "255", "255"}))
        f = StartTrial()
        f.ComboBox3.SelectedIndex = type
        ExpectFiles(f.dlgOpen, key)
        Run(Sub() Click(f.LinkLabel3))
        Forms.Form6.Button5.PerformClick()
        Score(f.LinkLabel10, Data("right6.png"))
        Assert.That(File.ReadAllLines(Result("採点結果.csv"), Text.Encoding.Default)(0), Iz.EqualTo(" ,配点→, 1, 1, 1, 1, 1, 1,"))
    End Sub

    <Test>
    Public Sub LogsAnUnreadableFirstSheetInANewlyChosenResultFolder()
        Dim f = KeyWithPoints()
        f.保存設定OToolStripMenuItem.PerformClick()
        f.Button5.PerformClick()
        Forms.Form3.TextBox2.Text = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Forms.Form3.OK_Button.PerformClick()
        Score(f.LinkLabel15, Data("blank.png"), Data("right6.png"))
        Assert.That(File.ReadAllLines(Result("err_log.csv"), Text.Encoding.Default), Iz.EqualTo({Data("blank.png") & " が読み取れません"}))
        Assert.That(File.ReadAllLines(Result("採点結果.csv"), Text.Encoding.Default).Length, Iz.EqualTo(2))
    End Sub

    <Test>
    Public Sub StopsWithAMessageAndGivesTheWindowBackWhenALaterSheetIsNoImage()
        Dim f = KeyWithPoints()
        Dim junk = NotAnImage()
        ExpectFiles(f.dlgOpen, Data("right6.png"), junk)
        ExpectMessage("でエラーです(中断します）")
        Run(Sub() Click(f.LinkLabel15))
        Assert.That(File.ReadAllLines(Result("採点結果.csv"), Text.Encoding.Default), Iz.EqualTo(ScoreLines().Take(2)))
        Assert.That({f.Enabled, f.Cursor Is Cursors.Default}, Iz.EqualTo({True, True}))
        File.Delete(junk)
    End Sub
End Class
