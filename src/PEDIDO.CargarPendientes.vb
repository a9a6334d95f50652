' Loads a document's pending lines or a customer's documents and advances into the order form's
' lists, then opens the CASH payment form with discount-adjusted totals. call_PedPend takes the
' number typed in TB_41 and builds its query from report-configuration rows. It fills rLbx_2 and
' header fields, then runs call_Detalles and calcpaque, and runs cash_move when CB_31 is "0".
' call_PedPend_x_cliente lists a customer's documents in rLbx_1 the same way, while
' call_ant_pte_x_cruzar asks whether to apply advances and call_ant_pte_x_cruzar_uno_a_uno lists
' them. All methods share the form-level Sql command, datConnection and recSet, clearing
' parameters right after each execute so the next query starts without leftovers, and Option
' Compare Text makes text tests such as "PEDIDO", "RES" or "FACTURA" ignore case.
Option Compare Text

Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Collections.CollectionBase
Imports System.Collections.Comparer
Imports System.Data.Common
Imports System.Data.DataSet
Imports System.Data.DataTable
Imports System.Data.DataTableCollection
Imports System.Data.SqlClient
Imports ClosedXML.Excel

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts with the advance controls hidden and the advance totals reset, and shows them again
    ''' only when the customer in Lb_12 has advances to cross and the user accepts.
    ''' </summary>
    Private Sub call_ant_pte_x_cruzar()
        Dim est As String
        rrLbx_4.Visible = False
        rLb_47.Visible = False
        rLb_48.Visible = False
        rLb_49.Visible = False
        rLb_50.Visible = False
        Lb_47.Visible = False
        Lb_48.Visible = False
        CB_50.Visible = False
        TB_49.Visible = False
        CB_30.Enabled = True
        CB_31.Enabled = True
        saldo_anticipo = 0
        val_tot_anticipo = 0
        TB_49.Text = ""
        On Error GoTo errSql0
        conexionppal()
        Sql.CommandText = "exec spProcedimiento147 @camp1, @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' est stays empty unless the first row has both column 4 and column 5 below zero, and then
        ' the method ends with the controls hidden; for example -50 and -50 gives "S", while -50
        ' and 0 exits.
        est = ""
        If recSet.HasRows() Then
            recSet.Read()
            If recSet(4) < 0 And recSet(5) < 0 Then
                est = "S"
            End If
            recSet.Close()
        End If
        datConnection.Close()
        If est <> "S" Then
            Exit Sub
        End If
        Mensaje = av_248
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = av_240
        ' No is the default button, so Enter declines the advances.
        Respuesta = msgbox(Mensaje, Estilo, "POS Mobile--------" & vbCrLf & Título)
        If Respuesta = vbYes Then
            rrLbx_4.Visible = True
            rLb_47.Visible = True
            rLb_48.Visible = True
            rLb_49.Visible = True
            rLb_50.Visible = True
            Lb_47.Visible = True
            Lb_48.Visible = True
            CB_50.Visible = True
            CB_30.Enabled = False
            ' Forcing CB_31 to "1" and locking it means call_PedPend will not jump into cash_move
            ' while advances are in use.
            CB_31.Text = "1"
            CB_31.Enabled = False
            TB_49.Visible = True
            ' Remaps the 1/2/other code in arriba to HorizontalAlignment: 1 becomes Left, 2
            ' becomes Center and anything else becomes Right; the columns below use their own
            ' fixed alignments.
            If arriba = 1 Then
                arriba = HorizontalAlignment.Left
            ElseIf arriba = 2 Then
                arriba = HorizontalAlignment.Center
            Else
                arriba = HorizontalAlignment.Right
            End If
            ' Columns are created only on the first acceptance and reused afterwards; DOC_INT has
            ' width 0 so it stays hidden while each subitem still lines up with recSet(0) to
            ' recSet(4).
            If rrLbx_4.Columns.Count = 0 Then
                rrLbx_4.Columns.Add("Item", 45, HorizontalAlignment.Left)
                rrLbx_4.Columns.Add("DOC_INT", 0, HorizontalAlignment.Left)
                rrLbx_4.Columns.Add("DOC", 80, HorizontalAlignment.Center)
                rrLbx_4.Columns.Add("DATE", 100, HorizontalAlignment.Center)
                rrLbx_4.Columns.Add("ADVANCE", 100, HorizontalAlignment.Right)
                rrLbx_4.Columns.Add("PENDING", 100, HorizontalAlignment.Right)
            End If
            call_ant_pte_x_cruzar_uno_a_uno()
        Else
            ' Declining restores exactly the hidden, unlocked state set at the top of the method.
            rrLbx_4.Visible = False
            rLb_47.Visible = False
            rLb_48.Visible = False
            rLb_49.Visible = False
            rLb_50.Visible = False
            Lb_47.Visible = False
            Lb_48.Visible = False
            CB_50.Visible = False
            TB_49.Visible = False
            CB_30.Enabled = True
            CB_31.Enabled = True
            Exit Sub
        End If
        Exit Sub
