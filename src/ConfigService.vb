Imports System.IO
Imports System.Text.Json
Imports System.Text.Json.Nodes

Public Class ConfigService

    Public Shared Function ObtenerRutaConfigClaude() As String
        ' Claude Desktop usa una carpeta diferente en el UserData (Version Microsoft Store)
        Dim rootLocal = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim packagesPath = Path.Combine(rootLocal, "Packages")
        
        If Directory.Exists(packagesPath) Then
            ' Busco la carpeta que inicie con Claude_
            Dim claudeDirs = Directory.GetDirectories(packagesPath, "Claude_*")
            If claudeDirs.Length > 0 Then
                ' When several Claude_ folders exist, only the first one returned is used.
                Return Path.Combine(Path.Combine(claudeDirs(0), "LocalCache", "Roaming", "Claude"), "claude_desktop_config.json")
            End If
        End If
        
        ' Versión clásica fallback
        Dim rootRoaming = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Return Path.Combine(Path.Combine(rootRoaming, "Claude"), "claude_desktop_config.json")
    End Function

    Public Shared Sub GuardarTokenClaudeConfig(token As String)
        Dim rutaConfig = ObtenerRutaConfigClaude()
        Dim carpeta = Path.GetDirectoryName(rutaConfig)
        
        ' WriteAllText needs the folder to exist already.
        If Not Directory.Exists(carpeta) Then
            Directory.CreateDirectory(carpeta)
        End If

        Dim configJson As JsonObject
        
        If File.Exists(rutaConfig) Then
            Dim contentText = File.ReadAllText(rutaConfig)
            Try
                ' A file that fails to parse, or whose root is not an object, stops the save,
                ' so its earlier contents are left as they are. An empty file starts anew.
                configJson = DirectCast(JsonNode.Parse(contentText), JsonObject)
            Catch When String.IsNullOrWhiteSpace(contentText)
                configJson = New JsonObject()
            End Try
        Else
            configJson = New JsonObject()
        End If

        ' Also true when the key is present with a null value.
        If configJson("mcpServers") Is Nothing Then
            configJson("mcpServers") = New JsonObject()
        End If

        Dim servers = DirectCast(configJson("mcpServers"), JsonObject)
        
        ' Agrego el server típico (sin borrar lo que haya)
        Dim cysaRioEntry = New JsonObject From {
            {"command", "C:\MCP\CysaRio\CysaRioMcpServer.exe"},
            {"env", New JsonObject From {
                {"CLIENT_TOKEN", token}
            }}
        }
        
        ' Overwrites only this key: an earlier cysario-server entry is replaced and the other
        ' servers stay as read.
        servers("cysario-server") = cysaRioEntry
        
        Dim options As New JsonSerializerOptions With {.WriteIndented = True}
        Dim outText = configJson.ToJsonString(options)
        
        File.WriteAllText(rutaConfig, outText)
    End Sub

End Class
