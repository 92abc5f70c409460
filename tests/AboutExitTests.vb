''' <summary>About, online help and manual, exit and the start splash.</summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AboutExitTests
    ''' <summary>
    ''' The exit notice text. The Cancel test answers it with Cancel, and the child run's Main
    ''' answers it with the default answer.
    ''' </summary>
    Private Const Ending As String = "プログラムを終了します。"

    ''' <summary>
    ''' Reads every line of the file named by BROWSER_LOG. A missing file gives an empty array, and
    ''' so does an unset variable, since File.Exists treats Nothing as False. Counts therefore start
    ''' at zero.
    ''' </summary>
    Private Shared Function Browsed() As String()
        Dim log = Environment.GetEnvironmentVariable("BROWSER_LOG")
        Return If(File.Exists(log), File.ReadAllLines(log), {})
    End Function

    ''' <summary>The addresses the browser stand-in of stubs/bin records after the known ones, once there is one.</summary>
    Private Shared Function Browsed(known As Integer) As String()
        ' Polls up to 100 times at 50 ms, about five seconds. If nothing new arrives, it returns
        ' an empty array, so the assertion fails instead of the test hanging.
        For i = 1 To 100
            If Browsed().Length > known Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return Browsed().Skip(known).ToArray()
    End Function

    <Test>
    Public Sub AboutShowsTheNoticeWithTheDisclaimer()
        Dim f = StartTrial()
        f.マーくんVer44についてAToolStripMenuItem2.PerformClick()
        Assert.That(Forms.AboutBox1.Visible)
        Assert.That(Forms.AboutBox1.TextBoxDescription.Text, Does.Contain("その責任は本プログラムの使用者にあり、製作者(サンプル工房)にはありません。"))
        Forms.AboutBox1.OKButton.PerformClick()
        Assert.That(Forms.AboutBox1.Visible, Iz.False)
    End Sub

    <Test>
    Public Sub ManualAndHelpOpenTheirAddressesInTheBrowser()
        Dim f = StartTrial()
        ' Lines already logged by earlier tests are counted first and skipped.
        Dim known = Browsed().Length
        f.オンラインマニュアルMToolStripMenuItem2.PerformClick()
        Assert.That(Browsed(known), Iz.EqualTo({"https://www.sample-koubou.example/markunv4/markun46hlp/frame.htm"}))
        ' known + 1 also skips the manual's address, which the first click just logged, so only
        ' the help address is compared.
        f.オンラインヘルプOToolStripMenuItem.PerformClick()
        Assert.That(Browsed(known + 1), Iz.EqualTo({"https://www.sample-koubou.example/index.html"}))
        Assert.That(f.Visible)
    End Sub

    <Test>
    Public Sub ExitAnsweredCancelKeepsTheProgramRunning()
        Dim f = StartTrial()
        ' With Cancel as the answer, the form must stay shown and undisposed after the click.
        ExpectMessage(Ending, DialogResult.Cancel)
        Run(Sub() Click(f.LinkLabel12))
        Assert.That(f.Visible AndAlso Not f.IsDisposed)
    End Sub

    ''' <summary>
    ''' Exit ends the whole process, so the program runs in a child: this assembly's Main with its
    ''' own home, holding an empty and a filled result folder.
    ''' </summary>
    <Test>
    Public Sub ExitAnsweredOkSavesTheSettingsAndRemovesEmptyResultFolders()
        ' A random folder under HOME gives the child fresh settings and result folders on each
        ' run.
        Dim home = Path.Combine(Environment.GetEnvironmentVariable("HOME"), Path.GetRandomFileName())
        Dim results = Path.Combine(home, "markunresults")
        Directory.CreateDirectory(Path.Combine(results, "empty"))
        Directory.CreateDirectory(Path.Combine(results, "filled"))
        File.WriteAllText(Path.Combine(results, "filled", "x.csv"), "")
        ' The child runs this test assembly under mono, so its entry point is Main below.
        ' UseShellExecute must be False for EnvironmentVariables to apply.
        Dim start As New ProcessStartInfo("mono", """" & GetType(AboutExitTests).Assembly.Location & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("HOME") = home
        Using child = Process.Start(start)
            ' A hung child is killed after two minutes. Main ends with Exit(1) if the click
            ' returns, so an exit code of 0 means the program's own exit ended the process.
            If Not child.WaitForExit(120000) Then child.Kill() : child.WaitForExit()
            Assert.That(child.ExitCode, Iz.EqualTo(0), "the program ended by itself")
        End Using
        ' The third line of the settings file must hold the index 2 that Main chose in ComboBox3.
        Assert.That(File.ReadAllLines(Path.Combine(home, "markuninfo", "markuninfo.txt"))(2), Iz.EqualTo("2"), "the sheet type chosen before exit")
        Assert.That(Directory.GetDirectories(results).Select(Function(d) Path.GetFileName(d)), Iz.EqualTo({"filled"}))
    End Sub

    <Test>
    Public Sub SplashShowsAtStartAndTheFirstTickHidesIt()
        Dim f = StartTrial()
        ' The splash picture shows at once. After WaitForSplash it must be disposed and Timer1
        ' stopped.
        Assert.That(f.PictureBox7.Visible)
        WaitForSplash()
        Assert.That(f.PictureBox7.IsDisposed AndAlso Not f.Timer1.Enabled)
    End Sub

    ''' <summary>The child run of the exit test: starts the program, picks sheet type 2, exits with OK.</summary>
    <STAThread>
    Public Shared Sub Main()
        Dim f = StartTrial()
        f.ComboBox3.SelectedIndex = 2
        ExpectMessage(Ending)
        Run(Sub() Click(f.LinkLabel12))
        ' This line is reached only if the exit click did not end the process, and the parent test
        ' then sees 1.
        Environment.Exit(1)
    End Sub
End Class