errSql0:
        ' Parameters are cleared first because the failure may happen before the Clear that
        ' follows ExecuteReader, and Sql is reused by every other query on the form.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        ' The handler closes only what is still open and then
        ' shows the error.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Lists each advance that spProcedimiento146 returns for the company and the customer in
    ''' Lb_12, and totals the pending amounts into val_tot_anticipo for display in Lb_47.
    ''' </summary>
    Private Sub call_ant_pte_x_cruzar_uno_a_uno()
        Dim ListX As ListViewItem
        On Error GoTo errSql0
        conexionppal()
        Sql.CommandText = "exec spProcedimiento146 @camp1, @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' Reset before reading so repeated calls do not accumulate; pending amounts of 100 and
        ' 50.5 give 150.5, shown as 150.50.
        val_tot_anticipo = 0
        If recSet.HasRows() Then
            rrLbx_4.Items.Clear()
            Do While recSet.Read()
                ' Items.Count + 1, taken after the Clear, numbers the rows 1, 2, 3 and so on.
                ListX = New ListViewItem(rrLbx_4.Items.Count + 1)
                ListX.SubItems.Add(recSet(0))
                ListX.SubItems.Add(recSet(1))
                ListX.SubItems.Add(recSet(2))
                ListX.SubItems.Add(FormatNumber(recSet(3), 2))
                ListX.SubItems.Add(FormatNumber(recSet(4), 2))
                rrLbx_4.Items.Add(ListX)
                ' Only the pending column (4) is summed; the advance amount in column 3 is shown
                ' but left out of the total.
                val_tot_anticipo = val_tot_anticipo + recSet(4)
            Loop
            recSet.Close()
        End If
        datConnection.Close()
        Lb_47.Text = FormatNumber(val_tot_anticipo, 2)
        Exit Sub
