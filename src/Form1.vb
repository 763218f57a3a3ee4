''' <summary>
''' Turns Skype chat messages into launches of the executable named by SofTalk, found in the
''' assembly's folder, with an argument string built from a template per message. Load adds seven
''' rows of text boxes to the two designer boxes and keeps them in TextList: column 0 holds
''' templates and column 1 holds chat-name prefixes, with row 0 as the default template. Timer1
''' polls for the executable and the Skype client, attaching once per client run through the shared
''' Attached flag. MessageStatus picks a template, fills in quoted values and starts the process,
''' and settings are read on Load and written with a header on closing.
''' </summary>
Public Class Form1
    Private Const Version As Long = 0
    Private IniFile As String
    Private Setting As FormSettings
    Private Attached As Boolean
    Private Directory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    Private SofTalk As String = "SofTalk.exe"
    Private TextList(1) As ArrayList

    Private WithEvents Skype As SKYPE4COMLib.Skype

    Private Sub Skype_MessageStatus(ByVal pMessage As SKYPE4COMLib.ChatMessage, _
                                    ByVal Status As SKYPE4COMLib.TChatMessageStatus) Handles Skype.MessageStatus
        Select Case Status
            Case SKYPE4COMLib.TChatMessageStatus.cmsSent, _
                 SKYPE4COMLib.TChatMessageStatus.cmsReceived
                Dim flgSENT As Boolean = (Status = SKYPE4COMLib.TChatMessageStatus.cmsSent)
                ' Received messages always launch, but sent ones do only while CheckBox1 is
                ' checked.
                If (flgSENT And Not CheckBox1.Checked) Then Exit Select

                Dim style As Microsoft.VisualBasic.AppWinStyle
                ' AppWinStyle has no member with value 5, so index 5 maps to MinimizedNoFocus (6),
                ' and every other index is cast straight to the enum.
                If (Me.ListBox1.SelectedIndex = 5) Then
                    style = Microsoft.VisualBasic.AppWinStyle.MinimizedNoFocus
                Else
                    style = Me.ListBox1.SelectedIndex
                End If

                Dim options As String = Me.TextBox1_0.Text
                ' Sent messages keep the row 0 template. For received ones, each row whose name
                ' box starts the chat's friendly name (case-insensitive) replaces it, and the loop
                ' never stops early, so the last match wins: with "Ali" in row 5 and "alice" in
                ' row 2, the chat "Alice group" uses row 5. InStr returns 1 for an empty name box,
                ' so an empty row matches every chat.
                For i As Integer = 1 To 7
                    If (flgSENT) Then Exit For
                    If InStr(pMessage.Chat.FriendlyName, CType(TextList(1)(i), TextBox).Text, CompareMethod.Text) = 1 Then options = CType(TextList(0)(i), TextBox).Text
                Next

                ' $TIME is inserted unquoted, and the other three values are quoted as single
                ' arguments.
                options = ExpandTemplate(options, _
                                     New String() {"$NAME", "$TIME", "$MYNAME", "$MSG"}, _
                                     New String() {QuoteArgument(pMessage.Chat.FriendlyName), _
                                                   CStr(pMessage.Timestamp), _
                                                   QuoteArgument(pMessage.FromDisplayName), _
                                                   QuoteArgument(pMessage.Body)})
                ' Shell does not wait, so each message starts its own process.
                Shell(Directory & "\" & SofTalk & " " & options, style)
            Case SKYPE4COMLib.TChatMessageStatus.cmsSending
        End Select
    End Sub

    ''' <summary>
    ''' Scans the template once from left to right, trying the keys in array order at each position
    ''' without regard to case. Inserted values are never rescanned, so a message body containing
    ''' "$NAME" stays literal. Example: "/W:$msg" with $MSG mapped to "hi" gives "/W:hi".
    ''' </summary>
    Private Shared Function ExpandTemplate(ByVal template As String, ByVal keys() As String, ByVal values() As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim pos As Integer = 0
        Do While pos < template.Length
            Dim matched As Boolean = False
            For j As Integer = 0 To keys.Length - 1
                If (pos + keys(j).Length <= template.Length) AndAlso _
                   String.Compare(template, pos, keys(j), 0, keys(j).Length, StringComparison.OrdinalIgnoreCase) = 0 Then
                    sb.Append(values(j))
                    pos += keys(j).Length
                    matched = True
                    Exit For
                End If
            Next
            If (Not matched) Then
                sb.Append(template(pos))
                pos += 1
            End If
        Loop
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Wraps the value in double quotes for the Windows command line. Backslashes count only before
    ''' a quote or the closing quote, so they are held until the next character is known. Example:
    ''' a\"b becomes "a\\\"b", and c:\dir\ becomes "c:\dir\\". Nothing gives "".
    ''' </summary>
    Private Shared Function QuoteArgument(ByVal value As String) As String
        If (value Is Nothing) Then value = ""
        Dim sb As New System.Text.StringBuilder("""")
        Dim backslashes As Integer = 0
        For Each c As Char In value
            If (c = "\"c) Then
                backslashes += 1
            ElseIf (c = """"c) Then
                ' Doubles the pending backslashes and adds one more to escape the quote.
                sb.Append("\"c, backslashes * 2 + 1)
                sb.Append(c)
                backslashes = 0
            Else
                sb.Append("\"c, backslashes)
                sb.Append(c)
                backslashes = 0
            End If
        Next
        ' Trailing backslashes are doubled so the closing quote is not escaped.
        sb.Append("\"c, backslashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strBUF As String = ""
        ' This must be set before IniFile is built from it.
        str名前 = "SkypeTool"
        Setting = New FormSettings
        Skype = New SKYPE4COMLib.Skype


        Me.ListBox1.SelectedIndex = 5

        TextList(0) = New ArrayList
        TextList(1) = New ArrayList
        TextList(0).Add(Me.TextBox1_0)
        TextList(1).Add(Me.TextBox2_0)

        Label1.Text = ""
        Dim above As TextBox, box As TextBox
        ' Each new box takes its width and left edge from the box above in the same column and
        ' sits 6 pixels lower, with names such as TextBox1_3 and TextBox2_3.
        For i As Integer = 1 To 7
            For k As Integer = 1 To 2
                above = CType(TextList(k - 1)(i - 1), TextBox)
                box = New TextBox
                box.Visible = True
                box.Width = above.Width
                box.Left = above.Left
                box.Top = above.Top + above.Height + 6
                box.Name = "TextBox" & k & "_" & i
                If (k = 1) Then
                    box.Text = "/T:" & i & " /W:$MSG"
                Else
                    box.Text = "Name" & i
                End If
                TextList(k - 1).Add(box)
                Me.Controls.Add(box)
            Next k
        Next i

        ' Only rows 1 to 7 are compared against chat names, so the row 0 name box is disabled.
        Me.TextBox2_0.Enabled = False

        IniFile = Directory & "\" & str名前 & ".ini"
        テキスト読込(IniFile, strBUF)
        ' The first line is the header written on closing, and only the text after it is passed
        ' on. A missing file leaves strBUF empty.
        Setting.設定読込(Me, Mid(strBUF, InStr(strBUF, vbCrLf) + 2))
    End Sub

    ''' <summary>
    ''' The header of name, tab and Version is the line that Load skips.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim header As String = str名前 & vbTab & Version & vbCrLf
        Setting.設定書込(Me, IniFile, header)
        Setting = Nothing
        Skype = Nothing
        TextList(0) = Nothing
        TextList(1) = Nothing
    End Sub

    ''' <summary>
    ''' Re-checks on every tick. When the client stops, Attached is reset, so the client is attached
    ''' again the next time it runs.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Label1.ForeColor = Color.White
        Me.Label1.BackColor = Color.Red
        ' Dir returns "" when the file is missing, and the Skype client is then not checked at
        ' all.
        If (Dir(Directory & "\" & SofTalk) = "") Then
            Me.Label1.Text = "SofTalkと同じフォルダに置いて下さい"
        ElseIf (Me.Skype.Client.IsRunning) Then
            If (Not (Attached)) Then
                Me.Skype.Attach(7, False)
                Attached = True
            End If

            Me.Label1.Text = "スカイプ実行中"
            Me.Label1.BackColor = Color.Blue
        Else
            Attached = False
            Me.Label1.Text = "スカイプ未起動"
        End If
    End Sub
End Class
