Imports System.IO
Imports System.Text.Json

' The AI assistant (inicio CBTf8): questions to the vendor's REST API (stand-in on
' 127.0.0.1:8091) and the token in the Claude Desktop configuration.
Public Class AiTests
    ' Opens the form with ApiRestCysario pointed at the stand-in (build.sh's port) or elsewhere.
    Private Function Asistente(Optional direccion As String = Nothing) As Form
        CalvaTo.My.MySettings.Default("ApiRest") = If(direccion, "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("CALVATO_API_PORT"), "8091") & "/")
        ' Logs in with asistente_ia, then CBTf8 on inicio opens the assistant form, which is named
        ' AI.
        Entrar("asistente_ia")
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf8"))
        Return Abierto("AI")
    End Function

    ''' <summary>
    ''' Polls the condition every 50 ms for up to 20 seconds and returns quietly on timeout, so the
    ''' assertions that follow are what report a missed reply. A condition that is already true
    ''' returns at once.
    ''' </summary>
    Private Sub Hasta(condicion As Func(Of Boolean))
        Dim fin = DateTime.Now.AddSeconds(20)
        Do Until condicion() OrElse DateTime.Now > fin
            Esperar(50)
        Loop
    End Sub

    <Fact>
    Public Sub AQuestionOfEachKindIsAnsweredWithTheCompanysData()
        EnPrograma(Sub()
                       Dim ai = Asistente()
                       Dim respuesta = Ctl(Of TextBox)(ai, "TB_2")
                       Dim tipos = {"cartera de clientes", "cuentas por pagar", "gastos", "balance", "utilidad", "inventario de productos", "análisis de ventas"}
                       ' Index i of CB_1 must match tipos(i), since the expected reply names the
                       ' kind the combo selected.
                       For i = 0 To 6
                           Ctl(Of ComboBox)(ai, "CB_1").SelectedIndex = i
                           Escribir(Ctl(Of TextBox)(ai, "TB_1"), "¿Cuál es el total " & i & "?")
                           Clic(Ctl(Of Button)(ai, "BTN_1"))
                           ' Any message box also ends the wait, so Assert.Empty reports an error
                           ' at once instead of after the timeout.
                           Hasta(Function() respuesta.Text.Contains("total " & i) OrElse Mensajes.Count > 0)
                           Assert.Empty(Mensajes)
                           ' The reply echoes the question and counts its words: "¿Cuál es el
                           ' total 3?" splits on spaces into five.
                           Assert.Equal("Consulta de " & tipos(i) & " de la empresa CR001 (NIT 900123456, servidor 001): ""¿Cuál es el total " & i & "?"", 5 palabras.", respuesta.Text)
                       Next
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheTokenIsWrittenIntoClaudeDesktopKeepingTheOtherServers()
        ' Under Mono, ConfigService's folders (ApplicationData, LocalApplicationData) follow these.
        Dim carpeta = Path.Combine(Path.GetTempPath(), "calvato-claude-" & Guid.NewGuid().ToString("N"))
        Dim config = Path.Combine(carpeta, "config", "Claude", "claude_desktop_config.json")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        ' A config with another server and an unrelated key, both of which must survive the
        ' token's write.
        File.WriteAllText(config, "{""mcpServers"": {""otro"": {""command"": ""otro.exe""}}, ""tema"": ""oscuro""}")
        ' Previous values are kept so Finally can restore them; setting Nothing removes a variable
        ' that was unset before.
        Dim antes = {Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), Environment.GetEnvironmentVariable("XDG_DATA_HOME")}
        ' Both point inside a folder unique to this run, so no real configuration is read or
        ' changed.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(carpeta, "config"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(carpeta, "data"))
        Try
            EnPrograma(Sub()
                           Dim ai = Asistente()
                           Clic(Ctl(Of Button)(ai, "BTN_2"))
                           Hasta(Function() Mensajes.Count > 0)
                           ' Exactly one message is expected, naming the file under
                           ' XDG_CONFIG_HOME.
                           Assert.Equal({"Token guardado en " & config}, Mensajes)
                       End Sub)
            Using doc = JsonDocument.Parse(File.ReadAllText(config))
                Dim raiz = doc.RootElement
                Assert.Equal("oscuro", raiz.GetProperty("tema").GetString())
                Dim servidores = raiz.GetProperty("mcpServers")
                Assert.Equal("otro.exe", servidores.GetProperty("otro").GetProperty("command").GetString())
                ' The new cysario-server entry carries a 32-character uppercase hexadecimal token.
                Assert.Matches("^[0-9A-F]{32}$", servidores.GetProperty("cysario-server").GetProperty("env").GetProperty("CLIENT_TOKEN").GetString())
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", antes(0))
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", antes(1))
            ' Removes the whole temporary tree, config file included, even when an assertion
            ' failed.
            Directory.Delete(carpeta, True)
        End Try
    End Sub

    <Fact>
    Public Sub WithTheApiUnreachableTheErrorIsShownAndNothingIsAnswered()
        EnPrograma(Sub()
                       Dim ai = Asistente("http://127.0.0.1:9/")
                       ' An unreachable address already yields an error when the form opens,
                       ' before any question is asked.
                       Hasta(Function() Mensajes.Count > 0)
                       Escribir(Ctl(Of TextBox)(ai, "TB_1"), "¿Cuánto vendí?")
                       Clic(Ctl(Of Button)(ai, "BTN_1"))
                       Hasta(Function() Mensajes.Count > 1)
                       ' The question adds exactly one more error, and TB_2 stays empty because no
                       ' answer came.
                       Assert.Equal(2, Mensajes.Count)
                       Assert.All(Mensajes, Sub(m) Assert.StartsWith("error ", m))
                       Assert.Equal("", Ctl(Of TextBox)(ai, "TB_2").Text)
                   End Sub)
    End Sub
End Class