errSql0:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Fills rLbx_1 with every document of the customer in Lb_12 and empties rLbx_2, using the
    ''' company's 'rLbx_1FACTURA_x_Cliente' configuration.
    ''' </summary>
    Private Sub call_PedPend_x_cliente()
        Dim FilaSel As Integer
        Dim ListX As ListViewItem
        On Error GoTo errSql0
        conexionppal()
        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        ' Each configuration row supplies one field (3), and the first row also supplies the FROM
        ' text (0), the criteria (1) and the ORDER BY text (2); ORDER_REPORT fixes the column
        ' positions that the loop below tests by number.
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.COMPANY = @camp1 AND A2.COMPANY = @camp1 AND A1.NAME = @camp1 + 'rLbx_1FACTURA_x_Cliente' AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows() Then
            recSet.Read()
            orderbyfin = recSet(2)
            campos = recSet(3)
            ' The customer filter is appended after the configured criteria, so that text must end
            ' where an AND can follow.
            consultaini = " " & recSet(0) & " " & recSet(1) & " AND A22.CLIENTE = @camp2"
            Do While recSet.Read()
                campos = campos & ", " & recSet(3)
            Loop
        End If
        recSet.Close()
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        ' Added after the Clear above, so only @camp2 is bound; Lb_12.Text is read here, before
        ' the loop below overwrites it.
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        Dim x As Integer
        If recSet.HasRows() Then
            FilaSel = 0
            Do While recSet.Read()
                ListX = New ListViewItem(FilaSel + 1)
                x = 0
                Do While x <> recSet.FieldCount
                    ' Column map: 2 and 4 to 7 become numbers with two decimals and 3 becomes a
                    ' yyyy-MM-dd date. Columns 10 to 12 go to Lb_12, CB_31 and TB_10 instead of
                    ' the list, so the last row's values remain, and every other column becomes
                    ' the next subitem.
                    If x = 2 Or x = 4 Or x = 5 Or x = 6 Or x = 7 Then
                        ListX.SubItems.Add(FormatNumber(recSet(x), 2))
                    ElseIf x = 3 Then
                        ListX.SubItems.Add(Format(recSet(x), "yyyy-MM-dd"))
                    ElseIf x = 10 Then
                        Lb_12.Text = recSet(x)
                    ElseIf x = 11 Then
                        CB_31.Text = recSet(x)
                    ElseIf x = 12 Then
                        TB_10.Text = recSet(x)
                    Else
                        ListX.SubItems.Add(recSet(x))
                    End If
                    x = x + 1
                Loop
                rLbx_1.Items.Add(ListX)
                FilaSel = (FilaSel + 1)
            Loop
        Else
            ' With no documents the message is shown and limpiar() is called.
            System.Windows.Forms.MessageBox.Show(av_125)
            limpiar()
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
errSql0:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads the document whose number is in TB_41 into rLbx_2 and the header fields, then
    ''' continues to details, totals and possibly payment.
    ''' </summary>
    Private Sub call_PedPend()
        Dim FilaSel As Integer
        Dim ListX As ListViewItem
        Dim tipo_conse As String
        Dim doc_num As Long
        On Error GoTo errSql0
        ' An empty or non-numeric number ends the method before any database work.
        If TB_41.Text = "" Then
            Exit Sub
        End If
        If Not Long.TryParse(TB_41.Text, doc_num) Then
            Exit Sub
        End If
        conexionppal()
        If rLb_41.Text = "PEDIDO" Or rLb_41.Text = "ORDER" Then
            ' For an order, the seller is found by matching the first two characters of
            ' cr_table2's MAIL to VENDEDOR, excluding one fixed mail; TOP 1 keeps a single match,
            ' and with no match vend_pedido and TB_52 keep their earlier values.
            Sql.CommandText = "Select TOP 1 A.VENDEDOR, B.[NAME] from cr_table22 A, cr_table2 B WHERE A.COMPANY = B.COMPANY AND SUBSTRING(B.MAIL,1,2) = A.VENDEDOR AND A.COMPANY = @camp1 AND B.MAIL <> 'soporte@vendor.example' AND A.DOC_COMP = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.BigInt).Value = doc_num
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows() Then
                recSet.Read()
                vend_pedido = recSet(0)
                TB_52.Text = recSet(1)
            End If
            recSet.Close()
        End If
        rLbx_1.Items.Clear()
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.COMPANY = @camp1 AND A2.COMPANY = @camp1 AND A1.NAME = @camp1 + 'rLbx_1FACTURA' AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows() Then
            recSet.Read()
            orderbyfin = recSet(2)
            campos = recSet(3)
            ' RES companies look the number up in B22.DATO1, others in A22.DOC_COMP; the text has
            ' already passed Long.TryParse, so "1234" yields "AND A22.DOC_COMP = 1234".
            If tipoemp = "RES" Then
                consultaini = " " & recSet(0) & " " & recSet(1) & " AND B22.DATO1 = " & TB_41.Text
            Else
                consultaini = " " & recSet(0) & " " & recSet(1) & " AND A22.DOC_COMP = " & TB_41.Text
            End If
            Do While recSet.Read()
                campos = campos & ", " & recSet(3)
            Loop
        End If
        recSet.Close()
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        Dim x As Integer
        If recSet.HasRows() Then
            FilaSel = 0
            Do While recSet.Read()
                ' x is still 0 only on the first row, because the inner loop leaves it at
                ' FieldCount. If that row's customer (column 10 in the wide layout, 6 otherwise)
                ' differs from Lb_12, the customer and the lines already in rLbx_2 are cleared
                ' before loading.
                If FilaSel = 0 And x = 0 Then
                    If Lb_12.Text <> recSet(If(rLbx_2.Columns.Count > 8, 10, 6)) Then
                        Lb_12.Text = ""
                        rLbx_2.Items.Clear()
                    End If
                End If
                ListX = New ListViewItem(FilaSel + 1)
                x = 0
                Do While x <> recSet.FieldCount
                    ' More than 8 columns in rLbx_2 selects the wide layout, which has number
                    ' columns 2 and 4 to 8, a date in 3, and 10 to 13 going to Lb_12, CB_31, TB_10
                    ' and CB_32.
                    If rLbx_2.Columns.Count > 8 Then
                        If x = 2 Or x = 4 Or x = 5 Or x = 6 Or x = 7 Or x = 8 Then
                            ListX.SubItems.Add(FormatNumber(recSet(x), 2))
                        ElseIf x = 3 Then
                            ListX.SubItems.Add(Format(recSet(x), "yyyy-MM-dd"))
                        ElseIf x = 10 Then
                            Lb_12.Text = recSet(x)
                        ElseIf x = 11 Then
                            CB_31.Text = recSet(x)
                        ElseIf x = 12 Then
                            TB_10.Text = recSet(x)
                        ElseIf x = 13 Then
                            CB_32.Text = recSet(x)
                        Else
                            ListX.SubItems.Add(recSet(x))
                        End If
                    Else
                        ' Narrow layout: number columns 2 to 4; columns 6 to 8 go to Lb_12, CB_31
                        ' and TB_10, column 10 to tipo_conse and column 11 to val10_dcto.
                        If x = 2 Or x = 3 Or x = 4 Then
                            ListX.SubItems.Add(FormatNumber(recSet(x), 2))
                        ElseIf x = 6 Then
                            Lb_12.Text = recSet(x)
                        ElseIf x = 7 Then
                            CB_31.Text = recSet(x)
                        ElseIf x = 8 Then
                            TB_10.Text = recSet(x)
                        ElseIf x = 9 Then
                            ' When the second character of ParametrosAndroid is "1", column 9 is
                            ' shown as a number; otherwise it is the IVA rate copied into TB_7 and
                            ' porc_iva.
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                ListX.SubItems.Add(FormatNumber(recSet(x), 2))
                            Else
                                TB_7.Text = recSet(x)
                                porc_iva = TB_7.Text
                            End If
                        ElseIf x = 10 Then
                            tipo_conse = recSet(x)
                        ElseIf x = 11 Then
                            val10_dcto = recSet(x)
                        Else
                            ListX.SubItems.Add(recSet(x))
                        End If
                    End If
                    x = x + 1
                Loop
                rLbx_2.Items.Add(ListX)
                FilaSel = (FilaSel + 1)
            Loop
            ' val10_dcto and tipo_conse hold the last row's values; a non-empty type sets
            ' bandTipoConse and selects it in CB_39.
            TB_42.Text = FormatNumber(val10_dcto, 2)
            If tipo_conse <> "" Then
                bandTipoConse = True
                CB_39.Text = tipo_conse
            Else
                bandTipoConse = False
            End If
        End If
        recSet.Close()
        datConnection.Close()
        If TB_7.Text > 0 And TB_7.Visible = True And nameform = "FACTURA" Then
            calcpaque()
        End If
        ' A non-empty Lb_12 means a customer is known, so details load. The IVA and tip rates are
        ' shown only on an invoice form with positive values, and otherwise reset to 0 before
        ' calcpaque runs.
        If Lb_12.Text <> "" Then
            call_Detalles()
            If nameform = "FACTURA" And porc_iva > 0 Then
                TB_7.Text = FormatNumber(porc_iva, 2)
            Else
                porc_iva = 0
            End If
            If nameform = "FACTURA" And porc_propina > 0 Then
                TB_6.Text = FormatNumber(porc_propina, 2)
            Else
                porc_propina = 0
            End If
            calcpaque()
            ' CB_31 "0" sends the document straight to payment.
            If CB_31.Text = "0" Then
                cash_move()
            End If
            Exit Sub
        Else
            ' RES companies and others get different not-found messages before limpiar() is
            ' called.
            If tipoemp = "RES" Then
                System.Windows.Forms.MessageBox.Show(av_96)
            Else
                System.Windows.Forms.MessageBox.Show(av_125)
            End If
            limpiar()
            Exit Sub
        End If
        Exit Sub
