' Stand-in for MSMQ (System.Messaging) for MiteDex: Mono's ActiveXMessageFormatter is not
' implemented, and there is no MSMQ here. A queue is a folder under the QueuePath setting, named
' after the last part of the queue's path; each message sent is one file in it, its label on the
' first line and its body after, the file names in the order of sending. Only what the project
' calls is here.
Imports System.Configuration
Imports System.IO

Namespace System.Messaging

    Public Class MessageQueue
        Private Shared sent As Integer
        Private ReadOnly folder As String

        Public Sub New(ByVal path As String)
            folder = FolderOf(path)
        End Sub

        Private Shared Function FolderOf(ByVal path As String) As String
            Return IO.Path.Combine(ConfigurationManager.AppSettings("QueuePath"), path.Substring(path.LastIndexOf("\"c) + 1))
        End Function

        Public Shared Function Exists(ByVal path As String) As Boolean
            Return Directory.Exists(FolderOf(path))
        End Function

        Public Shared Function Create(ByVal path As String) As MessageQueue
            Directory.CreateDirectory(FolderOf(path))
            Return New MessageQueue(path)
        End Function

        Public Sub Send(ByVal obj As Object)
            Dim msg As Message = DirectCast(obj, Message)
            Dim n As Integer = Threading.Interlocked.Increment(sent)
            Dim name As String = DateTime.Now.ToString("yyyyMMddHHmmssfff") & "-" & n.ToString("D6") & ".msg"
            Using w As New StreamWriter(IO.Path.Combine(folder, name))
                w.WriteLine(msg.Label)
                msg.Formatter.Write(w, msg.Body)
            End Using
        End Sub
    End Class

    Public Class Message
        Public Property Body As Object
        Public Property Label As String = ""
        Public Property Formatter As ActiveXMessageFormatter = New ActiveXMessageFormatter()
    End Class

    ''' <summary>
    ''' Writes the body as text, so any reader of the queue folder can take the string.
    ''' </summary>
    Public Class ActiveXMessageFormatter
        Public Sub Write(ByVal w As TextWriter, ByVal body As Object)
            w.Write(Convert.ToString(body))
        End Sub
    End Class

End Namespace
