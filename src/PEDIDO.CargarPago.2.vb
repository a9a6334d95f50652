' Three routines load a saved document by the number in TextBox52 and the company in codempresa,
' then fill the form from it. call_notad_e reads cr_table34 and its detail table, call_notac reads
' cr_table9 and its detail table, and call_pago2 reads cr_table19 with its detail table. Each
' routine follows the same path: conexionppal opens datConnection, a header query fills the top
' controls, the header reader is closed, and a detail query fills rLbx_2. All three share the Sql
' command, the recSet reader and datConnection, so they must run one at a time. Option Compare
' Text makes string comparisons such as = "S" case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Windows.Forms.ListView
Imports ClosedXML.Excel
Imports System.Windows.Forms.DataVisualization


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the header query, then the detail query on the same connection. If no header is found,
    ''' it shows av_97 and empties TextBox52, and that empty box later stops llamardatos and
    ''' calcpaque from running.
    ''' </summary>
    Private Sub call_notad_e()
        ' Any runtime error jumps to falla, which clears the parameters, closes the reader and
        ' connection, and shows the error text.
        On Error GoTo falla
        conexionppal()
        ' Isnull gives CustomizationID the default '30', so item 9 is never DBNull when it is
        ' assigned to custo_ID.
        Sql.CommandText = "Select DOCUMENT, [NOW], [CAUSE ANNUL], [ANNUL], OBSERV, BANK, FORMA_PAGO, CLIENTE, RESPONSECODE, Isnull(CustomizationID, '30') from [cr_table34] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' The parameters are cleared as soon as the command executes, so the next query on the
        ' shared Sql command starts with only its own @camp1 and @camp2.
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            consec_id = recSet.Item(0)
            If Not IsDBNull(recSet.Item(3)) Then
                ' Under Option Compare Text, "s" matches as well. The warning adds CAUSE ANNUL to
                ' aviso16, but the annulled document still loads.
                If recSet.Item(3) = "S" Then
                    Dim responsecode = recSet.Item(2)
                    MsgBox(aviso16 & responsecode, vbExclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(1), "yyyy/MM/dd")
            TB_10.Text = recSet.Item(4)
            ' Mid takes up to 14 characters starting at position 6 of BANK. For "00012Banco Uno"
            ' the combo shows "Banco Uno", while NumBanco keeps the full value.
            CB_30.Text = Trim(Mid(recSet.Item(5), 6, 14))
            CodCliente = recSet.Item(7)
            code_client = CodCliente
            Lb_12.Text = CodCliente
            NumBanco = recSet.Item(5)
            NumForma_pago = recSet.Item(6)
            If Not IsDBNull(recSet.Item(8)) Then
                ' RESPONSECODE is stored 1-based, so a value of 1 selects index 0. A null value
                ' selects index 1.
                CB_51.SelectedIndex = recSet.Item(8) - 1
            Else
                CB_51.SelectedIndex = 1
            End If
            custo_ID = recSet.Item(9)
            ' Any CustomizationID other than "30" or "32" leaves CB_57 on its current selection.
            If custo_ID = "30" Then
                CB_57.SelectedIndex = 0
            ElseIf custo_ID = "32" Then
                CB_57.SelectedIndex = 1
            End If
            ' The header reader must be closed before ExecuteReader runs again on the same
            ' connection. SqlClient does not allow a second open reader there.
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' This is an implicit inner join, so a detail line whose PTO has no row in cr_table5
            ' is left out. There is no ORDER BY, so the row order is whatever the server returns.
            Sql.CommandText = "Select B9.DOCUMENT, B9.COMPANY, B9.FACTURA, B9.PTO, B9.VR_1, B9.VR_2, B9.VR_3, B9.VR_4, B9.VR_5, A5.DESCR, A9.[TOTAL_ND], A9.[IVA], IsNull(B9.TIP_CONS,'') from [cr_table34] A9, [cr_table34det] B9, [cr_table5] A5 WHERE A9.DOCUMENT = B9.DOCUMENT AND A5.DOCUMENT = B9.PTO AND A9.DOC_COMP = @camp1 AND A9.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Do While recSet.Read()
                    ' The first column is a running row number. Items.Count + 1 is taken before
                    ' the add, which gives 1, 2, 3 and so on.
                    Dim list As New ListViewItem(rLbx_2.Items.Count + 1)
                    list.SubItems.Add(recSet.Item(2))
                    list.SubItems.Add(Trim(Mid(recSet.Item(3), 6, 10)))
                    list.SubItems.Add(recSet.Item(9))
                    ' Columns are added in display order, not query order: VR_4 with no decimals,
                    ' then VR_5 and VR_1 with two decimals.
                    list.SubItems.Add(FormatNumber(recSet.Item(7), 0))
                    list.SubItems.Add(FormatNumber(recSet.Item(8), 2))
                    list.SubItems.Add(FormatNumber(recSet.Item(4), 2))
                    ' TIP_CONS is added only when the list has more than seven columns, so the
                    ' sub-items match the list's layout.
                    If rLbx_2.Columns.Count > 7 Then
                        list.SubItems.Add(recSet.Item(12))
                    End If
                    rLbx_2.Items.Add(list)
                    ' porc_iva, TB_1, rte_fte and rte_iva are overwritten on every row, so after
                    ' the loop they hold the last row's values. When VR_2 is null, TB_36 keeps
                    ' whatever text it had before.
                    If Not IsDBNull(recSet.Item(11)) Then
                        porc_iva = recSet.Item(11)
                    Else
                        porc_iva = 0
                    End If
                    TB_7.Text = FormatNumber(porc_iva, 2)
                    TB_1.Text = recSet.Item(2)
                    If Not IsDBNull(recSet.Item(5)) Then
                        rte_fte = recSet.Item(5)
                        TB_36.Text = FormatNumber(rte_fte, 2)
                    Else
                        rte_fte = 0
                    End If
                    If Not IsDBNull(recSet.Item(6)) Then
                        rte_iva = recSet.Item(6)
                        TB_37.Text = rte_iva
                    Else
                        rte_iva = 0
                        TB_37.Text = "0"
                    End If
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        ' In the branch where nothing was found, this closes the header reader. Otherwise it
        ' closes the detail reader.
        recSet.Close()
        datConnection.Close()
        ' An empty TextBox52 means no document was loaded.
        If TextBox52.Text = "" Then
            Exit Sub
        Else
            ' These run only after a successful load and the connection close, and always in this
            ' order.
            llamardatos()
            calcpaque()
        End If
        Exit Sub
falla:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Follows the same flow as call_notad_e. The differences are that it also loads DCTO into
    ''' val10_dcto and TB_42, uses codes 20 and 22, orders the detail by ORDENPTOS, and shows an
    ''' extra IVA_PTO column.
    ''' </summary>
    Private Sub call_notac()
        On Error GoTo falla
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, [NOW], [CAUSE ANNUL], [ANNUL], OBSERV, BANK, FORMA_PAGO, CLIENTE, RESPONSECODE, DCTO, Isnull(CustomizationID, '20') from [cr_table9] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            consec_id = recSet.Item(0)
            If Not IsDBNull(recSet.Item(3)) Then
                If recSet.Item(3) = "S" Then
                    Dim responsecode = recSet.Item(2)
                    MsgBox(aviso16 & responsecode, vbExclamation, "CysaRio")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(1), "yyyy/MM/dd")
            TB_10.Text = recSet.Item(4)
            CB_30.Text = Trim(Mid(recSet.Item(5), 6, 14))
            CodCliente = recSet.Item(7)
            code_client = CodCliente
            Lb_12.Text = CodCliente
            NumBanco = recSet.Item(5)
            NumForma_pago = recSet.Item(6)
            If Not IsDBNull(recSet.Item(8)) Then
                CB_51.SelectedIndex = recSet.Item(8) - 1
            Else
                CB_51.SelectedIndex = 1
            End If
            ' A null DCTO becomes 0, so TB_42 shows 0.00 rather than keeping older text.
            If Not IsDBNull(recSet.Item(9)) Then
                val10_dcto = recSet.Item(9)
                TB_42.Text = FormatNumber(val10_dcto, 2)
            Else
                val10_dcto = 0
                TB_42.Text = FormatNumber(val10_dcto, 2)
            End If
            ' Isnull defaults CustomizationID to '20', which selects index 0. Only "22" selects
            ' index 1.
            custo_ID = recSet.Item(10)
            If custo_ID = "20" Then
                CB_57.SelectedIndex = 0
            ElseIf custo_ID = "22" Then
                CB_57.SelectedIndex = 1
            End If
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' IsNull(ORDENPTOS, 0) makes lines with no order value sort as if they were 0, so they
            ' come before positively numbered lines.
            Sql.CommandText = "Select B9.DOCUMENT, B9.COMPANY, B9.FACTURA, B9.PTO, B9.VR_1, B9.VR_2, B9.VR_3, B9.VR_4, B9.VR_5, A5.DESCR, A9.[TOTAL_NC], A9.[IVA], IsNull(B9.TIP_CONS,''), IsNull(B9.IVA_PTO, 0) from [cr_table9] A9, [cr_table9det] B9, [cr_table5] A5 WHERE A9.DOCUMENT = B9.DOCUMENT AND A5.DOCUMENT = B9.PTO AND A9.DOC_COMP = @camp1 AND A9.COMPANY =  @camp2 ORDER BY IsNull(B9.ORDENPTOS, 0)"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Do While recSet.Read()
                    Dim list As New ListViewItem(rLbx_2.Items.Count + 1)
                    list.SubItems.Add(recSet.Item(2))
                    list.SubItems.Add(Trim(Mid(recSet.Item(3), 6, 10)))
                    list.SubItems.Add(recSet.Item(9))
                    list.SubItems.Add(FormatNumber(recSet.Item(7), 0))
                    list.SubItems.Add(FormatNumber(recSet.Item(8), 2))
                    list.SubItems.Add(FormatNumber(recSet.Item(4), 2))
                    ' When there are more than seven columns, two extra sub-items are added:
                    ' TIP_CONS, then IVA_PTO, which defaults to 0 when null.
                    If rLbx_2.Columns.Count > 7 Then
                        list.SubItems.Add(recSet.Item(12))
                        list.SubItems.Add(recSet.Item(13))
                    End If
                    rLbx_2.Items.Add(list)
                    If Not IsDBNull(recSet.Item(11)) Then
                        porc_iva = recSet.Item(11)
                    Else
                        porc_iva = 0
                    End If
                    TB_7.Text = FormatNumber(porc_iva, 2)
                    TB_1.Text = recSet.Item(2)
                    If Not IsDBNull(recSet.Item(5)) Then
                        rte_fte = recSet.Item(5)
                        TB_36.Text = FormatNumber(rte_fte, 2)
                    Else
                        rte_fte = 0
                    End If
                    If Not IsDBNull(recSet.Item(6)) Then
                        rte_iva = recSet.Item(6)
                        TB_37.Text = rte_iva
                    Else
                        rte_iva = 0
                        TB_37.Text = "0"
                    End If
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        Else
            llamardatos()
            calcpaque()
        End If
        Exit Sub
