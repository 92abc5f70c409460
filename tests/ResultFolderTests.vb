<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ResultFolderTests

    Private Shared ReadOnly Docs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Private Shared ReadOnly Settings As String = Docs & "/markuninfo/markuninfo.txt"

    ''' <summary>Back to a first start, so the settings changed here reach no other test.</summary>
    <TearDown>
    Public Sub ForgetTheSettings()
        If Directory.Exists(Docs & "/markuninfo") Then Directory.Delete(Docs & "/markuninfo", True)
        NewForm3()
    End Sub

    ''' <summary>Restart leaves the hidden Form3 (Mono lists no hidden form in OpenForms); a new start has a new one.</summary>
    Private Shared Sub NewForm3()
        Forms.Form3.Dispose()
    End Sub

    <Test>
    Public Sub TheFirstStartAsksWhereResultsGoAndButton5ChangesIt()
        ForgetTheSettings()
        Restart()
        ExpectDialog(Of Dialog4)(Sub(d) d.Cancel_Button.PerformClick())
        Run(Sub() Main().Show())
        Dim f3 = Forms.Form3
        Assert.That(f3.Visible AndAlso Not Main().Enabled, "Form3 shown, Form1 disabled")
        Assert.That(f3.TextBox2.Text, Iz.EqualTo(Docs & "\markunresults"))
        f3.OK_Button.PerformClick()
        Assert.That(Main().Enabled, "Form1 enabled")
        Assert.That(f3.Label1.Text, Iz.EqualTo(Docs & "\markunresults\" & f3.Label6.Text))
        Main().保存設定OToolStripMenuItem.PerformClick()
        Main().Button5.PerformClick()
        Assert.That(f3.Visible, "Button5 shows Form3")
        f3.TextBox2.Text = Docs & "\other"
        f3.OK_Button.PerformClick()
        Assert.That(f3.Label1.Text, Iz.EqualTo(Docs & "\other\" & f3.Label6.Text))
        Assert.That(Main().TextBox10.Text, Iz.EqualTo(f3.Label1.Text))
        Assert.That(Directory.Exists(Docs & "/other"))
        f3.ComboBox3.SelectedIndex = 2
        Assert.That({Main().ComboBox1.SelectedIndex, Main().ComboBox2.SelectedIndex, Main().ComboBox3.SelectedIndex}, Iz.EqualTo({2, 2, 2}), "sheet type from Form3")
        Main().ComboBox2.SelectedIndex = 3
        Assert.That(f3.ComboBox3.SelectedIndex, Iz.EqualTo(3), "sheet type from Form1")
    End Sub

    <Test>
    Public Sub SavedSettingsComeBackAtTheNextStart()
        Dim f = StartTrial()
        f.RadioButton20.Checked = True
        f.TextBox1.Text = "5"
        f.CheckBox2.Checked = True
        ' end_ writes the settings with markuninfo_file_set and then runs End, which would end the
        ' test process: the write is called here as end_ calls it, and the program started again.
        Invoke(f, "markuninfo_file_set")
        NewForm3()
        f = StartTrial()
        Assert.That(f.RadioButton20.Checked AndAlso Not f.RadioButton21.Checked, "radio pair")
        Assert.That(f.TextBox1.Text, Iz.EqualTo("5"))
        Assert.That(f.CheckBox2.Checked AndAlso Forms.Form3.CheckBox2.Checked AndAlso Not Forms.Form3.Visible, "Form3 not shown at start")
    End Sub

    <Test>
    Public Sub AFlagOtherThanZeroOrOneRewritesTheSettingsFromTheControls()
        Directory.CreateDirectory(Docs & "/markuninfo")
        File.WriteAllLines(Settings, {Docs & "\kept", "()", "0", "1", "7"})
        Dim f = StartTrial()
        Dim lines = File.ReadAllLines(Settings)
        Assert.That(lines.Length, Iz.EqualTo(29))
        Assert.That(lines.Take(4), Iz.EqualTo({Docs & "\kept", "()", "0", "1"}), "read before the 7, kept")
        Assert.That(lines(4), Iz.EqualTo(If(f.RadioButton1.Checked, "1", "0")))
    End Sub
End Class
