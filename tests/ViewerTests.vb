''' <summary>
''' Tests click link labels on the main form with scripted file-dialog answers, then check the
''' viewer form that opens: its list, the shown image, the selection and printing. PrintedPages
''' checks printing. It notes which PDFs already sit in PDF_DIR, runs the print action, and waits up
''' to 60 seconds for a new PDF while lpstat reports an empty queue. It then reads the page count
''' with pdfinfo. The fixture runs on an STA thread, as WinForms forms and dialogs require.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ViewerTests

    ''' <summary>What a command prints.</summary>
    Private Shared Function Output(command As String, args As String) As String
        ' Redirecting standard output needs UseShellExecute off, and ReadToEnd waits until the
        ' command closes its output.
        Using p = Process.Start(New ProcessStartInfo(command, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Runs print and counts the pages of the new PDF that the stand-in printer (cups-pdf) makes in
    ''' PDF_DIR, once CUPS has no job left.
    ''' </summary>
    Private Shared Function PrintedPages(print As Action) As Integer
        Dim folder = Environment.GetEnvironmentVariable("PDF_DIR")
        ' PDFs that exist before printing are excluded, so only this job's file counts; a missing
        ' folder means none existed.
        Dim before = If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf"), {})
        print()
        Dim pdf As String = Nothing
        Dim until = Date.Now.AddSeconds(60)
        ' Polling goes on while no new PDF exists or lpstat -o still lists jobs, so a file still
        ' being written isn't read.
        Do While (pdf Is Nothing OrElse Output("lpstat", "-o") <> "") AndAlso Date.Now < until
            Threading.Thread.Sleep(200)
            If Directory.Exists(folder) Then pdf = Directory.GetFiles(folder, "*.pdf").Except(before).FirstOrDefault()
        Loop
        Assert.That(pdf, Iz.Not.Null, "no new PDF in " & folder)
        ' The path is quoted for spaces; if "Pages:" is absent, CInt of the empty group throws.
        Return CInt(Text.RegularExpressions.Regex.Match(Output("pdfinfo", """" & pdf & """"), "Pages:\s+(\d+)").Groups(1).Value)
    End Function

    <Test>
    Public Sub ShowsThePickedImagesAndPrintsTheSelectedOnes()
        Dim f = StartTrial()
        Dim picked = {Data("right.png"), Data("blank.png"), Data("key_turned.png")}
        ExpectFiles(f.dlgOpen, picked)
        Run(Sub() Click(f.LinkLabel17))
        Dim v = Forms.Form2
        ' While the viewer is open, the main form stays disabled, and it is enabled again once the
        ' viewer closes.
        Assert.That({v.Visible, f.Enabled}, Iz.EqualTo({True, False}))
        Assert.That(v.ListBox1.Items, Iz.EqualTo(picked))
        Assert.That(v.PictureBox1.Image.Size, Iz.EqualTo(New Size(1640, 1036)))
        v.ListBox1.ClearSelected()
        v.ListBox1.SelectedIndex = 2
        ' The third file's upright view swaps 1640×1036 to 1036×1640.
        Assert.That(v.PictureBox1.Image.Size, Iz.EqualTo(New Size(1036, 1640)), "key_turned.png is upright")
        v.Button3.PerformClick()
        ' Button3 selects every listed file, so three pages print.
        Assert.That(v.ListBox1.SelectedItems, Iz.EqualTo(picked))
        Assert.That(PrintedPages(AddressOf v.Button1.PerformClick), Iz.EqualTo(3))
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
        ' Only the first ten of the twelve copies are listed.
        Assert.That(Forms.Form2.ListBox1.Items, Iz.EqualTo(files.Take(10)))
        Forms.Form2.Close()
        Directory.Delete(Path.GetDirectoryName(files(0)), True)
    End Sub

    <Test>
    Public Sub GivesTheMainWindowBackWhenNoPickedFileIsAnImage()
        Dim f = StartTrial()
        Dim text = NotAnImage()
        ExpectFiles(f.dlgOpen, text)
        ExpectMessage("指定されたファイルはすべて表示できません。")
        Run(Sub() Click(f.LinkLabel17))
        Assert.That({Forms.Form2.Visible, f.Enabled}, Iz.EqualTo({False, True}))
        File.Delete(text)
    End Sub
End Class