falla:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads a record from cr_table19. It reads ANNUL at item 6 and the cause at item 5, which is a
    ''' different layout from the other two routines. It does not set the client, bank-code or tax
    ''' variables, and after loading it calls only calcpaque.
    ''' </summary>
    Private Sub call_pago2()
        On Error GoTo falla
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], OBSERV, FECHAPAGO, BANK, IsNull(TIP_COMP,'') from [cr_table19] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(6)) Then
                If recSet.Item(6) = "S" Then
                    Dim responsecode = recSet.Item(5)
                    MsgBox(aviso16 & responsecode, vbExclamation, "CalvaTo")
                End If
            End If
            consec_id = recSet.Item(0)
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            TB_10.Text = recSet.Item(7)
            CB_30.Text = Trim(Mid(recSet.Item(9), 6, 14))
            ' Isnull turns a missing TIP_COMP into an empty string, so CB_39.Text never receives
            ' DBNull.
            CB_39.Text = recSet.Item(10)
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' This is a four-table inner join, so a detail line is dropped if its supplier is
            ' missing from cr_table12 or its account is missing from cr_table11.
            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.FECHAPAGO, B8.FACTURA, B8.PROVEEDOR, B8.CUENTA, B8.VR_1, B8.VR_2, B8.VR_3, B8.VR_4, B8.VR_5, B8.VR_6, A12.NAME, A11.DESCR from [cr_table19] A8, [cr_table19det2] B8, [cr_table12] A12, [cr_table11] A11 WHERE A8.DOCUMENT = B8.DOCUMENT AND A11.DOCUMENT = B8.CUENTA AND A12.DOCUMENT = B8.PROVEEDOR AND A8.DOC_COMP = @camp1 AND A8.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Do While recSet.Read()
                    Dim list As New ListViewItem(rLbx_2.Items.Count + 1)
                    ' fecha_pago is a shared field. After the loop it holds the last row's payment
                    ' date.
                    fecha_pago = recSet.Item(2)
                    list.SubItems.Add(Format(fecha_pago, "yyyy/MM/dd"))
                    ' The supplier and account codes are shortened the same way as the bank, from
                    ' position 6. Each is followed by the name or description from its joined
                    ' table.
                    list.SubItems.Add(Trim(Mid(recSet.Item(4), 6, 14)))
                    list.SubItems.Add(recSet.Item(12))
                    list.SubItems.Add(Trim(Mid(recSet.Item(5), 6, 14)))
                    list.SubItems.Add(recSet.Item(13))
                    list.SubItems.Add(recSet.Item(3))
                    ' Only VR_1 to VR_3 are displayed, each with two decimals.
                    list.SubItems.Add(FormatNumber(recSet.Item(6), 2))
                    list.SubItems.Add(FormatNumber(recSet.Item(7), 2))
                    list.SubItems.Add(FormatNumber(recSet.Item(8), 2))
                    rLbx_2.Items.Add(list)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        Else
            ' Unlike the other two routines, llamardatos is not called here.
            calcpaque()
        End If
        Exit Sub
' This is the same cleanup as in the other routines, so a failure leaves no parameters behind and
' no open reader or connection.
falla:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
