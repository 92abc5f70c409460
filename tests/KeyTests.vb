<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class KeyTests

    ''' <summary>The rows sheetgen marked on key.png: questions 1 to 5 of the first frame.</summary>
    Private Shared ReadOnly Marked As String() = {"01000", "10000", "00100", "00001", "00010"}

    <Test>
    Public Sub ReadsTheMarkedRowsOfTheKeyAndSavesTheAnalysedImage()
        Dim f = StartTrial()
        Dim shown As String = Nothing
        ReadKey("key.png", Function(d) d.Cancel_Button, shown)
        Dim rows = f.ListBox1.Items.Cast(Of String).ToList()
        Assert.That(rows.Count, Iz.EqualTo(60), "30 question rows in each of the two frames")
        Assert.That(rows.Take(5), Iz.EqualTo(Marked))
        Assert.That(rows.Skip(5), Has.All.Match("^0+$"))
        Assert.That(f.border_count, Iz.EqualTo(2))
        Assert.That({f.border_x(1, 1), f.border_x(1, 2), f.border_x(2, 1), f.border_x(2, 2)}, Iz.EqualTo({8, 12, 16, 20}))
        Dim analysed = Path.Combine(Forms.Form3.Label1.Text.Replace("\", "/"), "(分析済み)key.png")
        Assert.That(File.Exists(analysed), analysed)
        Assert.That(shown, Does.Contain(Forms.Form3.Label1.Text & "\(分析済み)key.png"))
    End Sub
End Class
