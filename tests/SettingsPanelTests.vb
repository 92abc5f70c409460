''' <summary>The settings panel, the reading settings, the sheet type and test or survey mode.</summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SettingsPanelTests
    Private Const SizeChanged As String = "読み取る用紙のサイズが変更されました"

    ''' <summary>The grid sizes as the six size boxes show them: panel page 1, page 2, main form.</summary>
    Private Shared Function Sizes(f As Form1) As String()
        Return {f.TextBox9.Text, f.TextBox8.Text, f.TextBox12.Text, f.TextBox13.Text, f.TextBox14.Text, f.TextBox15.Text}
    End Function

    ''' <summary>Rows left in Form5's grid would make every later change of type ask.</summary>
    <TearDown>
    Public Sub ForgetResults()
        Forms.Form5 = Nothing
    End Sub

    <Test>
    Public Sub TypeChosenInThePanelSetsEveryComboAndTheSizes()
        Dim f = StartTrial()
        ExpectMessage(SizeChanged, DialogResult.Yes)
        Run(Sub() f.ComboBox1.SelectedIndex = 2)
        Assert.That({f.ComboBox1.SelectedIndex, f.ComboBox2.SelectedIndex, f.ComboBox3.SelectedIndex, Forms.Form3.ComboBox3.SelectedIndex}, Has.All.EqualTo(2))
        Assert.That(Sizes(f), Iz.EqualTo({"50", "23", "50", "23", "50", "23"}))
    End Sub

    <Test>
    Public Sub WithScoredRowsAChangeOfTypeAsksAndNoKeepsTypeAndSizes()
        Dim f = StartTrial()
        Run(Sub() f.ComboBox3.SelectedIndex = 1)
        Assert.That(Messages, Iz.Empty, "no results yet: nothing to discard")
        Forms.Form5.DataGridView1.Rows.Add()
        For Each combo In {f.ComboBox1, f.ComboBox2, f.ComboBox3}
            ExpectMessage(SizeChanged, DialogResult.No)
            Run(Sub() combo.SelectedIndex = 3)
            Assert.That({f.ComboBox1.SelectedIndex, f.ComboBox2.SelectedIndex, f.ComboBox3.SelectedIndex}, Has.All.EqualTo(1), combo.Name)
            Assert.That(Sizes(f), Iz.EqualTo({"59", "30", "59", "30", "59", "30"}), combo.Name)
        Next
        ExpectMessage(SizeChanged, DialogResult.Yes)
        Run(Sub() f.ComboBox1.SelectedIndex = 3)
        Assert.That(Sizes(f), Iz.EqualTo({"36", "33", "36", "33", "36", "33"}))
    End Sub

    <Test>
    Public Sub LinksShowAndHideThePanelAndItsButtonsAndMenuCloseAndOpenIt()
        Dim f = StartTrial()
        Click(f.LinkLabel16)
        Assert.That(f.TabControl1.Visible AndAlso f.TabControl1.Enabled)
        Assert.That(f.LinkLabel16.Text, Iz.EqualTo("パネルを表示しない"))
        Click(f.LinkLabel16)
        Assert.That(f.TabControl1.Visible, Iz.False)
        Assert.That(f.LinkLabel16.Text, Iz.EqualTo("その他の設定"))
        f.保存設定OToolStripMenuItem.PerformClick()
        Assert.That(f.TabControl1.Visible AndAlso f.TabControl1.SelectedIndex = 1)
        f.Button4.PerformClick()
        Assert.That(f.TabControl1.Visible, Iz.False)
        Click(f.LinkLabel16)
        f.TabControl1.SelectedIndex = 0
        f.Button2.PerformClick()
        Assert.That(f.TabControl1.Visible OrElse f.TabControl1.Enabled, Iz.False)
        Assert.That(f.LinkLabel16.Text, Iz.EqualTo("その他の設定"))
    End Sub

    <Test>
    Public Sub BlackLevelMinusThirtyTurnsAutomaticOn()
        Dim f = StartTrial()
        Dim boxes = {f.TextBox5, f.TextBox6, f.TextBox7}
        Click(f.LinkLabel16)
        f.CheckBox1.Checked = False
        Assert.That(boxes.Select(Function(b) b.Enabled), Has.All.True)
        f.TextBox6.Text = "-30"
        Assert.That(f.CheckBox1.Checked)
        Assert.That(boxes.Select(Function(b) b.Enabled), Has.All.False)
    End Sub

    <Test>
    Public Sub SurveyModeShowsItsStepsAndFormFivesMarkView()
        Dim f = StartTrial()
        f.RadioButton11.Checked = True
        Assert.That(f.Panel7.Visible AndAlso Forms.Form5.RadioButton2.Checked)
        Assert.That(ChildAt(f.LinkLabel6), Iz.SameAs(f.Panel7), "the survey steps in front of the test steps")
        Click(f.LinkLabel24)
        Assert.That(f.TabControl1.Visible AndAlso f.LinkLabel16.Text = "パネルを表示しない")
        f.RadioButton10.Checked = True
        Assert.That(f.Panel7.Visible, Iz.False)
        Assert.That(Forms.Form5.RadioButton1.Checked)
    End Sub
End Class