errSql0:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Applies the val10_dcto percentage to valtotal, refreshes the discount, subtotal, IVA and
    ''' total labels, and hands the total to CASH.
    ''' </summary>
    Private Sub cash_move()
        Dim t_no_iva, t_nueva As Double
        ' A third ParametrosAndroid character of "1" means valtotal includes IVA, so the discount
        ' applies to the net base. For example, valtotal 1190, porc_iva 19 and val10_dcto 10 give
        ' a base of 1000, a discount of 100 in Lb_42 and a new total of 900 in Lb_43.
        If Mid(ParametrosAndroid, 3, 1) = "1" Then ' calcula iva
            t_no_iva = (valtotal / (1 + porc_iva / 100)) * val10_dcto / 100
        Else
            t_no_iva = valtotal * val10_dcto / 100
        End If
        Lb_42.Text = FormatNumber(t_no_iva, 2)
        If Mid(ParametrosAndroid, 3, 1) = "1" Then ' calcula iva
            t_nueva = (valtotal / (1 + porc_iva / 100)) * (1 - val10_dcto / 100)
        Else
            t_nueva = valtotal * (1 - val10_dcto / 100)
        End If
        Lb_43.Text = FormatNumber(t_nueva, 2) ' nuevo total

        If Mid(ParametrosAndroid, 3, 1) = "1" Then ' calcula iva
            ' With the second character also "1", only the subtotal is refreshed from the current
            ' total_IVA; otherwise the example gives IVA 171, a subtotal of 1000 and a total of
            ' 1071.
            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                Lb_13.Text = FormatNumber((valtotal - total_IVA), 2) ' subtotal
            Else
                total_IVA = t_nueva * porc_iva / 100
                Lb_18.Text = FormatNumber(total_IVA, 2) ' monto iva
                Lb_13.Text = FormatNumber((valtotal / (1 + porc_iva / 100)), 2) ' subtotal
                pagtotal = t_nueva + total_IVA
                Lb_15.Text = FormatNumber(pagtotal, 2) ' Total
            End If
        Else
            ' Prices without IVA: valtotal 1000 with a 10 percent discount gives t_nueva 900 and
            ' IVA 171, and the subtotal stays at 1000.
            total_IVA = t_nueva * porc_iva / 100
            Lb_18.Text = FormatNumber(total_IVA, 2) ' monto iva
            Lb_13.Text = FormatNumber(valtotal, 2) ' subtotal
            pagtotal = t_nueva + total_IVA
            ' Retained IVA is 15 percent of the IVA, here 25.65, only when TB_37 is visible and
            ' shows "S".
            If TB_37.Text = "S" And TB_37.Visible = True Then
                valor_rte_iva = t_nueva * (porc_iva / 100) * 0.15
            Else
                valor_rte_iva = 0
            End If
            ' This final total replaces the value computed above; with rte_fte 2.5 and retention
            ' on, 1071 - 22.5 - 25.65 = 1022.85.
            pagtotal = t_nueva * (1 + porc_iva / 100) - (t_nueva * rte_fte / 100) - valor_rte_iva
            Lb_15.Text = FormatNumber(pagtotal, 2) ' Total
        End If
        ' CASH receives the total as text formatted to two decimals before it is shown.
        CASH.valor_total = FormatNumber(pagtotal, 2) ' Total
        CASH.Show()
    End Sub

End Class
