' Loads a saved order (header and lines) into the form, checks whether the order's customer has
' advance payments still to be applied, and lists that customer's pending invoices. All three
' flows share one command object (Sql), one connection (datConnection) and one reader (recSet),
' plus form-level variables such as codempresa, val_tot_anticipo and the val* fields. Each query
' follows the same order: call conexionppal(), add parameters, execute, clear parameters, read,
' then close the reader and the connection. Lb_12 ties the flows together, because call_Ped writes
' the customer code there and the other queries read it as their customer parameter. Option
' Compare Text makes string tests such as recSet(3) = "S" case-insensitive.
Option Compare Text
Imports System.Data.SqlClient

Imports System.Drawing.Drawing2D
Imports GeneraXML_Data
Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports ThoughtWorks.QRCode.Codec.Util
Imports System.Drawing.Imaging
Imports System.Drawing.Printing.PrintDocument
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Math

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only the first matching header row is read, and its DOCUMENT goes into consec_id. If no
    ''' header exists, the user gets av_97 and TextBox52 is emptied. call_Detalles and calcpaque
    ''' still run in both cases.
    ''' </summary>
    Private Sub call_Ped()
        On Error GoTo errores_pedido
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, [FECHA_PED], [CAUSE ANNUL], [ANNUL], OBSERV, FORMA_PAGO, VALT1, VALT2, IsNull(O_COMPRA,''), IsNull(ADRESS,''), IsNull(DCTO,0) from [cr_table22] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after execution because the shared command is reused with
        ' the same @camp names, so the next query must not carry the old ones.
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()
            consec_id = recSet(0)
            ' An ANNUL value of "S" (or "s") only shows a warning with the cause appended. Loading
            ' continues.
            If IsDBNull(recSet(3)) = False Then
                If recSet(3) = "S" Then
                    Dim bru As Object
                    bru = recSet(2)
                    MsgBox(aviso16 & bru, MsgBoxStyle.Exclamation, "CalvaTo")

                End If
            End If
            Lb_3.Text = Format(recSet(1), "yyyy-MM-dd")
            TB_10.Text = recSet(4) 'OBSERV servicio
            TB_2.Text = ""
            CB_31.Text = recSet(5) 'forma de pago

            ' A null VALT1 becomes 0, so TB_7 shows 0.00 instead of failing on the format.
            If IsDBNull(recSet(6)) = False Then
                porc_iva = recSet(6) 'VALT1
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2) 'iva

            If IsDBNull(recSet(7)) = False Then
                val2 = recSet(7)
            Else
                val2 = 0
            End If
            TB_6.Text = FormatNumber(val2, 2)  'iva3
            TB_23.Text = recSet(8)
            CB_32.Text = recSet(9) ' ADRESS


            ' TB_42 is written only in the non-null branch. In the other branch it keeps whatever
            ' text it had before.
            If IsDBNull(recSet(10)) = False Then
                val10_dcto = CDbl(recSet(10))
                TB_42.Text = FormatNumber(val10_dcto, 2)
            Else
                val10_dcto = 0
            End If

            ' The header reader must be closed before the line query runs, because a connection
            ' without MARS allows only one open reader.
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' Joins header, lines and product catalog, giving one row per order line with the
            ' product description from cr_table5.
            Sql.CommandText = "Select A7.CLIENTE, B7.PTO, B7.VALOR1, B7.VALOR6, B7.VALOR7, A5.DESCR, B7.DATO1, B7.VALOR2, B7.VALOR3, B7.VALOR4, B7.FECHA_ENTREGA, IsNull(B7.IVA,0) from [cr_table22] A7, [cr_table22det] B7, [cr_table5] A5 WHERE A5.DOCUMENT = B7.PTO AND A5.COMPANY = A7.COMPANY AND A7.DOCUMENT = B7.DOCUMENT AND A7.DOC_COMP = @camp1 AND A7.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                While recSet.Read()
                    Lb_12.Text = recSet(0)
                    CB_30.Text = recSet(6)

                    ' The item text is a 1-based running line number taken from the current item
                    ' count.
                    Dim tabla As New ListViewItem(rLbx_2.Items.Count + 1)
                    ' Mid is 1-based, so this keeps up to 10 characters starting at the 6th. For
                    ' example, "ABCDE00123" gives "00123".
                    c2 = Trim(Mid(recSet(1), 6, 10)) 'conse_prod
                    tabla.SubItems.Add(c2) ' numero producto
                    tabla.SubItems.Add(recSet(5))  ' Nombre
                    val4 = CDbl(recSet(4))

                    val5 = recSet(2)
                    ' The column count of rLbx_2 picks the layout. More than 8 columns adds
                    ' VALOR2, the delivery date, VALOR3 and VALOR4 around quantity and price.
                    ' Otherwise only quantity, price, total, IVA and VALOR6 are shown. In both
                    ' layouts the total is val5*val4, so 2.5 and 4 give 10.00.
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = CDbl(recSet(7)) 'VALOR2 
                        tabla.SubItems.Add(FormatNumber(val1, 2))

                        fecha_pago = CDate(recSet(10))
                        tabla.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))


                        val2 = CDbl(recSet(8)) ' VALOR3
                        tabla.SubItems.Add(FormatNumber(val2, 2))

                        tabla.SubItems.Add(FormatNumber(val4, 2))

                        val3 = CDbl(recSet(9)) ' VALOR4
                        tabla.SubItems.Add(FormatNumber(val3, 2))

                        tabla.SubItems.Add(FormatNumber(val5, 2))

                        tabla.SubItems.Add(FormatNumber((val5 * val4), 2)) 'vlr unitario * cantidad

                        val7 = CDbl(recSet(11))
                        tabla.SubItems.Add(FormatNumber(val7, 2)) 'iva individual x 

                    Else
                        tabla.SubItems.Add(FormatNumber(val4, 2))
                        tabla.SubItems.Add(FormatNumber(val5, 2))

                        ' With tipo_ico "A" the total column repeats the unit value. For example,
                        ' val4=3 and val5=1.5 shows 1.50, not 4.50.
                        If tipo_ico = "A" Then
                            tabla.SubItems.Add(FormatNumber(val5, 2)) ' si el iva es por unidad cuando se multiplica por cantidad da en vez de multiplicar es dividir y da decimal al no ser normal la operacion
                        Else
                            tabla.SubItems.Add(FormatNumber(val4 * val5, 2))
                        End If

                        val7 = CDbl(recSet(11))
                        tabla.SubItems.Add(FormatNumber(val7, 2)) 'iva individual x 
                        tabla.SubItems.Add(recSet(3))
                    End If


                    rLbx_2.Items.Add(tabla)
                End While
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        ' When no header was found, this closes the reader from the first query. Otherwise it
        ' closes the reader from the line query.
        recSet.Close()
        datConnection.Close()

        ' Runs after the connection is closed.
        call_Detalles()
        calcpaque()
        Exit Sub
' The handler repeats the normal cleanup, because the error may happen between Add and Clear or
' while a reader is open.
errores_pedido:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)
        Exit Sub


    End Sub


    ''' <summary>
    ''' Resets the advance panel first: it is hidden, CB_30 and CB_31 are re-enabled and the advance
    ''' totals are zeroed, so a previous customer's data never stays on screen. The customer code
    ''' comes from Lb_12.
    ''' </summary>
    Private Sub call_ant_pte_x_cruzar()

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


        On Error GoTo errores_pedido

        Dim r As String = ""
        conexionppal()

        Sql.CommandText = "exec spProcedimiento147 @camp1, @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()
            ' Offers advances only when columns 4 and 5 of the first row are both negative. For
            ' example, -100 and -50 sets r to "S", while -100 and 0 does not.
            If recSet(4) < 0 And recSet(5) < 0 Then
                r = "S"
            End If
            recSet.Close()
        End If

        datConnection.Close()


        If r = "S" Then
            Mensaje = av_248
            ' No is the default button. Answering Yes shows the panel, locks CB_30 and forces
            ' CB_31 to "1".
            Estilo = vbQuestion + vbYesNo + vbDefaultButton2
            Título = av_240
            Respuesta = MsgBox(Mensaje, Estilo, "POS Mobile--------" & vbNewLine & Título)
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
                CB_31.Text = "1"
                CB_31.Enabled = False
                TB_49.Visible = True

                ' The variable is overwritten with the enum value (Left=0, Right=1, Center=2). So
                ' arriba=1 becomes 0, and on a later call 0 falls into the Else branch and becomes
                ' 1.
                If arriba = 1 Then
                    arriba = HorizontalAlignment.Left
                ElseIf arriba = 2 Then
                    arriba = HorizontalAlignment.Center
                Else
                    arriba = HorizontalAlignment.Right
                End If

                ' Columns are added only when the list has none, so repeated calls do not
                ' duplicate them. DOC_INT has width 0, which keeps it hidden.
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
            End If
        End If

        Exit Sub
