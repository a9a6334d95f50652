' Loads, shows and edits amounts and dates on a form, with SQL Server queries filling its list
' views and text boxes. Each query method opens the shared connection through conexionppal, runs
' the shared Sql command into the shared recSet reader, then closes both, so the methods must not
' overlap. call_PrestamoXpagar lists rows of rLbx_1 whose two amounts differ and totals that
' difference. call_afact builds a SELECT from stored report parameters to fill rLbx_2, and
' call_afact2 loads the record for the key in TB_1. Event handlers turn Enter into Tab, normalise
' dates, and use nameform and indexlistv to decide whether a typed amount in TB_5 adds a row to
' rLbx_2, edits the selected row, or only feeds calcpaque.
Option Compare Text

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports ClosedXML.Excel

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub call_PrestamoXpagar()
        On Error GoTo fin
        Dim j As Integer
        conexionppal()
        Sql.CommandText = "exec spProcedimiento97 " & codempresa & ", @camp1"
        ' The parameter value is the company code, an underscore and Lb_15's text, so "01" and
        ' "A7" give "01_A7".
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa & "_" & Lb_15.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared as soon as the reader opens so @camp1 is not still attached when
        ' the next query reuses the shared Sql command.
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            While recSet.Read()
                ' The test keeps only rows whose amounts differ after Convert.ToInt32 rounds each
                ' one: 250.6 and 100 become 251 and 100 and are listed, while 100.4 and 100 both
                ' become 100 and are skipped.
                If Convert.ToInt32(recSet.Item(1)) - Convert.ToInt32(recSet.Item(2)) >= 1 Or Convert.ToInt32(recSet.Item(1)) - Convert.ToInt32(recSet.Item(2)) <= -1 Then
                    ' The row number continues after any items already in rLbx_1, because the list
                    ' is not cleared here.
                    Dim myitem = New ListViewItem(rLbx_1.Items.Count + 1)
                    myitem.SubItems.Add(recSet.Item(0))
                    myitem.SubItems.Add(recSet.Item(3))
                    myitem.SubItems.Add(recSet.Item(4))
                    myitem.SubItems.Add(recSet.Item(5))
                    myitem.SubItems.Add(FormatNumber(recSet.Item(1), 2))
                    myitem.SubItems.Add(FormatNumber(recSet.Item(6), 2))
                    myitem.SubItems.Add(FormatNumber(recSet.Item(2), 2))
                    ' A digit count of -1 makes FormatNumber use the regional default number of
                    ' decimals.
                    myitem.SubItems.Add(FormatNumber(Convert.ToInt32(recSet.Item(1)) - Convert.ToInt32(recSet.Item(2)), -1))
                    rLbx_1.Items.Add(myitem)
                    ' The running total adds the unrounded amounts through late binding and rounds
                    ' the sum to Integer at each assignment, so it can differ from the sum of the
                    ' rounded per-row differences.
                    j = j + recSet.Item(1) - recSet.Item(2)
                End If
            End While
            Lb_19.Text = FormatNumber(j, 2)
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
' On any runtime error the handler releases the parameter, reader and connection before showing
' the error text.
fin:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub call_afact()
        On Error GoTo fin
        Dim consulta1 As String
        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        titulo = [Text]
        Cursor = Cursors.WaitCursor
        [Text] = ".......RUN QUERY......"
        conexionppal()
        ' Rows are ordered by ORDER_REPORT, so the field list built below keeps that column order.
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from " _
        & "[cr_parametrorep] A1, [cr_parametrorepdet] A2 " _
        & "WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' AND A1.NAME = '" & codempresa & "rLbx_1FACTURA' " _
        & "AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            ' The first parameter row supplies the FROM and criteria text, the ORDER BY text and
            ' the first field. Each later row only adds one more field.
            recSet.Read()
            orderbyfin = recSet.Item(2)
            campos = recSet.Item(3)
            ' When TB_1 holds the value in aviso1, the apartment filter is dropped and only the
            ' document filter applies. Single quotes in user text are doubled before being placed
            ' in the SQL.
            If aviso1 = TB_1.Text Then
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A5.DOCUMENT = '" & codempresa & Replace(TB_2.Text, "'", "''") & "'"
            Else
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A5.DOCUMENT = '" & codempresa & Replace(TB_2.Text, "'", "''") & "' AND A2.APTO =  '" & Replace(TB_1.Text, "'", "''") & "'"
            End If
            While recSet.Read()
                campos = campos & ", " & recSet.Item(3)
            End While
        End If
        recSet.Close()
        ' If no parameter rows were found, campos, consultaini and orderbyfin keep whatever they
        ' held before, because they are shared fields.
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            Dim conta As Integer = 0
            While recSet.Read()
                ' Each row's text is its 1-based position. The subitems then hold every field in
                ' order, except that field 1 is replaced by TB_2's text: with three fields they
                ' are field 0, TB_2.Text, field 2.
                Dim myitem = New ListViewItem(conta + 1)
                Dim i As Integer = 0
                Do
                    If i = recSet.FieldCount Then
                        Exit Do
                    ElseIf i = 1 Then
                        myitem.SubItems.Add(TB_2.Text)
                    Else
                        myitem.SubItems.Add(recSet.Item(i))
                    End If
                    i = i + 1
                Loop
                rLbx_2.Items.Add(myitem)
                conta = conta + 1
            End While
        End If
        recSet.Close()
        datConnection.Close()
        Cursor = Cursors.Default
        [Text] = titulo
        Exit Sub
