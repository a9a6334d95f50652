' Edits the prices of one cr_table5 record, whose DOCUMENT key is codempresa followed by
' code_string. On load, call_noved reads the row into the numero fields and the text boxes. The
' Leave handler of each price box checks the entry against costo_hoy and stores it in its numero
' field. act_precios asks for confirmation and then saves numero1, numero2, numero4 and TB_10
' through the shared Sql, datConnection and recSet objects. The save reads the numero fields, not
' the price boxes, so a price reaches the database only after its Leave handler has run.
Option Compare Text
Public Class CHANGE_PRICES
    Public code_string As String
    Public numero1 As Double
    Public numero2 As Double
    Public numero4 As Double
    ''' <summary>
    ''' Floor price: an entry equal to or below this value is rejected and reset to 0.
    ''' </summary>
    Public costo_hoy As Double
    Private Sub CLIENTE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = av_427 & code_string
        rLb_4.Text = av_161
        rLb_9.Text = av_162
        rLb_10.Text = av_429
        rLb_14.Text = av_428
        rLb_50.Text = av_340


        ' Loads the record before focus is placed, so TB_4 shows the stored price when the user
        ' starts typing.
        call_noved()
        TB_4.Focus()
    End Sub

    Private Sub PEDIDO_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Moving focus to Button4 first fires Leave on the active price box, so its value is
        ' validated and copied into its numero field before act_precios reads it.
        If e.KeyData = Keys.Alt + Keys.A And Button4.Visible Then
            Button4.Focus()
            act_precios()
        End If
        If e.KeyData = Keys.Escape Then Me.Close()
    End Sub

    Private Sub TB_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_4.KeyPress, TB_10.KeyPress, TB_9.KeyPress, TB_50.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            ' Enter acts as Tab, so pressing Enter also fires the Leave validation; Handled stops
            ' the key being processed further.
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_4_Leave(sender As Object, e As EventArgs) Handles TB_4.Leave
        ' An empty box keeps the previous numero1, so the value loaded or entered earlier is still
        ' what gets saved.
        If TB_4.Text = "" Then Exit Sub
        If IsNumeric(TB_4.Text) Then
            numero1 = TB_4.Text
            ' With costo_hoy 10, typing 10 shows the warning and sets 0.00, while 12.5 is kept and
            ' shown as 12.50.
            If costo_hoy >= numero1 Then
                MessageBox.Show(av_430 & costo_hoy, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                numero1 = 0
                TB_4.Text = FormatNumber(numero1, 2)
            Else
                TB_4.Text = FormatNumber(numero1, 2)
            End If
        Else
            ' Non-numeric text clears the box and zeroes numero1, so 0 is saved unless a new value
            ' is entered.
            MessageBox.Show(av_103)
            TB_4.Text = ""
            numero1 = 0
        End If
    End Sub
    ''' <summary>
    ''' Same checks as TB_4_Leave, storing the result in numero2.
    ''' </summary>
    Private Sub TB_9_Leave(sender As Object, e As EventArgs) Handles TB_9.Leave
        If TB_9.Text = "" Then Exit Sub
        If IsNumeric(TB_9.Text) Then
            numero2 = TB_9.Text

            If costo_hoy >= numero2 Then
                MessageBox.Show(av_430 & costo_hoy, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                numero2 = 0
                TB_9.Text = FormatNumber(numero2, 2)
            Else
                TB_9.Text = FormatNumber(numero2, 2)
            End If
        Else
            MessageBox.Show(av_103)
            TB_9.Text = ""
            numero2 = 0
        End If

    End Sub

    ''' <summary>
    ''' Same checks as TB_4_Leave, storing the result in numero4, which is saved to VALOR4.
    ''' </summary>
    Private Sub TB_50_Leave(sender As Object, e As EventArgs) Handles TB_50.Leave
        If TB_50.Text = "" Then Exit Sub
        If IsNumeric(TB_50.Text) Then
            numero4 = TB_50.Text

            If costo_hoy >= numero4 Then
                MessageBox.Show(av_430 & costo_hoy, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                numero4 = 0
                TB_50.Text = FormatNumber(numero4, 2)
            Else
                TB_50.Text = FormatNumber(numero4, 2)
            End If
        Else
            MessageBox.Show(av_103)
            TB_50.Text = ""
            numero4 = 0
        End If

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        act_precios()

    End Sub
    Private Sub act_precios()

        On Error GoTo MENSAJEERROR
        ' TB_14 is filled from column 1 on load and must not be empty before saving.
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & Me.rLb_14.Text & " " & aviso10, vbCritical)
            TB_14.Focus()
            Exit Sub
        End If
        conexionppal()

        'graba los datos maestros
        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2       'Botones Sí y No  y icono de pregunta y el botón 2 predeterminado
        Título = aviso13     ' Define el título.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        ' The connection is already open, so a No answer falls through to the close below.
        If Respuesta = vbYes Then    ' El usuario eligió Sí.

            'comienza grabar la cabecera del documento en la tabla de pedidos
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = numero1.ToString
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = numero2.ToString
            ' Mid takes the last eight characters of av_40; for a 20-character value it starts at
            ' position 13.
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = usuario
            Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = numero4.ToString

            Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = codempresa & code_string
            Sql.Parameters.Add("@camp40", SqlDbType.VarChar).Value = codempresa
            ' One batch runs the stored procedure first and then the UPDATE on the same record,
            ' sharing @camp40 and @camp17.
            Sql.CommandText = "exec [spProcedimiento21_N] @camp40,'3',@camp17, 'W'" &
                                    " Update cr_table5 Set  VALOR1 = @camp5, VALOR2 = @camp6, OBSERV = @camp4, " &
                                    "[NOW MODIFI] = getdate(), P_VERS_MODIF = @camp15, [USER MODIFIC] = @camp17, VALOR4 = @camp21" &
                                    " WHERE DOCUMENT = @camp30"

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared because Sql is reused by both methods; leftover names would
            ' break the next command.
            Sql.Parameters.Clear()
            recSet.Close()
            mensajefin = aviso19 & code_string
            MsgBox(mensajefin, vbInformation + vbOKOnly, "CysaRio")
            Me.Close()
        End If
        'fin grabar la cabecera del documento en la tabla de pedidos

        datConnection.Close()

        Exit Sub

MENSAJEERROR:
        ' Resets the shared objects so that a later call starts with no parameters and a closed
        ' connection.
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

    Private Sub call_noved()
        On Error GoTo MENSAJEERROR
        conexionppal()
        ' Columns are read by position: 1 to TB_14, 3 to TB_10, 4 to numero1, 5 to numero2 and 23
        ' to numero4.
        Sql.CommandText = "Select * from cr_table5 WHERE DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & code_string
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            ' Only the first matching row is used.
            recSet.Read()
            TB_14.Text = recSet.Item(1)

            TB_10.Text = recSet.Item(3).ToString

            ' A null price leaves both the box and numero1 unchanged.
            If Not IsDBNull(recSet.Item(4)) Then
                numero1 = recSet.Item(4)
                TB_4.Text = FormatNumber(numero1, 2)
            End If

            If Not IsDBNull(recSet.Item(5)) Then
                numero2 = recSet.Item(5)
                TB_9.Text = FormatNumber(numero2, 2)
            End If

            ' Unlike columns 4 and 5, a null in column 23 is shown as 0.00 and numero4 is set to
            ' 0.
            If Not IsDBNull(recSet.Item(23)) Then
                numero4 = recSet.Item(23)
            Else
                numero4 = 0
            End If
            TB_50.Text = FormatNumber(numero4, 2)
        Else
            ' When no row matches, the fields keep their current values, and a save would target a
            ' DOCUMENT that does not exist.
            MsgBox(av_97)
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
MENSAJEERROR:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub


End Class
