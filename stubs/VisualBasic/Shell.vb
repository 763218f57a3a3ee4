' A stand-in for one member of Visual Basic's run-time library, Shell: the one that Mono has here
' keeps every backslash as it is, so a quote escaped inside a quoted argument ends the quote
' instead. This one splits the command line by the Windows rules and hands each argument on to
' Mono's process start, quoted the way Mono splits it again. The window style is not used.
Module MonoShell
    Public Function Shell(ByVal PathName As String, ByVal Style As AppWinStyle) As Integer
        Dim args As New List(Of String)
        Dim arg As New System.Text.StringBuilder
        Dim quoted As Boolean = False
        Dim started As Boolean = False
        Dim backslashes As Integer = 0
        ' The space added at the end closes the last argument.
        For Each c As Char In PathName & " "
            If (c = "\"c) Then
                backslashes += 1
                Continue For
            End If
            If (c = """"c) Then
                ' Each pair of backslashes before a quote is one backslash, and an odd one left over
                ' makes the quote a plain character.
                arg.Append("\"c, backslashes \ 2)
                If (backslashes Mod 2 = 1) Then arg.Append(c) Else quoted = Not quoted
                started = True
            Else
                arg.Append("\"c, backslashes)
                If ((c = " "c Or c = ControlChars.Tab) And Not quoted) Then
                    If (started Or arg.Length > 0) Then args.Add(arg.ToString())
                    arg.Clear()
                    started = False
                Else
                    arg.Append(c)
                End If
            End If
            backslashes = 0
        Next

        Dim arguments As String = ""
        For i As Integer = 1 To args.Count - 1
            arguments &= " """ & args(i).Replace("\", "\\").Replace("""", "\""") & """"
        Next
        Return Process.Start(New ProcessStartInfo(args(0), arguments) With {.UseShellExecute = False}).Id
    End Function
End Module
