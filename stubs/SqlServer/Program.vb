' Stand-in for Microsoft SQL Server for this project: a small TDS server on 127.0.0.1 that hands
' every client session to PostgreSQL.
' Usage: dotnet bin/SqlServer.dll <port> "<Npgsql connection string>"
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Sub Main(args As String())
        Text.Encoding.RegisterProvider(Text.CodePagesEncodingProvider.Instance)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim s As New Session(listener.AcceptTcpClient(), args(1))
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module