fin:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        [Text] = titulo
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub call_afact2()
        On Error GoTo fin
        Dim sqlval As Object
        ' When validacionSQL returns True for TB_1's text, focus goes back to TB_1 and no query
        ' runs.
        sqlval = validacionSQL(TB_1.Text, av_154)
        If sqlval = True Then
            TB_1.Focus()
            Exit Sub
        End If
        titulo = [Text]
        Cursor = Cursors.WaitCursor
        [Text] = ".......RUN QUERY......"
        conexionppal()
        Sql.CommandText = "Select A1.MAIL, A1.ENV_MAIL, A1.IMPRM, A1.NAME, A1.CUOTA " _
        & " from [cr_table2] A1 Where A1.COMPANY = '" & codempresa & "' AND A1.APTO = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            ' Only the first matching row is read. With no rows, c3, c4, val1 and the text boxes
            ' keep their previous values.
            recSet.Read()
            ' Because of Option Compare Text, "s" also matches here, and the stored address goes
            ' into c3 only when that flag is set.
            If recSet.Item(1) = "S" Then
                c3 = recSet.Item(0)
            Else
                c3 = ""
            End If
            c4 = recSet.Item(2)
            TB_14.Text = recSet.Item(3)
            val1 = recSet.Item(4)
            TB_5.Text = val1

        End If
        recSet.Close()
        datConnection.Close()
        Cursor = Cursors.Default
        [Text] = titulo
        Exit Sub
