Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json


''' <summary>
''' Every endpoint method follows the same path: fill a request model, serialize it to JSON, POST it
''' to My.Settings.ApiRest plus a fixed path on the one shared client, throw if the status is not a
''' success, and pass the body through LimpiarRespuesta.
''' </summary>
Public Class ApiRestCysario
    ' Cliente HTTP estático (reutilizable)
    Private Shared ReadOnly client As New HttpClient()

    ' Constantes de la API (rutas bajo la dirección del ajuste ApiRest)
    Private Const URL_SR0207 As String = "Api/Clientes/SR0207"
    ''' <summary>
    ''' Each path is joined to My.Settings.ApiRest by plain string concatenation with no separator
    ''' added, so the setting must end with "/" or the host and path run together.
    ''' </summary>
    Private Const URL_EnviarAOpenAI_cartera_cliente As String = "Api/Clientes/EnviarAOpenAI_cartera_cliente"
    Private Const URL_EnviarAOpenAI_cuentas_x_pagar As String = "Api/Clientes/EnviarAOpenAI_cuentas_x_pagar"
    Private Const URL_EnviarAOpenAI_gastos As String = "Api/Clientes/EnviarAOpenAI_gastos"
    Private Const URL_EnviarAOpenAI_balance As String = "Api/Clientes/EnviarAOpenAI_Balance"
    Private Const URL_EnviarAOpenAI_utilidad As String = "Api/Clientes/EnviarAOpenAI_Utilidad"
    Private Const URL_EnviarAOpenAI_consulta_inv As String = "Api/Clientes/EnviarAOpenAI_consulta_inv"
    ''' <summary>
    ''' Despite its name, this path is the sales endpoint, and analisis_ventas is its only user.
    ''' </summary>
    Private Const URL_EnviarAOpenAI2 As String = "Api/Clientes/EnviarAOpenAI_ventas"
    ' Constructor estático para configurar SSL y headers
    Shared Sub New()
        ' FORZAR PROTOCOLO TLS 1.2 (Crucial para .NET 4.8 moderno)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        ' The shared constructor runs once, before the first use of the class, so the Accept
        ' header is in place before any request; the client's default headers are shared by every
        ' concurrent call afterwards.
        client.DefaultRequestHeaders.Accept.Clear()
        client.DefaultRequestHeaders.Accept.Add(New Headers.MediaTypeWithQualityHeaderValue("application/json"))
    End Sub
    ' Método auxiliar para limpiar posibles prefijos/sufijos JSON no deseados
    Private Shared Function LimpiarRespuesta(raw As String) As String
        ' Trim lets a body wrapped in whitespace or newlines still match the leading and trailing
        ' character checks below.
        raw = raw.Trim()

        ' The bare Catch covers every failure in both cases, so a malformed body or a non-string
        ' property value falls through and the trimmed raw text is returned.
        Try
            ' Caso 1: respuesta viene encapsulada como string JSON, ej: "\"{...}\""
            If raw.StartsWith("""") AndAlso raw.EndsWith("""") Then
                ' A JSON string literal is unwrapped once, so "abc\"def" becomes abc"def; the
                ' unwrapped text is returned as is and never checked for the wrapper keys below.
                Return JsonSerializer.Deserialize(Of String)(raw)
            End If

            ' Caso 2: respuesta es un objeto JSON con campos, ej: {"result":"{...}"}
            If raw.StartsWith("{") Then
                Using doc As JsonDocument = JsonDocument.Parse(raw)
                    Dim root = doc.RootElement
                    ' The keys are tried in this order and the first one present wins;
                    ' TryGetProperty matches case-sensitively, which is why both casings are
                    ' listed.
                    For Each key In {"result", "token", "value", "Result", "Token"}
                        Dim element As JsonElement = Nothing
                        If root.TryGetProperty(key, element) Then
                            ' For {"Result":"ok"} the first three keys miss and "ok" is returned;
                            ' for {"result":5} GetString throws, and the catch returns the whole
                            ' raw text; a JSON null value returns Nothing.
                            Return element.GetString()
                        End If
                    Next
                End Using
            End If
        Catch
            ' Ignorar errores de parseo ya que seguramente el backend devolvió texto plano.
        End Try

        ' Caso 3: Respuesta en texto plano ({...})
        Return raw
    End Function
    ' Modelos de datos para los requests (según ejemplos proporcionados)
    Public Class SR0207Request
        ''' <summary>
        ''' System.Text.Json writes the property names as they are, so the JSON keys are camp1,
        ''' camp2, camp3 and campS; ObtenerTokenAsync is the only builder of this model.
        ''' </summary>
        Public Property camp1 As String  ' Ruc del cliente
        Public Property camp2 As String  ' Clave del cliente
        Public Property camp3 As String  ' Código de la empresa
        Public Property campS As String  ' Consulta
    End Class

    ''' <summary>
    ''' OpenAI_consulta_inv, OpenAI_cuentas_x_pagar and OpenAI_cartera_cliente all send this
    ''' five-field shape.
    ''' </summary>
    Public Class OpenAI_cartera_clienteRequest
        Public Property camp1 As String  ' Ruc del cliente
        Public Property camp2 As String  ' Clave del cliente
        Public Property camp3 As String  ' Puente de acceso
        Public Property camp4 As String  ' Id de la empresa
        Public Property campS As String  ' Consulta
    End Class

    ''' <summary>
    ''' OpenAI_utilidad, OpenAI_balance, OpenAI_gastos and analisis_ventas all send this six-field
    ''' shape, even though it is named for gastos alone.
    ''' </summary>
    Public Class OpenAI_gastosRequest
        Public Property camp1 As String  ' Ruc del cliente
        Public Property camp2 As String  ' Clave del cliente
        Public Property camp3 As String  ' Puente de acceso
        Public Property camp4 As String  ' Id de la empresa
        Public Property camp5 As String  ' token de autenticacion
        Public Property campS As String  ' Consulta
    End Class

    '********************************************
    '*ESTE PARA UTILIDAD**************************
    '********************
    Public Shared Async Function OpenAI_utilidad(camp1 As String, camp2 As String, camp3 As String, camp4 As String, camp5 As String, campS As String) As Task(Of String)
        ' Arguments are copied into the model unchanged; an argument passed as Nothing is still
        ' sent, as a JSON null, because the default serializer options write null properties.
        Dim requestObj As New OpenAI_gastosRequest With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .camp4 = camp4,
        .camp5 = camp5,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        ' Network or timeout failures surface from PostAsync as exceptions of their own, not as
        ' the server-error exception thrown below.
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_EnviarAOpenAI_utilidad, content)
        ' The body is read before the status check so that a failed call still puts the server's
        ' text into the exception message.
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            ' A plain Exception carries both the status and the body, for example "Error del
            ' servidor (InternalServerError): ..."; callers that need the numeric code must parse
            ' it from the message.
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        ' Only successful bodies are cleaned, so the caller receives the bare result text rather
        ' than a JSON wrapper.
        Return LimpiarRespuesta(responseString)
    End Function

    '********************************************
    '*ESTE PARA BALANCE**************************
    '********************
    Public Shared Async Function OpenAI_balance(camp1 As String, camp2 As String, camp3 As String, camp4 As String, camp5 As String, campS As String) As Task(Of String)
        ' Same flow and six-field model as OpenAI_utilidad; only the target path differs.
        Dim requestObj As New OpenAI_gastosRequest With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .camp4 = camp4,
        .camp5 = camp5,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_EnviarAOpenAI_balance, content)
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        ' The balance result goes through the same unwrapping, so an object with none of the known
        ' keys comes back as raw JSON text.
        Return LimpiarRespuesta(responseString)
    End Function


    '********************************************
    '*ESTE PARA GASTOS**************************
    '********************
    Public Shared Async Function OpenAI_gastos(camp1 As String, camp2 As String, camp3 As String, camp4 As String, camp5 As String, campS As String) As Task(Of String)
        ' Same flow and six-field model as OpenAI_utilidad, posted to the gastos path.
        Dim requestObj As New OpenAI_gastosRequest With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .camp4 = camp4,
        .camp5 = camp5,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_EnviarAOpenAI_gastos, content)
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        Return LimpiarRespuesta(responseString)
    End Function
    '********************************************
    '*ESTE PARA ANALISIS VENTAS**************************
    '********************
    Public Shared Async Function analisis_ventas(camp1 As String, camp2 As String, camp3 As String, camp4 As String, camp5 As String, campS As String) As Task(Of String)
        ' The sales analysis uses the six-field gastos model and the path held in
        ' URL_EnviarAOpenAI2.
        Dim requestObj As New OpenAI_gastosRequest With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .camp4 = camp4,
        .camp5 = camp5,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_EnviarAOpenAI2, content)
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        Return LimpiarRespuesta(responseString)
    End Function
    '********************************************
    '*ESTE PARA INVENTARIO PRODUCTOS**************************
    '********************
    Public Shared Async Function OpenAI_consulta_inv(camp1 As String, camp2 As String, camp3 As String, camp4 As String, campS As String) As Task(Of String)
        ' Inventory queries take no camp5, so the five-field model is used and its JSON has no
        ' camp5 key at all, rather than a null one.
        Dim requestObj As New OpenAI_cartera_clienteRequest With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .camp4 = camp4,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        ' The status check and cleaning that follow are the same as in every other endpoint
        ' method.
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_EnviarAOpenAI_consulta_inv, content)
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        Return LimpiarRespuesta(responseString)
    End Function
    '********************************************
    '*ESTE PARA CUENTAS X PAGAR**************************
    '********************
    Public Shared Async Function OpenAI_cuentas_x_pagar(camp1 As String, camp2 As String, camp3 As String, camp4 As String, campS As String) As Task(Of String)
        ' Accounts payable uses the same five-field model and flow as OpenAI_consulta_inv, with a
        ' different path.
        Dim requestObj As New OpenAI_cartera_clienteRequest With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .camp4 = camp4,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_EnviarAOpenAI_cuentas_x_pagar, content)
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        Return LimpiarRespuesta(responseString)
    End Function
    '********************************************
    '*ESTE PARA CUENTAS X COBRAR**************************
    Public Shared Async Function OpenAI_cartera_cliente(camp1 As String, camp2 As String, camp3 As String, camp4 As String, campS As String) As Task(Of String)
        ' Accounts receivable is the third user of the five-field model, posted to the
        ' cartera_cliente path.
        Dim requestObj As New OpenAI_cartera_clienteRequest With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .camp4 = camp4,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_EnviarAOpenAI_cartera_cliente, content)
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        Return LimpiarRespuesta(responseString)
    End Function
    ' Método asíncrono para obtener el token de autenticación
    Public Shared Async Function ObtenerTokenAsync(camp1 As String, camp2 As String, camp3 As String, campS As String) As Task(Of String)
        ' The four-field SR0207Request goes to the SR0207 path, so the JSON has no camp4 or camp5
        ' keys.
        Dim requestObj As New SR0207Request With {
        .camp1 = camp1,
        .camp2 = camp2,
        .camp3 = camp3,
        .campS = campS
    }
        Dim jsonRequest As String = JsonSerializer.Serialize(requestObj)
        Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")
        ' A failed login or lookup surfaces here only through the HTTP status; a success status
        ' with an error text in the body is returned as if it were the token.
        Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.ApiRest & URL_SR0207, content)
        Dim responseString As String = Await response.Content.ReadAsStringAsync()
        If Not response.IsSuccessStatusCode Then
            Throw New Exception($"Error del servidor ({response.StatusCode}): {responseString}")
        End If
        ' A body such as {"token":"abc"} yields abc, and a quoted string is unwrapped; the result
        ' is not kept by this class, so any later use of it is up to the caller.
        Return LimpiarRespuesta(responseString)
    End Function
End Class
