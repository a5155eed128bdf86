' Stand-in for SQL Server: listens for TDS on 127.0.0.1 and runs every request on PostgreSQL 15.
' Usage: TdsServer <port> <Npgsql connection string without Database>
Imports System.Net
Imports System.Net.Sockets

Module Program
    Friend PgBase As String

    Sub Main(args As String())
        PgBase = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("TDS stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New Session(client)
            Dim t As New Threading.Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module
