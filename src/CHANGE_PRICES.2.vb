' Edits the prices of one cr_table5 row, keyed by codempresa plus code_string. On load, call_noved
' reads the row into the text boxes and into numero1, numero2 and numero4. Each Leave handler
' checks its box against costo_hoy and updates the matching field. act_precios, run from Button4
' or Alt+A, asks for confirmation and then writes those fields back. Both database methods use the
' shared Sql command, recSet reader and datConnection opened by conexionppal, and close them on
' success and on error.
Option Compare Text
Imports System.Data.SqlClient

Public Class CHANGE_PRICES


    ''' <summary>
    ''' Must be set before the form loads, because it forms the DOCUMENT key and the window title.
    ''' </summary>
    Public code_string As String
    ''' <summary>
    ''' The numero fields, not the box texts, are what act_precios saves as VALOR1, VALOR2 and
    ''' VALOR4.
    ''' </summary>
    Public numero1 As Double
    Public numero2 As Double
    Public numero4 As Double
    ''' <summary>
    ''' Prices must be strictly greater than this value. It is 0 unless assigned before the boxes
    ''' are left.
    ''' </summary>
    Public costo_hoy As Double

    Private Sub CLIENTE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = av_427 & code_string
        rLb_4.Text = av_161
        rLb_9.Text = av_162
        rLb_10.Text = av_429
        rLb_14.Text = av_428
        rLb_50.Text = av_340
        call_noved()
        TB_4.Focus()
    End Sub

    Private Sub PEDIDO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Moving focus to Button4 fires the Leave handler of the box being edited, so its numero
        ' value is current before saving.
        If e.KeyData = (Keys.Alt Or Keys.A) And Button4.Visible = True Then
            Button4.Focus()
            act_precios()
        ElseIf e.KeyData = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub TB_4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_50.KeyPress, TB_9.KeyPress, TB_4.KeyPress, TB_10.KeyPress
        ' Enter acts as Tab. Setting Handled keeps the key itself from reaching the box.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_4.Leave
        ' An empty box is skipped, so the field keeps its previous value. With costo_hoy 10,
        ' typing 10 or 8 shows a warning and saves 0.00, while typing 12.5 shows 12.50.
        If TB_4.Text <> "" Then
            If IsNumeric(TB_4.Text) Then
                numero1 = TB_4.Text
                If costo_hoy >= numero1 Then
                    MessageBox.Show(av_430 & costo_hoy, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    numero1 = 0
                    TB_4.Text = FormatNumber(numero1, 2)
                Else
                    TB_4.Text = FormatNumber(numero1, 2)
                End If
            Else
                MessageBox.Show(av_103)
                TB_4.Text = ""
                numero1 = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as TB_4_Leave, applied to numero2.
    ''' </summary>
    Private Sub TB_9_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_9.Leave
        If TB_9.Text <> "" Then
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
        End If
    End Sub

    ''' <summary>
    ''' Same rules as TB_4_Leave, applied to numero4.
    ''' </summary>
    Private Sub TB_50_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_50.Leave
        If TB_50.Text <> "" Then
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
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        act_precios()
    End Sub

    Private Sub act_precios()
        On Error GoTo errores

        ' TB_14 is filled from column 1 on load, so it is empty only when no row was found.
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical, Nothing)
            TB_14.Focus()
            Exit Sub
        End If

        conexionppal()

        Mensaje = aviso14
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        ' Answering No skips the write and just closes the connection.
        If Respuesta = MsgBoxResult.Yes Then
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
            ' Amounts are sent as text produced by Double.ToString.
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = numero1.ToString
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = numero2.ToString
            ' Mid starting at Len-7 takes the last eight characters of av_40. If av_40 is shorter
            ' than eight characters the start falls below 1, the call raises an error, and errores
            ' handles it.
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7)
            Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = usuario
            Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = numero4.ToString

            Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = codempresa & code_string
            Sql.Parameters.Add("@camp40", SqlDbType.VarChar).Value = codempresa

            ' One batch runs the stored procedure with the company, '3', the user and 'W', then
            ' updates the row matching DOCUMENT.
            Sql.CommandText = "exec [spProcedimiento21_N] @camp40,'3',@camp17, 'W' Update cr_table5 Set  VALOR1 = @camp5, VALOR2 = @camp6, OBSERV = @camp4, [NOW MODIFI] = getdate(), P_VERS_MODIF = @camp15, [USER MODIFIC] = @camp17, VALOR4 = @camp21 " & "WHERE DOCUMENT = @camp30"

            Sql.Connection = datConnection
            ' The batch runs through ExecuteReader, and the reader is closed right away.
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Close()
            mensajefin = aviso19 & code_string
            MsgBox(mensajefin, MsgBoxStyle.Information, "CysaRio")

            Me.Close()
        End If

        datConnection.Close()
        Exit Sub
' Clearing parameters keeps stale ones off the shared Sql command the next time it is used.
errores:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub call_noved()
        On Error GoTo errores
        conexionppal()
        ' Columns are read by position (1, 3, 4, 5, 23), so the table's column order matters.
        Sql.CommandText = "Select * from cr_table5 WHERE DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & code_string
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after executing, because Sql is shared with act_precios.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            'si hay datos los traemos
            recSet.Read()
            TB_14.Text = recSet(1)
            If Not IsDBNull(recSet(3)) Then TB_10.Text = recSet(3)


            If Not IsDBNull(recSet(4)) Then
                numero1 = recSet(4)
                TB_4.Text = FormatNumber(numero1, 2)
            End If
            If Not IsDBNull(recSet(5)) Then
                numero2 = recSet(5)
                TB_9.Text = FormatNumber(numero2, 2)
            End If
            ' A null VALOR4 becomes 0.00, whereas null values for TB_4 and TB_9 leave those boxes
            ' as they were.
            If Not IsDBNull(recSet(23)) Then
                numero4 = recSet(23)
            Else
                numero4 = 0
            End If
            TB_50.Text = FormatNumber(numero4, 2)
        Else
            ' When no row is found, the boxes stay empty and the numero fields keep their values.
            MsgBox(av_97)
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
errores:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
