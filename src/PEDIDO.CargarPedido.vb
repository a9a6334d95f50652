' Loads a stored order and the name of its counterpart (supplier, customer or employee) from SQL
' Server tables into this form's controls, and shows or hides the export currency fields. call_Ped
' reads the order header and its lines for the number in TextBox52, fills rLbx_2, closes the
' connection, and then calls call_Detalles and calcpaque. call_Detalles picks one query by
' nameform, reads the code from Lb_12 or Lb_15, and writes the name to TB_14; for FACTURA it may
' use a separate local connection and calls mostrar_controles_export. Every query reuses the
' shared Sql command, recSet reader and datConnection fields, so each clears its parameters and
' closes its reader before the next one starts. Option Compare Text makes string tests such as
' nameform = "FACTURA" or ANNUL = "S" ignore case.
Option Compare Text
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.FileIO
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills TB_14 with the name that belongs to the code on screen, choosing the table and key by
    ''' nameform; some branches also rewrite Lb_15 or default payment fields, and datConnection is
    ''' closed at the end except on the local-server FACTURA path.
    ''' </summary>
    Private Sub call_Detalles()
        ' Any runtime error, including a failed numeric CType on grid text, jumps to L0, which
        ' closes whatever is still open.
        On Error GoTo L0
        ' In local-server mode only the FACTURA lookup does without the main connection.
        If hab_server_local <> "S" Or nameform <> "FACTURA" Then conexionppal()
        ' Supplier keys in cr_table12 are the company code joined to the code with no separator,
        ' so codempresa "01" and Lb_12 "900" search for "01900".
        If nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then
            code_Empleado = Lb_12.Text
            Sql.CommandText = "Select NAME from [cr_table12] WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared as soon as the reader exists, so the shared command can take
            ' @camp1 and @camp2 again in the next query.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                TB_14.Text = recSet.Item(0)
            Else
                ' When no row matches, only the av_97 message appears and TB_14 keeps its previous
                ' text.
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "PAGO" Then
            Sql.CommandText = "Select NAME from [cr_table12] WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_15.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                TB_14.Text = recSet.Item(0)
            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "PEDIDO" Then
            ' Customer keys in cr_table2 put an underscore between company and code, so "01" and
            ' "900" search for "01_900".
            Sql.CommandText = "Select NAME from [cr_table2] WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & Lb_12.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                TB_14.Text = recSet.Item(0)
            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "PAGOPRESTAMO" Then
            Sql.CommandText = "Select NAME from [cr_table2] WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & Lb_15.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                TB_14.Text = recSet.Item(0)
                ' For loan payments the found name is locked so it cannot be edited.
                TB_14.Enabled = False
            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "FACTURA" Then
            If hab_server_local = "S" Then
                ' The local path opens its own connection to the master catalog on ruta_local and
                ' reads the Cliente table, where the key APTO is the bare code with no company
                ' prefix.
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()
                Sql3.CommandText = "Select [NAME], [PASSW] from Cliente WHERE APTO = @camp1 AND COMPANY = @camp2"
                Sql3.Parameters.Clear()
                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_12.Text
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()
                If recSet3.HasRows Then
                    recSet3.Read()
                    TB_14.Text = recSet3.Item(0)
                    Lb_46.Text = recSet3.Item(1)
                    ' code_client is set only when the customer exists, so a missing customer
                    ' leaves its earlier value.
                    code_client = Lb_12.Text
                Else
                    MsgBox(av_97)
                End If

                ' An empty TB_7 is filled with zero formatted to two decimals.
                If CType(TB_7.Text, String) = "" Then
                    val3 = 0
                    TB_7.Text = FormatNumber(val3, 2)
                End If
                recSet3.Close()

                ' CB_31 defaults to "0", so an empty CB_30 is then filled by the test below.
                If CType(CB_31.Text, String) = "" Then
                    CB_31.Text = "0"
                End If

                ' With CB_30 empty and CB_31 at "0", the bank held in banco_seleccionado becomes
                ' the default.
                If CType(CB_30.Text, String) = "" And CType(CB_31.Text, String) = "0" Then
                    CB_30.Text = banco_seleccionado
                ElseIf CType(CB_30.Text, String) = "" And CType(CB_31.Text, String) = "0" Then
                    CB_30.Text = "Caja.Gral"
                End If
                recSet3.Close()
                ' Only datConnection3 is closed here; the end of the method leaves datConnection
                ' alone for this path.
                datConnection3.Close()
            Else
                ' TIP_TRIB falls back to '1' when null, so tip_tributo_exportador always gets a
                ' value before mostrar_controles_export runs.
                Sql.CommandText = "Select [NAME], [PASSW], IsNull(TIP_TRIB, '1') from [cr_table2] WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & Lb_12.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    TB_14.Text = recSet.Item(0)
                    Lb_46.Text = recSet.Item(1)
                    code_client = Lb_12.Text
                    tip_tributo_exportador = recSet.Item(2)
                    mostrar_controles_export()
                Else
                    MsgBox(av_97)
                End If

                If CType(TB_7.Text, String) = "" Then
                    val3 = 0
                    TB_7.Text = FormatNumber(val3, 2)
                End If
                recSet.Close()

                If CType(CB_31.Text, String) = "" Then
                    CB_31.Text = "0"
                End If

                ' On this path an empty CB_30 defaults to "Caja.Gral" instead of the selected
                ' bank.
                If CType(CB_30.Text, String) = "" And CType(CB_31.Text, String) = "0" Then
                    CB_30.Text = "Caja.Gral"
                ElseIf CType(CB_30.Text, String) = "" And CType(CB_31.Text, String) = "0" Then
                    CB_30.Text = "Caja.Gral"
                End If

                ' An invoice begun without lines has no order number to look up yet.
                If rLbx_2.Columns.Count > 8 And rLbx_2.Items.Count > 0 Then
                    ' The value in subitem 10 of the first grid row is matched against the order
                    ' number DOC_COMP, and the stored address fills CB_32 when found.
                    Sql.CommandText = "Select ADRESS from [cr_table22] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(10).Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    If recSet.HasRows Then
                        recSet.Read()
                        CB_32.Text = recSet.Item(0)
                    End If
                    recSet.Close()
                End If
            End If
            If vend_pedido <> "" Then
                ' Takes the first user of type V or A whose MAIL starts with the two characters in
                ' vend_pedido, skipping one fixed support address, and shows that name in TB_52.
                Sql.CommandText = "Select TOP 1 B.[NAME] from cr_table2 B WHERE B.COMPANY = @camp1 AND B.MAIL <> 'soporte@garviro.com.co' AND (B.TIPO = 'V' OR TIPO = 'A') AND SUBSTRING(B.MAIL,1,2) = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = vend_pedido
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    TB_52.Text = recSet.Item(0)
                End If
                recSet.Close()
            End If
        ElseIf nameform = "COBRO" And rLbx_2.Items.Count > 0 Then
            ' A zero in subitem 1 of the first row means no document is chosen, so the customer is
            ' read directly by Lb_15, and @camp1 echoes Lb_15 back as the second column so the
            ' shared code below rewrites it unchanged.
            If CType(rLbx_2.Items(0).SubItems(1).Text(), Double) = 0 Then
                Sql.CommandText = "Select NAME, @camp1 from [cr_table2] WHERE DOCUMENT = @camp2 AND COMPANY = @camp3"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & "_" & Lb_15.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            ElseIf rLbx_2.Columns.Count > 8 Then
                ' With the wide grid layout the match also requires TIP_CONS, with null counted as
                ' empty, to equal subitem 8 of the first row.
                Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @camp1 AND A7.DOC_COMP = @camp2 AND IsNull(A7.[TIP_CONS],'') = @camp3"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(1).Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(8).Text
            Else
                Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @camp1 AND A7.DOC_COMP = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(1).Text
            End If
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                TB_14.Text = recSet.Item(0)
                ' The second column replaces Lb_15 with the customer code found through the
                ' document's detail rows.
                Lb_15.Text = recSet.Item(1)
            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "ANTICIPO_CL" Then
            ' ant_select holds the chosen advance number; zero means none, so the customer is
            ' found by Lb_15 alone, and any other value is looked up through cr_table7 and its
            ' detail rows.
            If CType(ant_select, Double) = 0 Then
                Sql.CommandText = "Select NAME, @camp1 from [cr_table2] WHERE DOCUMENT = @camp2 AND COMPANY = @camp3"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & "_" & Lb_15.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            ElseIf rLbx_2.Columns.Count > 8 Then
                Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @camp1 AND A7.DOC_COMP = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = ant_select
            Else
                Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @camp1 AND A7.DOC_COMP = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = ant_select
            End If
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                TB_14.Text = recSet.Item(0)
                Lb_15.Text = recSet.Item(1)
            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "ANTICIPO_PV" Then
            If CType(ant_select, Double) = 0 Then
                Sql.CommandText = "Select NAME, @camp1 from [cr_table12] WHERE DOCUMENT = @camp2 AND COMPANY = @camp3"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & Lb_15.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Else
                ' SUBSTRING(DOCUMENT,6,25) drops the first five characters of the supplier key, so
                ' a key "ABCDE900" matches PROVEEDOR "900".
                Sql.CommandText = "Select TOP 1 A12.NAME, A16.PROVEEDOR from [cr_table12] A12, [cr_table16] A16 WHERE A12.COMPANY = A16.COMPANY AND A16.PROVEEDOR = SUBSTRING(A12.DOCUMENT,6,25) AND A16.COMPANY = @camp1 AND A16.DOC_COMP = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = ant_select
            End If
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                TB_14.Text = recSet.Item(0)
                Lb_15.Text = recSet.Item(1)
            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        End If
        ' On the local FACTURA path datConnection was not opened at the start, so it is not closed
        ' here.
        If hab_server_local = "S" And nameform = "FACTURA" Then
        Else
            datConnection.Close()
        End If
        Exit Sub
' Cleanup clears both commands' parameters, closes any open reader or connection so the next call
' starts fresh, and shows the error text.
L0:
        Sql.Parameters.Clear()
        Sql3.Parameters.Clear()
        If recSet3 IsNot Nothing AndAlso Not recSet3.IsClosed() Then
            recSet3.Close()
        End If
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        If Not recSet.IsClosed() Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' When hab_Pos_m_fe is "D", places a currency list and a text box with their labels in a row
    ''' to the right of CB_39 and rLb_39 and shows them; otherwise it hides them and the
    ''' rLb_55/TB_55 pair.
    ''' </summary>
    Private Sub mostrar_controles_export()
        If hab_Pos_m_fe = "D" Then
            rLb_53.Text = av_460
            ' Each control starts where the previous one ends, so with rLb_39 at Left 200 and
            ' Width 80 the labels land at 280 and 380.
            rLb_53.Left = rLb_39.Left + rLb_39.Width
            rLb_53.Top = rLb_39.Top
            rLb_53.Width = 100
            CB_53.Left = CB_39.Left + CB_39.Width
            CB_53.Top = CB_39.Top
            CB_53.Width = 100

            rLb_54.Text = av_461
            rLb_54.Left = rLb_53.Left + rLb_53.Width
            rLb_54.Top = rLb_53.Top
            rLb_54.Width = 100
            TB_54.Left = CB_53.Left + CB_53.Width
            TB_54.Top = CB_53.Top
            TB_54.Width = 100

            rLb_53.Visible = True
            rLb_54.Visible = True
            CB_53.Visible = True
            TB_54.Visible = True

            ' Clearing first keeps repeated calls from listing the four currency codes twice; COP
            ' is preselected.
            CB_53.Items.Clear()
            CB_53.Items.Add("COP")
            CB_53.Items.Add("USD")
            CB_53.Items.Add("EUR")
            CB_53.Items.Add("GBP")
            CB_53.Text = "COP"

        Else
            rLb_53.Visible = False
            rLb_54.Visible = False
            rLb_55.Visible = False
            CB_53.Visible = False
            TB_54.Visible = False
            TB_55.Visible = False
        End If


    End Sub
    ''' <summary>
    ''' Loads order TextBox52 from cr_table22 into the header controls and its lines, with product
    ''' descriptions from cr_table5, into rLbx_2, then fills the counterpart name and runs
    ''' calcpaque.
    ''' </summary>
    Private Sub call_Ped()
        On Error GoTo L0
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, [FECHA_PED], [CAUSE ANNUL], [ANNUL], OBSERV, FORMA_PAGO, VALT1, VALT2, IsNull(O_COMPRA,''), IsNull(ADRESS,''), IsNull(DCTO,0) from [cr_table22] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            ' consec_id keeps the internal DOCUMENT key of the order, which differs from the
            ' number typed in TextBox52.
            consec_id = recSet.Item(0)
            If IsDBNull(recSet.Item(3)) = False Then
                ' An annulled order only raises a warning with its cause; it still loads.
                If recSet.Item(3) = "S" Then
                    Dim av_311 As Object = recSet.Item(2)
                    MsgBox(aviso16 & av_311, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(1), "yyyy-MM-dd")
            TB_10.Text = recSet.Item(4)
            TB_2.Text = ""
            CB_31.Text = recSet.Item(5)
            ' VALT1 goes to porc_iva and VALT2 to val2, both set to zero when null before being
            ' shown with two decimals.
            If IsDBNull(recSet.Item(6)) = False Then porc_iva = CType(recSet.Item(6), Double) Else porc_iva = 0
            TB_7.Text = FormatNumber(porc_iva, 2)
            If IsDBNull(recSet.Item(7)) = False Then val2 = CType(recSet.Item(7), Double) Else val2 = 0
            TB_6.Text = FormatNumber(val2, 2)

            TB_23.Text = recSet.Item(8)
            CB_32.Text = recSet.Item(9)
            If IsDBNull(recSet.Item(10)) = False Then val10_dcto = CType(recSet.Item(10), Double) : TB_42.Text = FormatNumber(val10_dcto, 2) Else val10_dcto = 0

            ' The header reader must be closed before recSet is reused for the line query on the
            ' same connection.
            recSet.Close()

            ' Both lists are emptied so the lines of a previous order are not kept.
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            Sql.CommandText = "Select A7.CLIENTE, B7.PTO, B7.VALOR1, B7.VALOR6, B7.VALOR7, A5.DESCR, B7.DATO1, B7.VALOR2, B7.VALOR3, B7.VALOR4, B7.FECHA_ENTREGA, IsNull(B7.IVA,0) from [cr_table22] A7, [cr_table22det] B7, [cr_table5] A5 WHERE A5.DOCUMENT = B7.PTO AND A5.COMPANY = A7.COMPANY AND A7.DOCUMENT = B7.DOCUMENT AND A7.DOC_COMP = @camp1 AND A7.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then

                While recSet.Read()
                    ' Lb_12 and CB_30 are overwritten on every line, so the last line's customer
                    ' and DATO1 remain.
                    Lb_12.Text = recSet.Item(0)
                    CB_30.Text = recSet.Item(6)
                    ' Row numbers come from the current count, giving 1, 2, 3 in read order.
                    Dim sub1 As ListViewItem = New ListViewItem(CType(rLbx_2.Items.Count + 1, String))
                    ' The product code shown skips the first five characters of PTO and keeps up
                    ' to ten.
                    c2 = Trim(Mid(recSet.Item(1), 6, 10))
                    sub1.SubItems.Add(c2)
                    sub1.SubItems.Add(recSet.Item(5))

                    val4 = CType(recSet.Item(4), Double)
                    val5 = CType(recSet.Item(2), Double)


                    ' The wide layout (more than eight columns) shows VALOR2, delivery date,
                    ' VALOR3, VALOR7, VALOR4, VALOR1, VALOR1 times VALOR7 and IVA; the narrow one
                    ' shows VALOR7, VALOR1, a total, IVA and VALOR6.
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = CType(recSet.Item(7), Double)
                        sub1.SubItems.Add(FormatNumber(val1, 2))
                        fecha_pago = recSet.Item(10)
                        sub1.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))
                        val2 = CType(recSet.Item(8), Double)
                        sub1.SubItems.Add(FormatNumber(val2, 2))
                        sub1.SubItems.Add(FormatNumber(val4, 2))
                        val3 = CType(recSet.Item(9), Double)
                        sub1.SubItems.Add(FormatNumber(val3, 2))
                        sub1.SubItems.Add(FormatNumber(val5, 2))
                        ' The line total is quantity times unit value, so VALOR1 3 and VALOR7 2.5
                        ' display as 7.50.
                        sub1.SubItems.Add(FormatNumber(val5 * val4, 2))
                        val7 = CType(recSet.Item(11), Double)
                        sub1.SubItems.Add(FormatNumber(val7, 2))
                    Else
                        sub1.SubItems.Add(FormatNumber(val4, 2))
                        sub1.SubItems.Add(FormatNumber(val5, 2))

                        ' When tipo_ico is "A" the total column repeats VALOR1; otherwise it is
                        ' VALOR7 times VALOR1, so 4 and 2.5 give 10.00.
                        If tipo_ico = "A" Then
                            sub1.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            sub1.SubItems.Add(FormatNumber((val4 * val5), 2))
                        End If
                        val7 = CType(recSet.Item(11), Double)
                        sub1.SubItems.Add(FormatNumber(val7, 2))

                        sub1.SubItems.Add(recSet.Item(3))
                    End If
                    rLbx_2.Items.Add(sub1)
                End While
            End If
        Else
            MsgBox(av_97)
            ' A missing order clears the number field; call_Detalles still runs afterwards with
            ' whatever Lb_12 already holds.
            TextBox52.Text = ""
        End If
        recSet.Close()

        ' The connection is closed first because call_Detalles opens it again through
        ' conexionppal.
        datConnection.Close()

        ' call_Detalles uses the Lb_12 value set by the line loop to fill the customer name, and
        ' calcpaque runs only after the grid is complete.
        call_Detalles()
        calcpaque()
        Exit Sub
' Same cleanup as in call_Detalles, limited to the main command, reader and connection.
L0:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
