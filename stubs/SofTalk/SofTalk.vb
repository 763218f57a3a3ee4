' A plain stand-in of the speech program SofTalk, built as SofTalk.exe: it speaks nothing. Each run
' adds one line to SofTalk.log beside it, with the arguments it received, separated by tabs.
Module SofTalk
    Sub Main(ByVal args() As String)
        Dim log As String = IO.Path.ChangeExtension(Reflection.Assembly.GetEntryAssembly().Location, ".log")
        IO.File.AppendAllLines(log, {String.Join(vbTab, args)})
    End Sub
End Module
