' Stands in for a SQL Server instance: the program's SqlClient connects to 127.0.0.1,<port> and gets
' catalogs that live as SQLite files in the data folder.
' Usage: dotnet SqlServer.dll --port 14330 --data <folder> --scripts <repo>/db
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Function Main(args As String()) As Integer
        Dim port = 14330
        Dim data = "sqldata"
        Dim scripts As String = Nothing
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : data = args(i + 1)
                Case "--scripts" : scripts = args(i + 1)
            End Select
        Next
        Dim store As New CatalogStore(data, scripts)
        store.Template("master")
        store.Template("company")
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port & ", data in " & store.DataDir)
        Do
            Dim c = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Call New TdsSession(c, store).Run()) With {.IsBackground = True}
            t.Start()
        Loop
    End Function
End Module