fin:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        [Text] = titulo
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub TB_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_1.KeyPress
        ' Handling the key stops the Enter character from reaching the box, and the Tab it sends
        ' moves focus to the next control.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_5_DoubleClick(sender As Object, e As EventArgs) Handles TB_5.DoubleClick
        ' Only the COBRO form allows a new amount to be entered by double-clicking.
        If nameform = "COBRO" Then
            Dim val3, vr_desc As Double
            mynum = InputBox(av_93, "CalvaTo", "")
            ' A cancelled InputBox returns an empty string, so nothing changes.
            If mynum = "" Then Exit Sub
            ' val1 > 0 keeps the percentage below from dividing by zero.
            If IsNumeric(mynum) And val1 > 0 Then
                val3 = CDbl(mynum)
                val2 = val1 - val3
                TB_6.Text = FormatNumber(val2, 2)
                ' Worked case: val1 = 200 and 150 typed give TB_6 = 50.00, TB_5 = 150.00 and a
                ' message of 25.00, the discount in percent.
                vr_desc = (1 - val3 / val1) * 100
                val1 = val3
                TB_5.Text = FormatNumber(val1, 2)
                MessageBox.Show(FormatNumber(vr_desc, 2))
            Else
                MessageBox.Show(av_111)
                mynum = ""
                Exit Sub
            End If
        Else
            Exit Sub
        End If
    End Sub

    Private Sub LB_3_DoubleClick(sender As Object, e As EventArgs) Handles Lb_3.DoubleClick
        If nameform = "FACTURA" Then
            ' The permisos string must contain this code before the date can be edited. Option
            ' Compare Text makes the search case-insensitive.
            If InStr(1, permisos, "11S") = 0 Then
                mensajefin = av_100
            Else
                mynum = Lb_3.Text
                ' The current date is offered as dd/MM/yyyy. Any text IsDate accepts is then
                ' written back in that same format.
                mynum = InputBox("NUEVA FECHA DE FACTURA", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum = "" Then Exit Sub
                If IsDate(mynum) = False Then
                    MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                Else
                    Lb_3.Text = mynum
                    Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                End If
            End If
            ' This message is shown only when the user lacks permission; on the permitted path
            ' mensajefin is not set here.
            If InStr(1, permisos, "11S") = 0 Then MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf nameform = "TRASLADO_C_B" Or nameform = "GASTO" Then
            ' GASTO and TRASLADO_C_B share one permission code.
            If InStr(1, permisos, "47S") = 0 Then
                mensajefin = av_100
            Else
                mynum = Lb_3.Text
                mynum = InputBox("NUEVA FECHA DEl AJUSTE O TRASLADO DE CAJA Y BANCOS", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum = "" Then Exit Sub
                If IsDate(mynum) = False Then
                    MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                Else
                    Lb_3.Text = mynum
                    Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                End If
            End If
            ' Unlike the FACTURA branch, this message appears on both paths, so after a permitted
            ' edit it shows whatever mensajefin already held.
            MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf nameform = "NC" Then
            ' NC and NDE check the same permission code and differ only in the prompt.
            If InStr(1, permisos, "25S") = 0 Then
                mensajefin = av_100
            Else
                mynum = Lb_3.Text
                mynum = InputBox("NUEVA FECHA DE NOTA CRÉDITO", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum = "" Then Exit Sub
                If IsDate(mynum) = False Then
                    MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                Else
                    Lb_3.Text = mynum
                    Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                End If
            End If
            MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf nameform = "NDE" Then
            If InStr(1, permisos, "25S") = 0 Then
                mensajefin = av_100
            Else
                mynum = Lb_3.Text
                mynum = InputBox("NUEVA FECHA DE NOTA DÉBITO", "CysaRio", Format(CDate(Lb_3.Text), "dd/MM/yyyy"))
                If mynum = "" Then Exit Sub
                If IsDate(mynum) = False Then
                    MessageBox.Show("LA FECHA DEBE TENER FORMATO DD/MM/AAAA")
                Else
                    Lb_3.Text = mynum
                    Lb_3.Text = Format(CDate(Lb_3.Text), "dd/MM/yyyy")
                End If
            End If
            MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' One shared handler turns Enter into Tab for all these controls. For TB_5, TB_4 and others,
    ''' this tabbing out is what raises their Leave validation.
    ''' </summary>
    Private Sub TB_2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_9.KeyPress, TB_8.KeyPress, TB_7.KeyPress, TB_6.KeyPress, TB_5.KeyPress, TB_4.KeyPress, TB_2.KeyPress, CB_30.KeyPress, TB_21.KeyPress, TB_22.KeyPress, TB_17.KeyPress, TB_23.KeyPress, TB_36.KeyPress, TB_37.KeyPress, TB_38.KeyPress, TB_40.KeyPress, TB_42.KeyPress, TB_44.KeyPress, TB_49.KeyPress, CB_50.KeyPress, CB_53.KeyPress, TB_54.KeyPress, TB_55.KeyPress, TB_56.KeyPress, TB_60.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_4_Leave(sender As Object, e As EventArgs) Handles TB_4.Leave
        ' An empty box is left alone, so the field can be exited without entering a date.
        If TB_4.Text = "" Then Exit Sub
        If IsDate(TB_4.Text) Then
            fecha_pago = TB_4.Text
            ' The valid date is kept in fecha_pago and shown as yyyy-MM-dd.
            TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")
            ' When rLbx_2 has more than eight columns, focus moves on to the amount box. Otherwise
            ' it moves to the list.
            If rLbx_2.Columns.Count > 8 Then
                TB_5.Focus()
            Else
                rLbx_2.Focus()
            End If
        Else
            MessageBox.Show(aviso6)
            TB_4.Text = ""
            Exit Sub
        End If
    End Sub

    Private Sub CB_57_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_57.SelectedIndexChanged
        ' Only indexes 0 and 1 set custo_ID. Any other index, such as -1 after the selection is
        ' cleared, leaves the previous value.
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

    Private Sub TB_5_Leave(sender As Object, e As EventArgs) Handles TB_5.Leave
        If TB_5.Text = "" Then Exit Sub
        If IsNumeric(TB_5.Text) Then
            ' The amount is kept in val1 and redisplayed with two decimals before any branch uses
            ' it.
            val1 = CDbl(TB_5.Text)
            TB_5.Text = FormatNumber(val1, 2)
            ' An empty indexlistv means no rLbx_2 row is being edited, so on the CRUCE forms a
            ' nonzero amount with an rLbx_1 selection becomes a new row.
            If indexlistv = "" Then
                If nameform = "CRUCE_CL" And val1 <> 0 And rLbx_1.SelectedItems.Count > 0 Then
                    ' verduplicado sets duplicado, and "SI" blocks adding the row.
                    verduplicado()
                    If duplicado = "SI" Then
                        MsgBox(av_156, vbExclamation)
                    Else
                        ' The amount may not exceed vr_anticipo: with 500 available, 600 is
                        ' rejected and cleared, while 300 adds a row and clears the box.
                        If val1 > vr_anticipo Then
                            MsgBox(av_159 & vr_anticipo.ToString, vbCritical)
                            val1 = 0
                            TB_5.Text = ""
                        Else
                            Dim myitem = New ListViewItem(rLbx_2.Items.Count + 1)
                            myitem.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(1).Text)
                            myitem.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(2).Text)
                            myitem.SubItems.Add(FormatNumber(val1, 2))
                            myitem.SubItems.Add(ant_select)
                            rLbx_2.Items.Add(myitem)
                            val1 = 0
                            TB_5.Text = ""
                        End If
                    End If
                ElseIf nameform = "CRUCE_PV" And val1 <> 0 And rLbx_1.SelectedItems.Count > 0 Then
                    verduplicado()
                    If duplicado = "SI" Then
                        MsgBox(av_156, vbExclamation)
                    Else
                        If val1 > vr_anticipo Then
                            MsgBox(av_159 & vr_anticipo.ToString, vbCritical)
                            val1 = 0
                            TB_5.Text = ""
                        Else
                            Dim myitem = New ListViewItem(rLbx_2.Items.Count + 1)
                            myitem.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(1).Text)
                            myitem.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(2).Text)
                            myitem.SubItems.Add(FormatNumber(val1, 2))
                            myitem.SubItems.Add(ant_select)
                            ' The CRUCE_PV row also carries subitem 8 of the selected rLbx_1 row,
                            ' so its rows have one more column than CRUCE_CL rows.
                            myitem.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(8).Text)
                            rLbx_2.Items.Add(myitem)
                            val1 = 0
                            TB_5.Text = ""
                        End If
                    End If
                End If
            ElseIf rLbx_2.SelectedItems.Count > 0 And nameform <> "COBRO" And nameform <> "PAGO" And nameform <> "PAGOPRESTAMO" Then
                rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val1, 2)
                val1 = 0
                TB_5.Text = ""
            End If
            ' PAGOPRESTAMO keeps indexlistv across leaves, so its edit state survives. Every valid
            ' amount then reaches calcpaque.
            If nameform <> "PAGOPRESTAMO" Then indexlistv = ""
            calcpaque()

            If nameform = "NUEVO_GASTO" Then
                TB_8.Focus()
            End If
        Else
            MessageBox.Show(av_111)
            TB_5.Text = ""
            Exit Sub
        End If
    End Sub
End Class
