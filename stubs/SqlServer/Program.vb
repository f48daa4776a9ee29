' Stand-in for SQL Server. Listens on 127.0.0.1 at the port its first argument gives and speaks
' enough TDS 7.4 for System.Data.SqlClient with Encrypt=False: pre-login without encryption, any
' login, RPC calls of stored procedures (run as the PostgreSQL function of the same name, with the
' parameter values in order) and SqlBulkCopy (its metadata batch, insert bulk and the BULKLOAD
' rows). All storage is PostgreSQL's, reached with the connection string of the second argument.
' Usage: SqlServer PORT "Host=...;Port=...;Username=...;Database=..."
Imports System.Net
Imports System.Net.Sockets

Module Program
    Friend PgConnString As String

    Sub Main(ByVal args As String())
        PgConnString = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Task.Run(Sub() Call New TdsSession(client).Run())
        Loop
    End Sub
End Module
