' Loads outstanding balances and invoice detail lines from SQL Server into the two ListViews,
' fills customer data for the apartment typed in TB_1, and handles amount and date edits for
' several form modes. The handlers share form-level state: the Sql command and datConnection
' prepared by conexionppal, the recSet reader, and globals such as val1, val2, nameform and
' indexlistv, whose values decide which branch each handler takes. Each database routine opens
' through conexionppal, reads, then closes the reader and the connection. On error, its sal label
' does the same cleanup and shows the error text. Option Compare Text makes string equality tests
' such as nameform = "COBRO" case-insensitive.
Option Compare Text
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Data
Imports ClosedXML.Excel
Imports textboxAutoExplicativoVB
Imports System.Security.Cryptography
Imports ThoughtWorks.QRCode
Imports System.Net.Mail
Imports System.Text.Json
Imports CalvaTo.PEDIDO

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs spProcedimiento97 and lists only rows whose column 1 and column 2 differ after
    ''' Convert.ToInt32 rounding. For example, 100.4 against 100 rounds to 100 and 100, a difference
    ''' of 0, so that row is skipped. 150 against 100 gives 50 and is listed.
    ''' </summary>
    Private Sub call_PrestamoXpagar()
        ' Starts at 0 and accumulates the balance shown in Lb_19.
        Dim dsolow As Double
        On Error GoTo sal
        conexionppal()
        Sql.CommandText = "exec spProcedimiento97 @camp0, @camp1"
        Sql.Parameters.Add("@camp0", SqlDbType.VarChar).Value = codempresa
        ' The second parameter is built as company code, underscore, then the text of Lb_15.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Sql is shared by every routine, so parameters are cleared right after execution;
        ' otherwise the next query would add duplicate @camp0/@camp1 names.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            While recSet.Read

                ' The two comparisons together mean the rounded integer difference is nonzero,
                ' whatever its sign.
                If (Convert.ToInt32(recSet.Item(1)) - Convert.ToInt32(recSet.Item(2)) >= 1) Or (Convert.ToInt32(recSet.Item(1)) - Convert.ToInt32(recSet.Item(2)) <= -1) Then
                    Dim lbi As ListViewItem

                    ' The item text is a running row number, taken from the count before the add,
                    ' so rows are numbered 1, 2, 3 in read order.
                    lbi = New ListViewItem(rLbx_1.Items.Count + 1)
                    lbi.SubItems.Add(recSet.Item(0))
                    lbi.SubItems.Add(recSet.Item(3))
                    lbi.SubItems.Add(recSet.Item(4))
                    lbi.SubItems.Add(recSet.Item(5))
                    ' The displayed column order is column 0, 3, 4, 5, then formatted column 1,
                    ' column 6, column 2, and finally the difference.
                    lbi.SubItems.Add(FormatNumber(recSet.Item(1), 2))
                    lbi.SubItems.Add(FormatNumber(recSet.Item(6), 2))
                    lbi.SubItems.Add(FormatNumber(recSet.Item(2), 2))
                    ' Passing -1 digits lets FormatNumber use the regional default number of
                    ' decimals for the rounded difference.
                    lbi.SubItems.Add(FormatNumber(Convert.ToInt32(recSet.Item(1)) - Convert.ToInt32(recSet.Item(2)), -1))
                    rLbx_1.Items.Add(lbi)
                    ' This sum uses the unrounded amounts and is stored in a Double, so Lb_19
                    ' can differ from the sum of the rounded differences shown per row.
                    dsolow = dsolow + recSet.Item(1) - recSet.Item(2)

                End If
            End While
            ' Lb_19 is written only when the procedure returns rows; with no rows it keeps its
            ' previous text.
            Lb_19.Text = FormatNumber(dsolow, 2)
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
sal:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Builds a report query from configuration rows named company code plus "FACTURA", ordered by
    ''' ORDER_REPORT. The first row supplies the table clause, criteria, ORDER BY and first field;
    ''' later rows only add fields. Results fill rLbx_2.
    ''' </summary>
    Private Sub call_afact()
        Dim lcsw As Integer
        Dim contrw As Integer
        Dim lcx As ListViewItem
        On Error GoTo sal
        ' Both lists are emptied before querying, so a failed or empty lookup leaves them blank.
        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        ' The caption is saved here and restored on every exit path, including the error path.
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.COMPANY = @camp0 AND A2.COMPANY = @camp0 AND A1.NAME = @camp1 AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Parameters.Add("@camp0", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "FACTURA"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            orderbyfin = Convert.ToString(recSet.Item(2))
            campos = Convert.ToString(recSet.Item(3))
            ' When TB_1 equals aviso1, the apartment filter is left out and only the document
            ' number filters the rows.
            If aviso1 = TB_1.Text Then
                ' Single quotes are doubled for the SQL literal. With a company code "C1" and TB_2
                ' "A'7", the literal becomes 'C1A''7'.
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A5.DOCUMENT = '" & (codempresa & TB_2.Text).Replace("'", "''") & "'"
            Else
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A5.DOCUMENT = '" & (codempresa & TB_2.Text).Replace("'", "''") & "' AND A2.APTO =  '" & TB_1.Text.Replace("'", "''") & "'"
            End If

            ' Reading continues from the second configuration row. Fields A, B, C produce the list
            ' "A, B, C".
            While recSet.Read()
                campos = campos & ", " & recSet.Item(3)
            End While
            recSet.Close()
        Else
            ' Without configuration rows the routine leaves both lists empty and returns without
            ' running a second query.
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
            Exit Sub
        End If
        ' The stored table, criteria and order-by texts are spliced in verbatim after the field
        ' list, so together they must form a complete statement.
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        Sql.Connection = datConnection
        ' No parameters are attached here; the values were already embedded as escaped literals
        ' above.
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            While recSet.Read()
                lcx = New ListViewItem(contrw + 1)
                contrw = contrw + 1
                    For lcsw = 0 To recSet.FieldCount - 1
                        ' The second field (index 1) is replaced by the document number typed in
                        ' TB_2 instead of the value read from the row.
                        If lcsw = 1 Then
                            lcx.SubItems.Add(TB_2.Text)
                        Else
                            lcx.SubItems.Add(recSet.Item(lcsw))
                        End If

                    Next
                rLbx_2.Items.Add(lcx)
            End While
        End If
        recSet.Close()
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
sal:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Rejects TB_1 through validacionSQL before querying. It then loads the customer record for
    ''' that apartment: mail address, print flag, name and fee.
    ''' </summary>
    Private Sub call_afact2()
        On Error GoTo sal
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        Sql.CommandText = "Select A1.MAIL, A1.ENV_MAIL, A1.IMPRM, A1.NAME, A1.CUOTA  from [cr_table2] A1 Where A1.COMPANY = @camp0 AND A1.APTO = @camp1"
        Sql.Parameters.Add("@camp0", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            ' The mail is kept only when ENV_MAIL equals "S"; with Option Compare Text, a
            ' lowercase "s" also matches.
            If recSet.Item(1) = "S" Then
                c3 = Convert.ToString(recSet.Item(0))
            Else
                c3 = ""
            End If
            c4 = Convert.ToString(recSet.Item(2))
            TB_14.Text = Convert.ToString(recSet.Item(3))
            ' val1 holds the fee as a number and serves as the base amount for the discount prompt
            ' in TB_5_DoubleClick.
            val1 = Convert.ToDouble(recSet.Item(4))
            TB_5.Text = val1
        End If
        recSet.Close()
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
sal:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub TB_1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_1.KeyPress
        ' Enter is swallowed and converted into a Tab, so pressing Enter moves focus to the next
        ' control.
        If (e.KeyChar = Convert.ToChar(Keys.Enter)) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_5_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_5.DoubleClick
        Dim nvovr As Double
        ' Only in COBRO mode can the fee be overridden by typing a new amount.
        If nameform = "COBRO" Then
            mynum = InputBox(av_93, "CalvaTo")
            If mynum <> "" Then
                ' val1 must be positive because it is the divisor of the percentage below.
                If IsNumeric(mynum) And val1 > 0 Then
                    nvovr = CDbl(mynum)
                    ' For val1 = 200 and a new amount of 150, val2 = 50 goes to TB_6. The
                    ' percentage is (1 - 150/200) * 100 = 25, and val1 becomes 150.
                    val2 = val1 - nvovr

                    TB_6.Text = FormatNumber(val2, 2)
                    Dim pcndto As Double
                    ' Computed before val1 is overwritten, because it needs the original fee.
                    pcndto = (1 - nvovr / val1) * 100
                    val1 = nvovr

                    TB_5.Text = FormatNumber(val1, 2)

                    MessageBox.Show(FormatNumber(pcndto, 2))
                Else
                    MessageBox.Show(av_111)
                    mynum = ""
                End If
            End If
        End If
    End Sub

    Private Sub LB_3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_3.DoubleClick
        If nameform = "FACTURA" Then
            ' Each mode requires its own code inside permisos: 11S for FACTURA, 47S for
            ' TRASLADO_C_B and GASTO, and 25S for both NC and NDE. InStr returns 0 when the code
            ' is absent.
            If InStr(1, permisos, "11S") = 0 Then
                mensajefin = av_100
                MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                mynum = Lb_3.Text
                ' The prompt defaults to the current Lb_3 date. Cancelling or clearing the box
                ' returns an empty string and leaves Lb_3 unchanged.
                mynum = InputBox("NUEVA FECHA DE FACTURA", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum <> "" Then
                    If Not IsDate(mynum) Then
                        MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                    Else
                        Lb_3.Text = mynum
                        ' Re-parsing normalizes the accepted text to a two-digit day and month and
                        ' a four-digit year.
                        Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                    End If
                End If
            End If
        ElseIf nameform = "TRASLADO_C_B" Or nameform = "GASTO" Then
            If InStr(1, permisos, "47S") = 0 Then
                mensajefin = av_100
                MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                mynum = Lb_3.Text
                mynum = InputBox("NUEVA FECHA DEl AJUSTE O TRASLADO DE CAJA Y BANCOS", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum <> "" Then
                    If Not IsDate(mynum) Then
                        MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                    Else
                        Lb_3.Text = mynum
                        Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                    End If
                End If
            End If
        ElseIf nameform = "NC" Then
            If InStr(1, permisos, "25S") = 0 Then
                mensajefin = av_100
                MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                mynum = Lb_3.Text
                mynum = InputBox("NUEVA FECHA DE NOTA CRÉDITO", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum <> "" Then
                    If Not IsDate(mynum) Then
                        MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                    Else
                        Lb_3.Text = mynum
                        Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                    End If
                End If
            End If
        ElseIf nameform = "NDE" Then
            If InStr(1, permisos, "25S") = 0 Then
                mensajefin = av_100
                MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                mynum = Lb_3.Text
                mynum = InputBox("NUEVA FECHA DE NOTA DÉBITO", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum <> "" Then
                    If Not IsDate(mynum) Then
                        MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                    Else
                        Lb_3.Text = mynum
                        Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared Enter-to-Tab handler for the listed text and combo boxes.
    ''' </summary>
    Private Sub TB_2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_9.KeyPress, TB_8.KeyPress, TB_7.KeyPress, TB_6.KeyPress, TB_5.KeyPress, TB_4.KeyPress, TB_2.KeyPress, CB_30.KeyPress, TB_21.KeyPress, TB_22.KeyPress, TB_17.KeyPress, TB_23.KeyPress, TB_36.KeyPress, TB_37.KeyPress, TB_38.KeyPress, TB_40.KeyPress, TB_42.KeyPress, TB_44.KeyPress, TB_49.KeyPress, CB_50.KeyPress, CB_53.KeyPress, TB_54.KeyPress, TB_55.KeyPress, TB_56.KeyPress, TB_60.KeyPress
        If (e.KeyChar = Convert.ToChar(Keys.Enter)) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' An empty box is left as is. A valid date is stored in fecha_pago and rewritten as
    ''' yyyy-MM-dd. An invalid one shows aviso6 and clears the box.
    ''' </summary>
    Private Sub TB_4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_4.Leave
        If TB_4.Text <> "" Then
            If IsDate(TB_4.Text) Then
                fecha_pago = CDate(TB_4.Text)
                TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")
                ' Focus goes to the amount box when rLbx_2 has more than 8 columns, otherwise to
                ' the list itself.
                If rLbx_2.Columns.Count > 8 Then
                    TB_5.Focus()
                Else
                    rLbx_2.Focus()
                End If
            Else
                MessageBox.Show(aviso6)
                TB_4.Text = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps the selection to custo_ID: index 0 gives 30 in NDE mode and 20 otherwise, index 1 gives
    ''' 32 or 22. Any other index, such as -1, leaves custo_ID unchanged.
    ''' </summary>
    Private Sub CB_57_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_57.SelectedIndexChanged
        If CB_57.SelectedIndex = 0 Then
            If nameform = "NDE" Then
                custo_ID = "30"
            Else
                custo_ID = "20"
            End If
        ElseIf CB_57.SelectedIndex = 1 Then
            If nameform = "NDE" Then
                custo_ID = "32"
            Else
                custo_ID = "22"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses the amount in TB_5. With no row being edited (empty indexlistv), a CRUCE_CL or
    ''' CRUCE_PV entry appends a new line to rLbx_2. Otherwise the amount overwrites the selected
    ''' rLbx_2 line. calcpaque then recalculates after every valid number.
    ''' </summary>
    Private Sub TB_5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_5.Leave
        If TB_5.Text <> "" Then
            If IsNumeric(TB_5.Text) Then
                val1 = CDbl(TB_5.Text)
                TB_5.Text = FormatNumber(val1, 2)
                If indexlistv = "" Then
                    If nameform = "CRUCE_CL" And val1 <> 0 And rLbx_1.SelectedItems.Count > 0 Then
                        Dim lcx As ListViewItem
                        'validamos duplicado
                        verduplicado()
                        If duplicado = "SI" Then
                            MsgBox(av_156,  MsgBoxStyle.Exclamation)
                        Else
                            ' The amount cannot exceed vr_anticipo. With vr_anticipo = 500,
                            ' entering 600 is rejected and the box is cleared.
                            If val1 > vr_anticipo Then
                                MsgBox(av_159 & vr_anticipo.ToString,  MsgBoxStyle.Critical)
                                val1 = 0
                                TB_5.Text = ""
                            Else
                                lcx = New ListViewItem(rLbx_2.Items.Count + 1)
                                ' SubItems index 0 is the item text, so indexes 1 and 2 are the
                                ' first two data columns of the selected rLbx_1 row.
                                lcx.SubItems.Add(rLbx_1.SelectedItems(0).SubItems.Item(1).Text)
                                lcx.SubItems.Add(rLbx_1.SelectedItems(0).SubItems.Item(2).Text)
                                lcx.SubItems.Add(FormatNumber(val1, 2))
                                lcx.SubItems.Add(ant_select)
                                rLbx_2.Items.Add(lcx)
                                ' Clearing val1 and TB_5 lets the next leave event pass the
                                ' empty-text check without adding another line.
                                val1 = 0
                                TB_5.Text = ""
                            End If

                        End If
                    End If
                    If nameform = "CRUCE_PV" And val1 <> 0 And rLbx_1.SelectedItems.Count > 0 Then
                        Dim lcx As ListViewItem
                        'validamos duplicado
                        verduplicado()
                        If duplicado = "SI" Then
                            MsgBox(av_156,  MsgBoxStyle.Exclamation)
                        Else
                            If val1 > vr_anticipo Then
                                MsgBox(av_159 & vr_anticipo.ToString,  MsgBoxStyle.Critical)
                                val1 = 0
                                TB_5.Text = ""
                            Else
                                lcx = New ListViewItem(rLbx_2.Items.Count + 1)
                                lcx.SubItems.Add(rLbx_1.SelectedItems(0).SubItems.Item(1).Text)
                                lcx.SubItems.Add(rLbx_1.SelectedItems(0).SubItems.Item(2).Text)
                                lcx.SubItems.Add(FormatNumber(val1, 2))
                                lcx.SubItems.Add(ant_select)
                                ' CRUCE_PV lines carry a sixth value, the ninth data column
                                ' (SubItems index 8) of the selected rLbx_1 row.
                                lcx.SubItems.Add(rLbx_1.SelectedItems(0).SubItems.Item(8).Text)
                                rLbx_2.Items.Add(lcx)
                                val1 = 0
                                TB_5.Text = ""
                            End If

                        End If
                    End If
                Else
                    ' Index 3 is the amount column of the selected line; these three payment modes
                    ' are excluded from this in-place edit.
                    If rLbx_2.SelectedItems.Count > 0 And nameform <> "COBRO" And nameform <> "PAGO" And nameform <> "PAGOPRESTAMO" Then
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val1, 2)
                        val1 = 0
                        TB_5.Text = ""
                    End If

                End If
                ' In PAGOPRESTAMO the edit index is kept, so later amounts keep targeting the same
                ' line.
                If nameform <> "PAGOPRESTAMO" Then
                    indexlistv = ""
                End If

                calcpaque()
                If nameform = "NUEVO_GASTO" Then
                    TB_8.Focus()
                End If
            Else
                MessageBox.Show(av_111)
                TB_5.Text = ""
            End If
        End If
    End Sub

    Private Sub TB_6_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_6.Leave
        ' In these two modes TB_6 holds a date and time rather than an amount. A parsable value
        ' goes to fecha_ini_nom as yyyy-MM-dd HH:mm, and focus moves to TB_56 whether or not it
        ' parsed.
        If nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE" Then
            If IsDate(TB_6.Text) Then
                fecha_ini_nom = CDate(TB_6.Text)
                TB_6.Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
            End If
            TB_56.Focus()
        Else
            ' PAGO2 skips all validation of TB_6.
            If nameform <> "PAGO2" Then
                If TB_6.Text <> "" Then
                    If IsNumeric(TB_6.Text) Then
                        val2 = CDbl(TB_6.Text)
                        TB_6.Text = FormatNumber(val2, 2)
                        ' Only FACTURA and PEDIDO recalculate totals with calcpaque and then
                        ' cash_move after the second amount changes.
                        If nameform = "FACTURA" Or nameform = "PEDIDO" Then
                            calcpaque()
                            cash_move()
                        End If
                    Else
                        MessageBox.Show(av_111)
                        TB_6.Text = ""
                    End If
                End If
            End If
        End If

    End Sub


End Class
