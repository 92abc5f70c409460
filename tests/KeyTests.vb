Imports System.Runtime.InteropServices

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class KeyTests

    ''' <summary>The rows sheetgen marked on key.png: questions 1 to 5 of the first frame.</summary>
    Private Shared ReadOnly Marked As String() = {"01000", "10000", "00100", "00001", "00010"}

    <Test>
    Public Sub ReadsTheMarkedRowsOfTheKeyAndSavesTheAnalysedImage()
        Dim f = StartTrial()
        Dim shown As String = Nothing
        ' Cancel in the dialog ends the run without the points window. shown receives the message
        ' text checked further down.
        ReadKey("key.png", Function(d) d.Cancel_Button, shown)
        Dim rows = f.ListBox1.Items.Cast(Of String).ToList()
        ' 60 rows are expected. Only the first five carry a 1, and every other row must match
        ' ^0+$, that is, all zeros.
        Assert.That(rows.Count, Iz.EqualTo(60), "30 question rows in each of the two frames")
        Assert.That(rows.Take(5), Iz.EqualTo(Marked))
        Assert.That(rows.Skip(5), Has.All.Match("^0+$"))
        Assert.That(f.border_count, Iz.EqualTo(2))
        ' The four border values in the order (1,1), (1,2), (2,1), (2,2).
        Assert.That({f.border_x(1, 1), f.border_x(1, 2), f.border_x(2, 1), f.border_x(2, 2)}, Iz.EqualTo({8, 12, 16, 20}))
        Dim analysed = Path.Combine(ResultFolder(), "(分析済み)key.png")
        Assert.That(File.Exists(analysed), analysed)
        ' The message must name the analysed file under the run folder held in Form3's Label1.
        Assert.That(shown, Does.Contain(Forms.Form3.Label1.Text & "\(分析済み)key.png"))
        Assert.That(Application.OpenForms.OfType(Of Form6).Any(), Iz.False, "Cancel in Dialog3 discards")
    End Sub

    <Test>
    Public Sub ReadsTheSameKeyTurnedAQuarter()
        Dim f = StartTrial()
        ' The same marks must come back from the image turned by a quarter.
        ReadKey("key_turned.png", Function(d) d.Cancel_Button)
        Assert.That(f.ListBox1.Items.Cast(Of String).Take(5), Iz.EqualTo(Marked))
    End Sub

    ''' <summary>Cells 30 x 15 pixels, turned 0.8 degrees: under a degree, so read without correction.</summary>
    <Test>
    Public Sub ReadsAKeyTiltedUnderADegreeWithCellsWiderThanHigh()
        Dim f = StartTrial()
        ReadKey("key_tilted.png", Function(d) d.Cancel_Button)
        ' Wider-than-high cells and a slight tilt must still give the same borders and rows as
        ' key.png.
        Assert.That({f.border_x(1, 1), f.border_x(1, 2), f.border_x(2, 1), f.border_x(2, 2)}, Iz.EqualTo({8, 12, 16, 20}))
        Assert.That(f.ListBox1.Items.Cast(Of String).Take(5), Iz.EqualTo(Marked))
    End Sub

    <Test>
    Public Sub CancelInTheOpenDialogLeavesTheWindowUsable()
        Dim f = StartTrial()
        ' The handler claims only a window whose type is named DialogForm, and closes it with
        ' Cancel. It returns False for every other window.
        Expect(Function(w)
                   If Not w.GetType().Name = "DialogForm" Then Return False
                   w.DialogResult = DialogResult.Cancel
                   Return True
               End Function)
        Run(Sub() Click(f.LinkLabel1))
        ' After the cancel, both the form and the link must be enabled again.
        Assert.That(f.Enabled AndAlso f.LinkLabel1.Enabled)
    End Sub

    <Test>
    Public Sub RefusesABlankPageAndGivesTheWindowBack()
        Dim f = StartTrial()
        ' A blank page is refused with a message, and the window must be enabled again afterwards.
        ExpectFiles(f.dlgOpen, Data("blank.png"))
        ExpectMessage("用紙の情報が正しく得られません。")
        Run(Sub() Click(f.LinkLabel1))
        Assert.That(f.Enabled)
    End Sub

    ''' <summary>
    ''' XOpenDisplay with a zero pointer opens the display named by the DISPLAY variable.
    ''' </summary>
    <DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XKeysymToKeycode(display As IntPtr, keysym As IntPtr) As Byte
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XFlush(display As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeKeyEvent(display As IntPtr, keycode As Integer, press As Integer, delay As IntPtr) As Integer
    End Function

    ''' <summary>The points window opens on the analysed key; a click with Shift held (read from X
    ''' through user32's GetAsyncKeyState) starts a linked selection instead of a plain one.</summary>
    <Test>
    Public Sub ThePointsWindowTakesAShiftClick()
        StartTrial()
        ReadKey("key.png", Function(d) d.OK_Button)
        Dim points = Forms.Form6
        Assert.That(points.Visible)
        Dim box = points.pctSource00
        ' Question 1 of the first frame: column 8, row 3 of the 74 x 33 cells inside the frame.
        Dim x = CInt((80 + 7.5 * 20) * box.Width / box.Image.Width), y = CInt((56 + 2.5 * 28) * box.Height / box.Image.Height)
        Dim press = Sub() Invoke(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        press()
        Assert.That(Field(points, "paint_flg"), Iz.EqualTo(1), "plain click")
        Dim display = XOpenDisplay(IntPtr.Zero)
        ' &HFFE1 is the X keysym for left Shift. XTestFakeKeyEvent presses with 1 and releases
        ' with 0, and XFlush sends each event at once.
        Dim shift = XKeysymToKeycode(display, New IntPtr(&HFFE1))
        XTestFakeKeyEvent(display, shift, 1, IntPtr.Zero) : XFlush(display)
        Try
            press()
        Finally
            XTestFakeKeyEvent(display, shift, 0, IntPtr.Zero) : XFlush(display)
        End Try
        Assert.That(Field(points, "paint_flg"), Iz.EqualTo(2), "Shift-click")
    End Sub
End Class
