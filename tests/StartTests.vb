<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class StartTests

    ''' <summary>The licence log at the root of the current directory's drive, as Form1_Load finds it.</summary>
    Public Shared Function LicenceLog() As String
        Return CurDir().Substring(0, 2) & "/markuninfo/markunlog.txt"
    End Function

    <Test>
    Public Sub StartsInTrialModeWhenTheLicenceDialogIsCancelled()
        Restart()
        If File.Exists(LicenceLog()) Then File.Delete(LicenceLog())
        ExpectDialog(Of Dialog4)(Sub(d) d.Cancel_Button.PerformClick())
        Run(Sub() Main().Show())
        Assert.That(Main().Visible)
        Assert.That(Main().Label21.Visible, "trial notice")
        Assert.That(File.ReadAllLines(LicenceLog(), Text.Encoding.Default), Has.Member("[認証番号]未認証"))
    End Sub
End Class
