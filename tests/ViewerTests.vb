Imports System.Drawing.Printing

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ViewerTests

    ''' <summary>Pages Form2 prints of its selected files, each drawn on a bitmap (Mono's PrintDocument.Print needs a printer).</summary>
    Private Shared Function PrintedPages(v As Form2) As Integer
        Dim e As PrintPageEventArgs
        Do
            Using b As New Bitmap(850, 1100), g = Graphics.FromImage(b)
                e = New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), New PageSettings())
                v.PrintDocument1_PrintPage(v.PrintDocument1, e)
            End Using
            PrintedPages += 1
        Loop While e.HasMorePages AndAlso PrintedPages < 100
    End Function

    <Test>
    Public Sub ShowsThePickedImagesAndPrintsTheSelectedOnes()
        Dim f = StartTrial()
        Dim picked = {Data("right.png"), Data("blank.png"), Data("key_turned.png")}
        ExpectFiles(f.dlgOpen, picked)
        Run(Sub() Click(f.LinkLabel17))
        Dim v = Forms.Form2
        Assert.That({v.Visible, f.Enabled}, Iz.EqualTo({True, False}))
        Assert.That(v.ListBox1.Items, Iz.EqualTo(picked))
        Assert.That(v.PictureBox1.Image.Size, Iz.EqualTo(New Size(1640, 1036)))
        v.ListBox1.ClearSelected()
        v.ListBox1.SelectedIndex = 2
        Assert.That(v.PictureBox1.Image.Size, Iz.EqualTo(New Size(1036, 1640)), "key_turned.png is upright")
        v.Button3.PerformClick()
        Assert.That(v.ListBox1.SelectedItems, Iz.EqualTo(picked))
        Assert.That(PrintedPages(v), Iz.EqualTo(3))
        v.Close()
        Assert.That(f.Enabled)
    End Sub

    <Test>
    Public Sub ListsTenOfTwelveFilesInTrialMode()
        Dim f = StartTrial()
        Dim files = Copies("blank.png", 12)
        ExpectFiles(f.dlgOpen, files)
        ExpectMessage("試用版につき、表示ファイル数は10以下となります。")
        Run(Sub() Click(f.LinkLabel20))
        Assert.That(Forms.Form2.ListBox1.Items, Iz.EqualTo(files.Take(10)))
        Forms.Form2.Close()
        Directory.Delete(Path.GetDirectoryName(files(0)), True)
    End Sub
End Class