errores_pedido:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Lists each pending advance for the customer in Lb_12 and totals their pending amounts into
    ''' val_tot_anticipo, which is shown in Lb_47. The list is cleared only when rows come back, so
    ''' with no rows the earlier items stay visible while the total shows 0.00.
    ''' </summary>
    Private Sub call_ant_pte_x_cruzar_uno_a_uno()
        On Error GoTo errores_pedido

        conexionppal()
        Sql.CommandText = "exec spProcedimiento146 @camp1, @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        val_tot_anticipo = 0
        If recSet.HasRows = True Then

            rrLbx_4.Items.Clear()
            While recSet.Read
                Dim tabla As New ListViewItem(rrLbx_4.Items.Count + 1)

                ' The subitems follow the column order DOC_INT, DOC, DATE, ADVANCE, PENDING.
                tabla.SubItems.Add(recSet(0)) 'numero consecutivo
                tabla.SubItems.Add(recSet(1))
                tabla.SubItems.Add(recSet(2))
                tabla.SubItems.Add(FormatNumber(recSet(3), 2))
                tabla.SubItems.Add(FormatNumber(recSet(4), 2))
                rrLbx_4.Items.Add(tabla)

                ' Adds column 4 (PENDING), not the advance amount. For example, 50 and 25.5 give
                ' 75.50.
                val_tot_anticipo = val_tot_anticipo + recSet(4)
            End While
            recSet.Close()
        End If
        datConnection.Close()


        Lb_47.Text = FormatNumber(val_tot_anticipo, 2)

        Exit Sub
errores_pedido:
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the pending-invoice query from report configuration named codempresa +
    ''' 'rLbx_1FACTURA_x_Cliente'. The first row gives the tables, criteria, order clause and first
    ''' field. Later rows append more fields in ORDER_REPORT order.
    ''' </summary>
    Private Sub call_PedPend_x_cliente()
        On Error GoTo errores_pedido
        Dim rp As Integer
        conexionppal()

        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()

        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.COMPANY = @camp1 AND A2.COMPANY = @camp1 AND A1.NAME = @camp1 + 'rLbx_1FACTURA_x_Cliente' AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            orderbyfin = recSet(2)
            campos = recSet(3)
            ' The customer filter is appended after the configured criteria, so those criteria
            ' must already contain a WHERE and use the alias A22.
            consultaini = " " & recSet(0) & " " & recSet(1) & " AND A22.CLIENTE = @camp1"
            While recSet.Read()
                campos = campos & ", " & recSet(3)
            End While
            recSet.Close()
        End If


        ' The pieces are joined as they stand. Two fields F1 and F2 give "Select F1, F2 <tables>
        ' <criteria> AND A22.CLIENTE = @camp1<order>", so the order text needs its own leading
        ' space.
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        ' Only the customer code is bound here. The configured text is placed into the SQL
        ' unchanged.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_12.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            Dim i As Integer
            rp = 0
            While recSet.Read()
                Dim tabla As New ListViewItem(rp + 1)
                ' The field's position decides its use. Positions 2 and 4 to 7 are shown as
                ' numbers with 2 decimals and position 3 as a date. Positions 10 to 12 are not
                ' shown but are copied to Lb_12, CB_31 and TB_10, so the last row read wins. Any
                ' other position is added as plain text.
                For i = 0 To recSet.FieldCount - 1
                    If i = 2 Or i = 4 Or i = 5 Or i = 6 Or i = 7 Then

                        tabla.SubItems.Add(FormatNumber(recSet(i), 2))
                    Else
                        If i = 3 Then
                            tabla.SubItems.Add(Format(recSet(i), "yyyy-MM-dd"))
                        ElseIf i = 10 Then
                            Lb_12.Text = recSet(i)
                        ElseIf i = 11 Then
                            CB_31.Text = recSet(i)
                        ElseIf i = 12 Then
                            TB_10.Text = recSet(i)
                        Else

                            tabla.SubItems.Add(recSet(i))
                        End If

                    End If
                Next
                rLbx_1.Items.Add(tabla)
                rp = rp + 1
            End While
        Else
            ' No pending invoices shows av_125 and calls limpiar().
            MessageBox.Show(av_125)
            limpiar()
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
errores_pedido:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub

    End Sub


End Class
