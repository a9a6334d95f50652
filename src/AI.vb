Imports System.Data.SqlClient

''' <summary>
''' The AI assistant (inicio CBTf8). With the company's tax id and key it gets the client's token
''' from the vendor's REST API (ApiRestCysario), sends the question typed in TB_1, of the kind
''' chosen in CB_1, through the matching function and shows the answer in TB_2. BTN_2 writes the
''' token into the Claude Desktop configuration (ConfigService).
''' </summary>
Public Class AI
    ' The company's tax id and key with the vendor's service (cr_table1.NIT, CLAVE_IA).
    Dim nit As String = ""
    Dim clave As String = ""
    Dim token As String = ""

    Private Async Sub AI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = av_467
        Lb_1.Text = av_467 & "  " & empresa
        ToolTip1.SetToolTip(BTN_2, "Guarda el token de la empresa en la configuración de Claude Desktop")
        CB_1.SelectedIndex = 0
        Try
            conexionppal()
            Sql.CommandText = "Select NIT, CLAVE_IA from cr_table1 WHERE COMPANY = @company"
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.Read() Then
                nit = recSet(0) & ""
                clave = recSet(1) & ""
            End If
            recSet.Close()
            datConnection.Close()
        Catch ex As Exception
            Sql.Parameters.Clear()
            If datConnection.State = ConnectionState.Open Then datConnection.Close()
            MsgBox("error " & ex.Message, MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End Try
        Await obtener_token()
    End Sub

    ''' <summary>Gets the token once; a failure is shown, and the next use asks again.</summary>
    Private Async Function obtener_token() As Task(Of Boolean)
        If token = "" Then
            Try
                token = Await ApiRestCysario.ObtenerTokenAsync(nit, clave, codempresa, "TOKEN")
            Catch ex As Exception
                MsgBox("error " & ex.Message, MsgBoxStyle.Critical, "CalvaTo")
            End Try
        End If
        Return token <> ""
    End Function

    ''' <summary>Sends the question: camp3 is the server code (Swb), camp4 the company.</summary>
    Private Async Sub BTN_1_Click(sender As Object, e As EventArgs) Handles BTN_1.Click
        Dim consulta As String = Trim(TB_1.Text)
        If consulta = "" Then
            MsgBox("Digite la consulta.", MsgBoxStyle.Exclamation, "CalvaTo")
            TB_1.Focus()
            Exit Sub
        End If
        If Not Await obtener_token() Then Exit Sub
        BTN_1.Enabled = False
        TB_2.Text = ""
        Try
            Select Case CB_1.SelectedIndex
                Case 0 : TB_2.Text = Await ApiRestCysario.OpenAI_cartera_cliente(nit, clave, Swb, codempresa, consulta)
                Case 1 : TB_2.Text = Await ApiRestCysario.OpenAI_cuentas_x_pagar(nit, clave, Swb, codempresa, consulta)
                Case 2 : TB_2.Text = Await ApiRestCysario.OpenAI_gastos(nit, clave, Swb, codempresa, token, consulta)
                Case 3 : TB_2.Text = Await ApiRestCysario.OpenAI_balance(nit, clave, Swb, codempresa, token, consulta)
                Case 4 : TB_2.Text = Await ApiRestCysario.OpenAI_utilidad(nit, clave, Swb, codempresa, token, consulta)
                Case 5 : TB_2.Text = Await ApiRestCysario.OpenAI_consulta_inv(nit, clave, Swb, codempresa, consulta)
                Case 6 : TB_2.Text = Await ApiRestCysario.analisis_ventas(nit, clave, Swb, codempresa, token, consulta)
            End Select
        Catch ex As Exception
            MsgBox("error " & ex.Message, MsgBoxStyle.Critical, "CalvaTo")
        End Try
        BTN_1.Enabled = True
    End Sub

    Private Async Sub BTN_2_Click(sender As Object, e As EventArgs) Handles BTN_2.Click
        If Not Await obtener_token() Then Exit Sub
        Try
            ConfigService.GuardarTokenClaudeConfig(token)
            MsgBox("Token guardado en " & ConfigService.ObtenerRutaConfigClaude(), MsgBoxStyle.Information, "CalvaTo")
        Catch ex As Exception
            MsgBox("error " & ex.Message, MsgBoxStyle.Critical, "CalvaTo")
        End Try
    End Sub

    Private Sub AI_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = (Keys.Q Or Keys.Alt) Then Me.Close()
        If e.KeyData = (Keys.A Or Keys.Alt) Then BTN_1.PerformClick()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        WindowState = FormWindowState.Minimized
    End Sub
End Class
