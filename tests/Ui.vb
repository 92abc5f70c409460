Imports System.Reflection

''' <summary>
''' Drives the real program on the test's (STA) thread and answers its modal windows as a user
''' would: a timer on the UI thread takes the expected answers in order. A window that no answer
''' expects is closed with Cancel and named in Unexpected, so a test fails instead of hanging.
''' </summary>
Friend Module Ui
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Unexpected As New List(Of String)
    Private ReadOnly answers As New Queue(Of Func(Of Form, Boolean))
    Private WithEvents pump As Timer
    Private waiting As Form
    Private waitingSince As Date

    Public Function Main() As Form1
        Return Global.markun461.My.MyProject.Forms.Form1
    End Function

    ''' <summary>The program's default form instances (Form3, Form5, Form6 ...).</summary>
    Public Function Forms() As Global.markun461.My.MyProject.MyForms
        Return Global.markun461.My.MyProject.Forms
    End Function

    ''' <summary>A test sheet in tests/data.</summary>
    Public Function Data(name As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(Ui).Assembly.Location), "data", name)
    End Function

    ''' <summary>This start's result folder (Form3.Label1), where the program writes its files.</summary>
    Public Function ResultFolder() As String
        Return Forms.Form3.Label1.Text.Replace("\", "/")
    End Function

    ''' <summary>A new file named .png that holds text, not an image.</summary>
    Public Function NotAnImage() As String
        Dim name = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".png")
        File.WriteAllText(name, "not an image")
        Return name
    End Function

    ''' <summary>n copies of a test sheet under new names in a new folder.</summary>
    Public Function Copies(sheet As String, n As Integer) As String()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim files = Enumerable.Range(1, n).Select(Function(i) Path.Combine(dir, $"{i:00}.png")).ToArray()
        For Each copy In files
            File.Copy(Data(sheet), copy)
        Next
        Return files
    End Function

    ''' <summary>Closes every window and forgets the default instances, as a new start of the program.
    ''' A start names its result folder by the second (make_saving_folder): it waits for the next one.</summary>
    Public Sub Restart()
        Dim second = Date.Now.Second
        Do While Date.Now.Second = second
            Threading.Thread.Sleep(20)
        Loop
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        ' Mono lists only shown forms in OpenForms: the hidden default instances go too.
        With Forms()
            .Form1 = Nothing : .Form2 = Nothing : .Form3 = Nothing : .Form5 = Nothing : .Form6 = Nothing
            .Dialog1 = Nothing : .Dialog3 = Nothing : .Dialog4 = Nothing : .AboutBox1 = Nothing
        End With
        Messages.Clear()
        Unexpected.Clear()
        answers.Clear()
    End Sub

    ''' <summary>Starts the program as the trial version and confirms the result folder in Form3.</summary>
    Public Function StartTrial() As Form1
        Restart()
        ExpectDialog(Of Dialog4)(Sub(d) d.Cancel_Button.PerformClick())
        Run(Sub() Main().Show())
        If Forms.Form3.Visible Then Forms.Form3.OK_Button.PerformClick()
        Return Main()
    End Function

    ''' <summary>Reads a key sheet through LinkLabel1; Dialog3's message goes to shown, and answer closes it.</summary>
    Public Sub ReadKey(sheet As String, answer As Func(Of Dialog3, Button), Optional ByRef shown As String = Nothing)
        Dim text As String = Nothing
        ExpectFiles(Main().dlgOpen, Data(sheet))
        ExpectDialog(Of Dialog3)(Sub(d)
                                     text = d.Label1.Text
                                     answer(d).PerformClick()
                                 End Sub)
        Run(Sub() Click(Main().LinkLabel1))
        shown = text
    End Sub

    ''' <summary>Queues an answer: it gets the topmost modal window and says whether it took it.</summary>
    Public Sub Expect(answer As Func(Of Form, Boolean))
        answers.Enqueue(answer)
    End Sub

    ''' <summary>A message box whose text holds part: answered with result.</summary>
    Public Sub ExpectMessage(part As String, Optional result As DialogResult = DialogResult.OK)
        Expect(Function(f)
                   If Not f.GetType().Name = "MessageBoxForm" OrElse Not MessageText(f).Contains(part) Then Return False
                   f.DialogResult = result
                   Return True
               End Function)
    End Sub

    ''' <summary>The program's own dialog of type T: act on it (set values, click a button).</summary>
    Public Sub ExpectDialog(Of T As Form)(act As Action(Of T))
        Expect(Function(f)
                   If Not TypeOf f Is T Then Return False
                   act(DirectCast(f, T))
                   Return True
               End Function)
    End Sub

    ''' <summary>A file dialog: the paths are typed into its name box and Open (Save) is clicked.</summary>
    Public Sub ExpectFiles(dialog As FileDialog, ParamArray paths As String())
        Expect(Function(f)
                   If Not f.GetType().Name = "DialogForm" Then Return False
                   Dim box = DirectCast(Field(dialog, "fileNameComboBox"), ComboBox)
                   box.Text = If(paths.Length = 1, paths(0), String.Join(" ", paths.Select(Function(p) """" & p & """")))
                   ' Clicked after this tick, so that a question the click asks (overwrite?) is answered too.
                   f.BeginInvoke(New Action(AddressOf DirectCast(Field(dialog, "openSaveButton"), Button).PerformClick))
                   Return True
               End Function)
    End Sub

    ''' <summary>Runs a user's action and waits until every expected window has been answered.</summary>
    Public Sub Run(action As Action, Optional seconds As Integer = 60)
        If pump Is Nothing Then pump = New Timer With {.Interval = 50}
        pump.Start()
        action()
        Dim until = Date.Now.AddSeconds(seconds)
        Do While answers.Count > 0 AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Settle()
        Assert.That(answers.Count, Iz.EqualTo(0), "windows still expected; messages seen: " & String.Join(" | ", Messages))
        Assert.That(Unexpected, Iz.Empty, "unexpected windows")
    End Sub

    ''' <summary>Lets queued events run.</summary>
    Public Sub Settle()
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    Private Sub pump_Tick(sender As Object, e As EventArgs) Handles pump.Tick
        Dim top = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
        If top Is Nothing OrElse top.Disposing OrElse top.IsDisposed Then Return
        If top.GetType().Name = "MessageBoxForm" AndAlso Not Messages.Contains(MessageText(top)) Then Messages.Add(MessageText(top))
        If top IsNot waiting Then waiting = top : waitingSince = Date.Now
        If answers.Count > 0 AndAlso answers.Peek()(top) Then
            answers.Dequeue()
        ElseIf answers.Count = 0 OrElse Date.Now > waitingSince.AddSeconds(10) Then
            Unexpected.Add(top.GetType().Name & ": " & top.Text & " " & If(top.GetType().Name = "MessageBoxForm", MessageText(top), ""))
            top.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Public Function MessageText(f As Form) As String
        Return CStr(Field(f, "msgbox_text"))
    End Function

    Public Function Field(o As Object, name As String) As Object
        Dim t = o.GetType()
        Do
            Dim fi = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If fi IsNot Nothing Then Return fi.GetValue(o)
            t = t.BaseType
        Loop While t IsNot Nothing
        Throw New MissingFieldException(o.GetType().Name, name)
    End Function

    ''' <summary>Calls a private member of the program as its own code would.</summary>
    Public Function Invoke(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType().InvokeMember(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.GetField Or BindingFlags.GetProperty, Nothing, o, args)
    End Function

    ''' <summary>Lets events run until Timer1 has disposed the splash (PictureBox7), for at most 5 seconds.</summary>
    Public Sub WaitForSplash()
        Dim until = Date.Now.AddSeconds(5)
        Do While Not Main().PictureBox7.IsDisposed AndAlso Date.Now < until
            Settle()
        Loop
    End Sub

    ''' <summary>The visible child of the main window that a click near c's top left corner reaches, once the splash is gone.</summary>
    Public Function ChildAt(c As Control) As Control
        WaitForSplash()
        Return Main().GetChildAtPoint(Main().PointToClient(c.PointToScreen(New Point(5, 5))), GetChildAtPointSkip.Invisible)
    End Function

    ''' <summary>A click on a link label, as the mouse gives it.</summary>
    Public Sub Click(link As LinkLabel)
        Invoke(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub
End Module
