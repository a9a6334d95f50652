' Stands in for the shop's outgoing mail server, which PEDIDO.enviar_Mail reaches with SmtpClient
' (Host smtp_mail_1, Port puerto_mail_1, EnableSsl, the sender's credentials). It speaks the part of
' SMTP that client uses: EHLO/HELO, STARTTLS (with the server certificate given), AUTH LOGIN and
' AUTH PLAIN, MAIL FROM, RCPT TO, DATA, RSET, NOOP, QUIT. Mail is taken only after TLS and a login
' with a user and a password. Each message is written as <n>.eml to the mail folder, headed by the
' envelope (X-Envelope-From, X-Envelope-To, X-Auth-User).
' Usage: dotnet Correo.dll --port 2525 --dir .run/correo --cert server.crt --key server.key
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module Program
    ReadOnly Latin1 As Encoding = Encoding.Latin1
    Dim carpeta As String
    Dim certificado As X509Certificate2
    ReadOnly candado As New Object

    Function Main(args As String()) As Integer
        Dim port = 2525, cert = "", key = ""
        carpeta = "correo"
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--dir" : carpeta = args(i + 1)
                Case "--cert" : cert = args(i + 1)
                Case "--key" : key = args(i + 1)
            End Select
        Next
        Directory.CreateDirectory(carpeta)
        certificado = X509Certificate2.CreateFromPemFile(cert, key)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SMTP stand-in listening on 127.0.0.1:" & port & ", mail to " & Path.GetFullPath(carpeta))
        Do
            Dim cliente = listener.AcceptTcpClient()
            Dim hilo As New Thread(Sub() Atender(cliente)) With {.IsBackground = True}
            hilo.Start()
        Loop
    End Function

    Sub Atender(cliente As TcpClient)
        Try
            Using cliente
                Sesion(cliente.GetStream())
            End Using
        Catch ex As Exception
            Console.WriteLine("session error: " & ex.Message)
        End Try
    End Sub

    Sub Sesion(red As Stream)
        Dim flujo As Stream = red
        Dim lector As New StreamReader(flujo, Latin1)
        Dim tls = False, usuario = "", de = ""
        Dim para As New List(Of String)
        Dim responder = Sub(texto As String)
                            Dim b = Latin1.GetBytes(texto & vbCrLf)
                            flujo.Write(b, 0, b.Length)
                            flujo.Flush()
                        End Sub
        responder("220 localhost ESMTP CalvaTo mail stand-in")
        Do
            Dim linea = lector.ReadLine()
            If linea Is Nothing Then Exit Do
            Dim verbo = linea.Split(" "c)(0).ToUpperInvariant()
            Dim resto = If(linea.Length > verbo.Length, linea.Substring(verbo.Length + 1).Trim(), "")
            Select Case verbo
                Case "EHLO"
                    responder("250-localhost")
                    If tls Then responder("250-AUTH LOGIN PLAIN") Else responder("250-STARTTLS")
                    responder("250 8BITMIME")
                Case "HELO"
                    responder("250 localhost")
                Case "STARTTLS"
                    If tls Then responder("503 TLS already active") : Continue Do
                    responder("220 Ready to start TLS")
                    Dim ssl As New SslStream(red, False)
                    ssl.AuthenticateAsServer(certificado, False, False)
                    flujo = ssl
                    lector = New StreamReader(flujo, Latin1)
                    tls = True : usuario = "" : de = "" : para.Clear()
                Case "AUTH"
                    If Not tls Then responder("530 Must issue a STARTTLS command first") : Continue Do
                    Dim partes = resto.Split(" "c)
                    Dim clave = ""
                    If partes(0).ToUpperInvariant() = "LOGIN" Then
                        responder("334 " & Convert.ToBase64String(Latin1.GetBytes("Username:")))
                        usuario = Decodificar(lector.ReadLine())
                        responder("334 " & Convert.ToBase64String(Latin1.GetBytes("Password:")))
                        clave = Decodificar(lector.ReadLine())
                    ElseIf partes(0).ToUpperInvariant() = "PLAIN" Then
                        Dim dato = If(partes.Length > 1, partes(1), "")
                        If dato = "" Then responder("334 ") : dato = lector.ReadLine()
                        Dim campos = Decodificar(dato).Split(ChrW(0))
                        If campos.Length = 3 Then usuario = campos(1) : clave = campos(2)
                    Else
                        responder("504 Unrecognized authentication type") : Continue Do
                    End If
                    ' Any non-empty user and password is accepted here and nothing is checked
                    ' against an account, unlike a real mail server, which refuses credentials it
                    ' does not know.
                    If usuario = "" Or clave = "" Then
                        usuario = ""
                        responder("535 Authentication credentials invalid")
                    Else
                        responder("235 Authentication successful")
                    End If
                Case "MAIL"
                    If Not tls Then
                        responder("530 Must issue a STARTTLS command first")
                    ElseIf usuario = "" Then
                        responder("530 Authentication required")
                    Else
                        de = Direccion(resto) : para.Clear()
                        responder("250 OK")
                    End If
                Case "RCPT"
                    If de = "" Then responder("503 Need MAIL command") : Continue Do
                    para.Add(Direccion(resto))
                    responder("250 OK")
                Case "DATA"
                    If para.Count = 0 Then responder("503 Need RCPT command") : Continue Do
                    responder("354 End data with <CR><LF>.<CR><LF>")
                    Dim texto As New StringBuilder()
                    texto.Append("X-Envelope-From: " & de & vbCrLf)
                    texto.Append("X-Envelope-To: " & String.Join(", ", para) & vbCrLf)
                    texto.Append("X-Auth-User: " & usuario & vbCrLf)
                    Do
                        Dim l = lector.ReadLine()
                        If l Is Nothing Then Exit Sub
                        If l = "." Then Exit Do
                        If l.StartsWith("..") Then l = l.Substring(1)
                        texto.Append(l & vbCrLf)
                    Loop
                    Dim archivo = Guardar(texto.ToString())
                    Console.WriteLine("message from " & de & " to " & String.Join(", ", para) & ": " & archivo)
                    de = "" : para.Clear()
                    responder("250 OK queued as " & Path.GetFileNameWithoutExtension(archivo))
                Case "RSET"
                    de = "" : para.Clear()
                    responder("250 OK")
                Case "NOOP"
                    responder("250 OK")
                Case "QUIT"
                    responder("221 Bye")
                    Exit Do
                Case Else
                    responder("502 Command not implemented")
            End Select
        Loop
    End Sub

    Function Decodificar(b64 As String) As String
        Try
            Return Encoding.UTF8.GetString(Convert.FromBase64String(If(b64, "").Trim()))
        Catch ex As FormatException
            Return ""
        End Try
    End Function

    ' "FROM:<a@b.c> SIZE=10" -> "a@b.c"
    Function Direccion(resto As String) As String
        Dim i = resto.IndexOf("<"c), j = resto.IndexOf(">"c)
        If i >= 0 And j > i Then Return resto.Substring(i + 1, j - i - 1)
        Return resto.Substring(resto.IndexOf(":"c) + 1).Trim()
    End Function

    Function Guardar(texto As String) As String
        SyncLock candado
            Dim n = Directory.GetFiles(carpeta, "*.eml").Length + 1
            Dim archivo = Path.Combine(carpeta, n & ".eml")
            File.WriteAllText(archivo, texto, Latin1)
            Return archivo
        End SyncLock
    End Function
End Module
