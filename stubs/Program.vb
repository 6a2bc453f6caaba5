' SQL Server stand-in (not SQL Server): speaks enough of TDS 7.4 for SqlClient and hands every statement to
' PostgreSQL through Npgsql. PostgreSQL does the real work: logins are its roles, databases its databases,
' a database user is the schema of the same name.
'   serve <port> <postgresql port>                                     listens on 127.0.0.1
'   load <postgresql port> <database> <login> <password> <file>        runs a T-SQL file through the translation
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Npgsql

Module Program
    Public PostgresPort As String

    Function Main(args As String()) As Integer
        If args(0) = "load" Then
            PostgresPort = args(1)
            Using connection As New NpgsqlConnection(Session.ConnectionString(args(3), args(4), args(2)))
                connection.Open()
                For Each statement In Translate(File.ReadAllText(args(5)), New Dictionary(Of String, String))
                    Using command As New NpgsqlCommand(statement, connection)
                        command.ExecuteNonQuery()
                    End Using
                Next
            End Using
            Return 0
        End If
        PostgresPort = args(2)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(1)))
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & args(1))
        Do
            Dim client = listener.AcceptTcpClient()
            Dim worker As New Thread(AddressOf New Session(client).Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Function
End Module
