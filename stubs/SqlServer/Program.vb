' Stands in for Microsoft SQL Server, which can't be had here: a TDS server on 127.0.0.1:1433 for the
' program's System.Data.SqlClient (SQLDataHelper, provider "SqlServer"). It hands every statement and procedure
' call on to MariaDB through MySqlConnector, as the login's user, in the login's database.
' Arguments (both optional): the port to listen on, and the MySqlConnector server part, e.g. "Server=127.0.0.1;Port=3306".
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public MariaDb As String = "Server=127.0.0.1;Port=3306"

    Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 1433)
        If args.Length > 1 Then MariaDb = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port & ", handing on to " & MariaDb)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module
