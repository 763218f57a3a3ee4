' A plain stand-in of the speech program SofTalk, built as SofTalk.exe: it speaks nothing. Each run
' adds one line to SofTalk.log beside it, with the arguments it received, separated by tabs.
Module SofTalk
    Sub Main(ByVal args() As String)
        Dim log As String = IO.Path.ChangeExtension(Reflection.Assembly.GetEntryAssembly().Location, ".log")
        Dim line() As Byte = Text.Encoding.UTF8.GetBytes(String.Join(vbTab, args) & Environment.NewLine)
        ' Runs started together take turns: each locks the file before it adds its line at the end.
        Using file As New IO.FileStream(log, IO.FileMode.OpenOrCreate, IO.FileAccess.Write, IO.FileShare.ReadWrite)
            Do
                Try
                    file.Lock(0, 1)
                    Exit Do
                Catch ex As IO.IOException
                    Threading.Thread.Sleep(10)
                End Try
            Loop
            file.Seek(0, IO.SeekOrigin.End)
            file.Write(line, 0, line.Length)
        End Using
    End Sub
End Module
