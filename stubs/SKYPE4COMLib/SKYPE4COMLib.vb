' A plain stand-in of the Skype client's COM library SKYPE4COMLib, with only the members that
' SkypeTool calls: there is no COM and no Skype client here. The client runs while the text file
' Skype.txt stands beside this library. After Attach, each line added to that file (status as a
' TChatMessageStatus name, chat name, sender's display name, body, separated by tabs) raises
' MessageStatus once, on the thread that called Attach.
Imports System.IO
Imports System.Threading

Namespace SKYPE4COMLib

    Public Enum TChatMessageStatus
        cmsSending
        cmsSent
        cmsReceived
    End Enum

    Public Class Chat
        Public Property FriendlyName As String
    End Class

    Public Class ChatMessage
        Public ReadOnly Property Chat As New Chat
        Public Property Timestamp As Date
        Public Property FromDisplayName As String
        Public Property Body As String
    End Class

    Public Class Client
        Friend ReadOnly FileName As String = Path.Combine(Path.GetDirectoryName(GetType(Client).Assembly.Location), "Skype.txt")
        ''' <summary>Set once the file is seen missing, and cleared by Attach.</summary>
        Friend Stopped As Boolean

        Public ReadOnly Property IsRunning As Boolean
            Get
                Dim running As Boolean = File.Exists(FileName)
                If (Not running) Then Stopped = True
                Return running
            End Get
        End Property
    End Class

    Public Class Skype
        Public ReadOnly Property Client As New Client
        Public Event MessageStatus(ByVal pMessage As ChatMessage, ByVal Status As TChatMessageStatus)

        Private LinesRead As Integer
        Private Poll As Timer

        ''' <summary>
        ''' Lines already in the file are not raised. A second Attach, after the client has
        ''' stopped and started again, keeps the one poll.
        ''' </summary>
        Public Sub Attach(ByVal Protocol As Integer, ByVal Wait As Boolean)
            LinesRead = ReadLines().Length
            Client.Stopped = False
            If (Poll Is Nothing) Then
                Dim context As SynchronizationContext = If(SynchronizationContext.Current, New SynchronizationContext)
                Poll = New Timer(Sub() context.Post(AddressOf ReadNewLines, Nothing), Nothing, 200, 200)
            End If
        End Sub

        Private Function ReadLines() As String()
            If (Not Client.IsRunning) Then Return New String() {}
            Return File.ReadAllLines(Client.FileName)
        End Function

        Private Sub ReadNewLines(ByVal state As Object)
            Dim lines() As String = ReadLines()
            ' A client that has stopped since Attach raises nothing until the next Attach.
            If (Client.Stopped) Then Return
            For i As Integer = LinesRead To lines.Length - 1
                LinesRead = i + 1
                Dim fields() As String = lines(i).Split(New Char() {ControlChars.Tab}, 4)
                Dim message As New ChatMessage With {.Timestamp = Date.Now, .FromDisplayName = fields(2), .Body = fields(3)}
                message.Chat.FriendlyName = fields(1)
                RaiseEvent MessageStatus(message, CType([Enum].Parse(GetType(TChatMessageStatus), fields(0)), TChatMessageStatus))
            Next
        End Sub
    End Class
End Namespace
