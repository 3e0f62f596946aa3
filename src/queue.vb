' Posts a labelled text message to the local private queue "sms". The queue is created on first
' use, and the function returns 0 whenever Send does not throw.
Imports System
Imports System.IO
Imports System.IO.Compression
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Web.Mail
Imports System.Messaging

Public Class queue
    Public Shared Function sendq(ByRef msglbl as string, ByRef msg as string) as integer
        Dim qsms As messagequeue
        Dim q  As string = ".\Private$\sms"

        If Not MessageQueue.Exists(q) Then MessageQueue.Create(q)
        qsms = New MessageQueue(q)
        Dim mess As New Message()
        mess.Body = msg
        mess.Label = msglbl
        ' The receiving side must read the body with an ActiveX-compatible formatter.
        mess.Formatter = New ActiveXMessageFormatter()
        qsms.Send(mess)
        Return 0
    End Function
End Class
