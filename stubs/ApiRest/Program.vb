' Stands in for the vendor's REST API under /Api/Clientes/, which ApiRestCysario (the AI
' assistant) calls: the token request SR0207 and the seven question routes EnviarAOpenAI_*.
' The token is derived from the company's tax id, key and code; the routes that carry it (camp5)
' check it. Each answer is made from the request: the kind of question, the company and the
' question asked. Replies come in the shapes ApiRestCysario.LimpiarRespuesta reads: an object
' with token/result/value/Result, a JSON string, or plain text. A refused request gets 400/401/404.
' Usage: dotnet ApiRest.dll --port 8091
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json

Module Program
    ' Route: the kind named in the answer, whether camp5 carries the token, the reply shape.
    ReadOnly Rutas As New Dictionary(Of String, (Tipo As String, ConToken As Boolean, Forma As String))(StringComparer.OrdinalIgnoreCase) From {
        {"EnviarAOpenAI_cartera_cliente", ("cartera de clientes", False, "result")},
        {"EnviarAOpenAI_cuentas_x_pagar", ("cuentas por pagar", False, "cadena")},
        {"EnviarAOpenAI_gastos", ("gastos", True, "value")},
        {"EnviarAOpenAI_Balance", ("balance", True, "Result")},
        {"EnviarAOpenAI_Utilidad", ("utilidad", True, "texto")},
        {"EnviarAOpenAI_consulta_inv", ("inventario de productos", False, "cadena")},
        {"EnviarAOpenAI_ventas", ("análisis de ventas", True, "result")}}

    Function Main(args As String()) As Integer
        Dim port = 8091
        For i = 0 To args.Length - 2
            If args(i) = "--port" Then port = CInt(args(i + 1))
        Next
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("REST API stand-in listening on http://127.0.0.1:" & port & "/")
        Do
            Dim ctx = listener.GetContext()
            Try
                Atender(ctx)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
            End Try
        Loop
    End Function

    Function Token(nit As String, clave As String, empresa As String) As String
        Dim hash = SHA256.HashData(Encoding.UTF8.GetBytes(nit & "|" & clave & "|" & empresa))
        Return Convert.ToHexString(hash).Substring(0, 32)
    End Function

    Sub Atender(ctx As HttpListenerContext)
        Dim ruta = ctx.Request.Url.AbsolutePath.TrimEnd("/"c)
        Dim cuerpo = New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
        Console.WriteLine(ctx.Request.HttpMethod & " " & ruta & " " & cuerpo)
        If ctx.Request.HttpMethod <> "POST" OrElse Not ruta.StartsWith("/Api/Clientes/", StringComparison.OrdinalIgnoreCase) Then
            Responder(ctx, 404, "Ruta no encontrada: " & ruta, "texto")
            Exit Sub
        End If
        Dim nombre = ruta.Substring("/Api/Clientes/".Length)
        Dim campos As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Try
            Using doc = JsonDocument.Parse(cuerpo)
                For Each p In doc.RootElement.EnumerateObject()
                    campos(p.Name) = If(p.Value.ValueKind = JsonValueKind.String, p.Value.GetString(), "")
                Next
            End Using
        Catch ex As JsonException
            Responder(ctx, 400, "Solicitud no válida: " & ex.Message, "texto")
            Exit Sub
        End Try
        Dim campo = Function(n As String) If(campos.ContainsKey(n), If(campos(n), "").Trim(), "")
        If campo("camp1") = "" OrElse campo("camp2") = "" Then
            Responder(ctx, 401, "Cliente no autorizado: faltan el NIT o la clave.", "texto")
        ElseIf nombre.Equals("SR0207", StringComparison.OrdinalIgnoreCase) Then
            Responder(ctx, 200, Token(campo("camp1"), campo("camp2"), campo("camp3")), "token")
        ElseIf Not Rutas.ContainsKey(nombre) Then
            Responder(ctx, 404, "Ruta no encontrada: " & ruta, "texto")
        ElseIf Rutas(nombre).ConToken AndAlso campo("camp5") <> Token(campo("camp1"), campo("camp2"), campo("camp4")) Then
            Responder(ctx, 401, "Token no válido para la empresa " & campo("camp4") & ".", "texto")
        ElseIf campo("campS") = "" Then
            Responder(ctx, 400, "La consulta está vacía.", "texto")
        Else
            Dim r = Rutas(nombre)
            Dim palabras = campo("campS").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Length
            Responder(ctx, 200, "Consulta de " & r.Tipo & " de la empresa " & campo("camp4") & " (NIT " & campo("camp1") & ", servidor " & campo("camp3") & "): """ & campo("campS") & """, " & palabras & " palabras.", r.Forma)
        End If
    End Sub

    ''' <summary>Writes the reply in the given shape: token/result/value/Result object, "cadena" (a JSON string) or "texto".</summary>
    Sub Responder(ctx As HttpListenerContext, estado As Integer, texto As String, forma As String)
        Dim salida As String
        Select Case forma
            Case "texto" : salida = texto
            Case "cadena" : salida = JsonSerializer.Serialize(texto)
            Case Else : salida = JsonSerializer.Serialize(New Dictionary(Of String, String) From {{forma, texto}})
        End Select
        Dim datos = Encoding.UTF8.GetBytes(salida)
        ctx.Response.StatusCode = estado
        ctx.Response.ContentType = If(forma = "texto", "text/plain; charset=utf-8", "application/json; charset=utf-8")
        ctx.Response.ContentLength64 = datos.Length
        ctx.Response.OutputStream.Write(datos, 0, datos.Length)
        ctx.Response.Close()
    End Sub
End Module
