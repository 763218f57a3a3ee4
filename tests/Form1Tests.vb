Imports System.Drawing
Imports System.IO
Imports System.Text
Imports Xunit

''' <summary>
''' Runs Form1 as the program does: shown so that its Load runs and its timer ticks while messages
''' are pumped, with the Skype client played through the stand-in's file and what SofTalk was asked
''' to read taken from the SofTalk stand-in's log, all in the program's folder.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(skypetool.Form1).Assembly.Location)
    Private Shared ReadOnly ClientFile As String = Path.Combine(Folder, "Skype.txt")
    Private Shared ReadOnly SpeechLog As String = Path.Combine(Folder, "SofTalk.log")
    Private Shared ReadOnly IniFile As String = Path.Combine(Folder, "SkypeTool.ini")
    ''' <summary>
    ''' Every form a test opens is kept here, so that Dispose can close any that are still open.
    ''' </summary>
    Private ReadOnly Forms As New List(Of Form)

    Public Sub New()
        ' Cleaning up before the test as well as after it means files left by an earlier
        ' interrupted run cannot change what this test sees. File.Delete does nothing when a file
        ' is absent, so this first call is harmless.
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Forms
            ' Forms are closed before the files are deleted, because closing writes the settings
            ' file and the delete must come after it.
            If (Not form.IsDisposed) Then form.Close()
        Next
        For Each name As String In {ClientFile, SpeechLog, IniFile}
            File.Delete(name)
        Next
    End Sub

    Private Function Open() As Form
        Dim form As New skypetool.Form1
        Forms.Add(form)
        form.Show()
        Return form
    End Function

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' The search also looks inside nested containers. If no control has the name, index 0
        ' throws and the test fails.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Pumps messages until the condition holds, for at most ten seconds.</summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim limit As Date = Date.Now.AddSeconds(10)
        Do Until condition()
            If (Date.Now > limit) Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Private Shared Function Status(ByVal form As Form) As Label
        Return Find(Of Label)(form, "Label1")
    End Function

    Private Shared Sub StartClient(ByVal form As Form)
        ' An empty file is enough for IsRunning to report true. Attach counts the lines already
        ' present, so the empty file raises nothing.
        File.WriteAllText(ClientFile, "")
        Assert.True(WaitFor(Function() Status(form).Text = "スカイプ実行中"))
    End Sub

    Private Shared Function Line(ByVal status As String, ByVal chat As String, ByVal sender As String, ByVal body As String) As String
        Return String.Join(vbTab, status, chat, sender, body)
    End Function

    Private Shared Function Spoken() As String()
        Return If(File.Exists(SpeechLog), File.ReadAllLines(SpeechLog), New String() {})
    End Function

    ''' <summary>
    ''' Adds the client's lines, waits until SofTalk has been run and a little longer, and returns
    ''' the lines that it logged meanwhile.
    ''' </summary>
    Private Shared Function Say(ByVal ParamArray lines() As String) As String()
        ' Taking the count first lets Say return only the runs caused by this call.
        Dim before As Integer = Spoken().Length
        File.AppendAllLines(ClientFile, lines)
        ' The first new log line ends the wait. The extra 500 ms then catches later runs from the
        ' same batch, such as a read message that follows a skipped one.
        Assert.True(WaitFor(Function() Spoken().Length > before))
        Dim settled As Date = Date.Now.AddMilliseconds(500)
        WaitFor(Function() Date.Now > settled)
        Return Spoken().Skip(before).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsTheWindowWithItsDefaults()
        Dim form As Form = Open()
        Assert.Equal("SkypeTool", form.Text)
        Dim list As ListBox = Find(Of ListBox)(form, "ListBox1")
        Assert.Equal({"Hide", "NormalFocus", "MinimizedFocus", "MaximizedFocus", "NormalNoFocus", "MinimizedNoFocus"}, list.Items.Cast(Of String)())
        ' The default selection is the last of the six items.
        Assert.Equal(5, list.SelectedIndex)
        Assert.False(Find(Of CheckBox)(form, "CheckBox1").Checked)
        Assert.Equal("標準", Find(Of TextBox)(form, "TextBox2_0").Text)
        Assert.False(Find(Of TextBox)(form, "TextBox2_0").Enabled)
        For i As Integer = 0 To 7
            ' Row i's default template carries its own row number. Each space-separated part
            ' arrives at SofTalk as a separate argument.
            Assert.Equal("/T:" & i & " /W:$MSG", Find(Of TextBox)(form, "TextBox1_" & i).Text)
        Next
        For i As Integer = 1 To 7
            Assert.Equal("Name" & i, Find(Of TextBox)(form, "TextBox2_" & i).Text)
        Next
    End Sub

    <Fact>
    Public Sub StatusFollowsSofTalkAndTheClient()
        Dim softalk As String = Path.Combine(Folder, "SofTalk.exe")
        ' SofTalk.exe is moved aside, and the Finally block puts it back even when an assertion
        ' fails, so the later tests still find it.
        File.Move(softalk, softalk & ".away")
        Dim form As Form = Open()
        Try
            File.WriteAllText(ClientFile, "")
            Assert.True(WaitFor(Function() Status(form).Text = "SofTalkと同じフォルダに置いて下さい"))
            Assert.Equal(Color.Red, Status(form).BackColor)
        Finally
            File.Move(softalk & ".away", softalk)
        End Try
        Assert.True(WaitFor(Function() Status(form).Text = "スカイプ実行中"))
        Assert.Equal(Color.Blue, Status(form).BackColor)

        File.Delete(ClientFile)
        Assert.True(WaitFor(Function() Status(form).Text = "スカイプ未起動"))
        Assert.Equal(Color.Red, Status(form).BackColor)
        ' A restarted client is attached again, and its next line is read once.
        StartClient(form)
        ' No default name is a prefix of "someone", so row 0's template is used.
        Assert.Equal({"/T:0" & vbTab & "/W:again"}, Say(Line("cmsReceived", "someone", "Bob", "again")))
    End Sub

    <Fact>
    Public Sub ReceivedMessageIsReadWithThePartnersRow()
        Dim form As Form = Open()
        StartClient(form)
        ' "Name2 chat" begins with Name2, so row 2 is chosen. The spaced body arrives as one
        ' argument after "/W:".
        Assert.Equal({"/T:2" & vbTab & "/W:hello there"}, Say(Line("cmsReceived", "Name2 chat", "Bob", "hello there")))
    End Sub

    <Fact>
    Public Sub RowIsChosenByTheChatsNamePrefix()
        Dim form As Form = Open()
        Find(Of TextBox)(form, "TextBox2_3").Text = "yuki"
        Find(Of TextBox)(form, "TextBox2_5").Text = "Yuki Tanaka"
        StartClient(form)
        ' The prefix match ignores case. When both "yuki" and "Yuki Tanaka" are prefixes, row 5
        ' wins. "my yuki" only contains a name, so it falls back to row 0.
        Assert.Equal({"/T:3" & vbTab & "/W:a"}, Say(Line("cmsReceived", "YUKI", "Bob", "a")))
        Assert.Equal({"/T:5" & vbTab & "/W:b"}, Say(Line("cmsReceived", "yuki tanaka and friends", "Bob", "b")))
        Assert.Equal({"/T:0" & vbTab & "/W:c"}, Say(Line("cmsReceived", "my yuki", "Bob", "c")))
        ' Sent messages are skipped while the box is clear, else read with row 0.
        Assert.Equal({"/T:0" & vbTab & "/W:e"}, Say(Line("cmsSent", "yuki", "Me", "d"), Line("cmsReceived", "other", "Bob", "e")))
        ' After the box is checked, a sending message is still skipped, and a sent one uses row 0
        ' even though its chat name would match row 3.
        Find(Of CheckBox)(form, "CheckBox1").Checked = True
        Assert.Equal({"/T:0" & vbTab & "/W:g"}, Say(Line("cmsSending", "yuki", "Me", "f"), Line("cmsSent", "yuki", "Me", "g")))
    End Sub

    <Fact>
    Public Sub TemplateIsFilledInOnePassWithEachValueQuoted()
        Dim form As Form = Open()
        ' The chat name goes into $name even in lower case, the sender into $MYNAME and the body
        ' into $MSG. The "$NAME" inside the body stays as it is, which shows that substituted text
        ' is not scanned again.
        Find(Of TextBox)(form, "TextBox1_0").Text = "/N:$name /M:$MYNAME /W:$MSG"
        StartClient(form)
        Assert.Equal({String.Join(vbTab, "/N:chat one", "/M:Al ""B""\", "/W:say ""hi"" to C:\x\ and $NAME")},
                     Say(Line("cmsReceived", "chat one", "Al ""B""\", "say ""hi"" to C:\x\ and $NAME")))
    End Sub

    <Fact>
    Public Sub ClosingSavesEveryControl()
        Dim form As Form = Open()
        Find(Of CheckBox)(form, "CheckBox1").Checked = True
        Find(Of ListBox)(form, "ListBox1").SelectedIndex = 2
        Find(Of TextBox)(form, "TextBox2_3").Text = "さくら"
        form.Close()
        ' The settings file is read as Shift_JIS, so the Japanese name can be compared.
        Dim lines() As String = File.ReadAllLines(IniFile, Encoding.GetEncoding("Shift_JIS"))
        Assert.Equal("SkypeTool" & vbTab & "0", lines(0))
        Assert.Contains("CheckBox1" & vbTab & "True", lines)
        Assert.Contains("ListBox1" & vbTab & "2", lines)
        Assert.Contains("TextBox2_3" & vbTab & "さくら", lines)
        Assert.Contains("TextBox1_7" & vbTab & "/T:7 /W:$MSG", lines)
        ' There are 19 lines: the header, CheckBox1, ListBox1, eight TextBox1_ templates and eight
        ' TextBox2_ names.
        Assert.Equal(19, lines.Length)
    End Sub

    <Fact>
    Public Sub StartRestoresTheSavedSettings()
        Dim form As Form = Open()
        Find(Of CheckBox)(form, "CheckBox1").Checked = True
        Find(Of ListBox)(form, "ListBox1").SelectedIndex = 0
        ' A template that contains a line break must survive the save and the reload unchanged.
        Find(Of TextBox)(form, "TextBox1_0").Text = "/T:0" & vbCrLf & "/W:$MSG"
        Find(Of TextBox)(form, "TextBox1_4").Text = "/T:9 /W:$MSG"
        Find(Of TextBox)(form, "TextBox2_4").Text = "ゆき"
        form.Close()
        form = Open()
        Assert.Equal("/T:0" & vbCrLf & "/W:$MSG", Find(Of TextBox)(form, "TextBox1_0").Text)
        Assert.True(Find(Of CheckBox)(form, "CheckBox1").Checked)
        Assert.Equal(0, Find(Of ListBox)(form, "ListBox1").SelectedIndex)
        Assert.Equal("/T:9 /W:$MSG", Find(Of TextBox)(form, "TextBox1_4").Text)
        Assert.Equal("ゆき", Find(Of TextBox)(form, "TextBox2_4").Text)
    End Sub

    <Fact>
    Public Sub SettingsReaderWarnsOfABadValueAndStopsAtALineWithoutATab()
        ' "abc" is not a valid index and triggers the warning, but reading goes on and CheckBox1
        ' is still applied. The "no tab" line stops the reading, so TextBox2_1 keeps its default.
        File.WriteAllText(IniFile, String.Join(vbCrLf, "SkypeTool" & vbTab & "0", "ListBox1" & vbTab & "abc", "CheckBox1" & vbTab & "True",
                                               "no tab", "TextBox2_1" & vbTab & "late", ""), Encoding.GetEncoding("Shift_JIS"))
        ' The warning box is modal: a timer notes and closes it.
        Dim warnings As New List(Of String)
        ' This timer ticks inside the warning box's own modal message loop, so it can close the
        ' box while Open is still blocked on Show.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' Any open form other than Form1 is taken to be the warning,
                                    ' and its caption is recorded.
                                    For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) Not TypeOf f Is skypetool.Form1).ToArray()
                                        warnings.Add(box.Text)
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim form As Form = Open()
        closer.Stop()
        Assert.Equal({"SkypeTool"}, warnings)
        ' The bad value leaves the default selection, 5, in place.
        Assert.Equal(5, Find(Of ListBox)(form, "ListBox1").SelectedIndex)
        Assert.True(Find(Of CheckBox)(form, "CheckBox1").Checked)
        Assert.Equal("Name1", Find(Of TextBox)(form, "TextBox2_1").Text)
    End Sub
End Class
