''' <summary>
''' These tests check the licence prompt. Dialog4 is given a wrong, empty or stored key that the
''' program refuses, and the program then stays in trial mode, shown by Label21 and LinkLabel2. Each
''' dialog and message answer is queued with ExpectDialog or ExpectMessage in the order the test
''' expects them, before Run drives the action that opens them. One test also checks that the
''' licence log records the unlicensed state.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LicenceTests

    Private Const Refused As String = "ライセンスキーが正しくありません"

    ''' <summary>Dialog4's OK clicked after the key is typed; the click runs once the answering tick has returned.</summary>
    Private Shared Sub ExpectKey(key As String)
        ExpectDialog(Of Dialog4)(Sub(d)
                                     d.TextBox1.Text = key
                                     d.BeginInvoke(New Action(AddressOf d.OK_Button.PerformClick))
                                 End Sub)
    End Sub

    <Test>
    Public Sub RefusesAWrongOrEmptyKeyAtTheFirstStartAndKeepsTheLogUnlicensed()
        Restart()
        ' Deleting the log makes this a first start with no stored key.
        If File.Exists(StartTests.LicenceLog()) Then File.Delete(StartTests.LicenceLog())
        ExpectKey("123456")
        ExpectMessage(Refused)
        ExpectKey("")
        ExpectMessage(Refused)
        ExpectDialog(Of Dialog4)(Sub(d) d.Cancel_Button.PerformClick())
        Run(Sub() Main().Show())
        Assert.That(Main().Label21.Visible AndAlso Main().LinkLabel2.Visible, "trial mode")
        ' The log is read with the Default encoding.
        Assert.That(File.ReadAllLines(StartTests.LicenceLog(), Text.Encoding.Default), Has.Member("[認証番号]未認証"))
    End Sub

    <Test>
    Public Sub AStoredKeyThatIsRefusedAsksForTheKeyAgain()
        Restart()
        Directory.CreateDirectory(Path.GetDirectoryName(StartTests.LicenceLog()))
        ' Seven filler lines come first, then the key line and one more filler line.
        File.WriteAllLines(StartTests.LicenceLog(), Enumerable.Repeat("-", 7).Concat({"[認証番号]000000", "-"}), Text.Encoding.Default)
        ExpectDialog(Of Dialog4)(Sub(d) d.Cancel_Button.PerformClick())
        Run(Sub() Main().Show())
        Assert.That(Main().Label21.Visible, "trial mode")
    End Sub

    <Test>
    Public Sub TheLinkAndTheMenuAskForTheKeyInTrialMode()
        Dim f = StartTrial()
        ExpectKey("000000")
        ExpectMessage(Refused)
        ExpectDialog(Of Dialog4)(Sub(d) d.Cancel_Button.PerformClick())
        ' A refused key opens Dialog4 again, so two dialogs are queued for the link.
        Run(Sub() Click(f.LinkLabel2))
        ExpectDialog(Of Dialog4)(Sub(d) d.Cancel_Button.PerformClick())
        Run(Sub() f.ライセンスキーについてLToolStripMenuItem3.PerformClick())
        Assert.That(f.Label21.Visible AndAlso f.LinkLabel2.Visible, "still trial mode")
    End Sub
End Class
