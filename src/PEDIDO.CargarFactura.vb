' Loads an existing sales document into the order form, looked up either by the number typed in
' TextBox52 or, when tipo_consulta is "last_document", through a stored procedure. The header row
' fills labels, text boxes and shared tax, currency, freight and mail variables, and then a second
' query fills rLbx_2 with the document's line items. Both queries reuse the shared Sql command,
' recSet reader and datConnection, so each reader is closed and the parameters cleared before the
' next step. When a header was found and consec_id is positive, call_Detalles and calcpaque run
' after the connection is closed. Text comparison mode makes tests such as "last_document", "S"
' and "A" case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub call_fraInv()
        On Error GoTo Error_
        tip_cons_llamado = CB_39.Text
        conexionppal()
        ' The header query is either the stored procedure, which takes only the document type and
        ' company, or the direct join on DOC_COMP. Both must return columns in the same order,
        ' because every field below is read by position.
        If tipo_consulta = "last_document" Then
            Sql.CommandText = "exec spProcedimiento108 @camp2, @camp3"
        Else
            Sql.CommandText = "Select A.DOCUMENT, A.[NOW], A.[CAUSE ANNUL], A.[ANNUL], A.[OBSERV], A.[FORMA_PAGO], A.[CAMPO1], A.[VALT1], A.[VALT2], A.[VALT4], A.[VALT5], A.DOC_COMP, " & _
                              "A.FECHA_FRA, A.DCTO, C.HAB_CysaRio, C.TITULO, C.NEIFRA, IsNull(A.RTE_ICA, 0) RTE_ICA, A.VENDEDOR, ISNULL(A.MONEDA, 'COP'), ISNULL(A.TRM, 0), ISNULL(A.FLETE, 0), A.CLIENTE " & _
                              "from [cr_table7] A, [cr_table30] C WHERE A.DOC_COMP = @camp1 AND C.COMPANY = A.COMPANY AND A.TIP_CONS = C.TIP_CONS AND A.COMPANY = @camp3 AND IsNull(A.[TIP_CONS],'') = @camp2"
        End If
        ' The shared command keeps its parameters between calls, so they are cleared right after
        ' execution. Adding "@camp1" twice to the same collection would raise an error on the next
        ' query.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            ' consec_id later decides whether the follow-up calculations run, so it must be set
            ' before anything else can fail.
            consec_id = recSet.Item(0)
            If IsDBNull(recSet.Item(3)) = False Then
                ' Column 3 is the annulled flag. An "S" (or "s") warns the user with the annul
                ' cause from column 2 but still loads the document.
                If recSet.Item(3) = "S" Then
                    Dim mensaje As Object
                    mensaje = recSet.Item(2)
                    MsgBox(aviso16 & mensaje, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            If tipo_consulta = "last_document" Then
                If IsDBNull(recSet.Item(12)) = False Then
                    ' The invoice date in column 12 wins, and the creation timestamp in column 1
                    ' is used only when it is null.
                    Lb_3.Text = Format(recSet.Item(12), "yyyy/MM/dd")
                Else
                    Lb_3.Text = Format(recSet.Item(1), "yyyy/MM/dd")
                End If
            Else
                If IsDBNull(recSet.Item(12)) = False Then
                    Lb_3.Text = Format(recSet.Item(12), "yyyy/MM/dd")
                Else
                    Lb_3.Text = Format(recSet.Item(1), "yyyy/MM/dd")
                End If
            End If
            TB_10.Text = recSet.Item(4)
            TB_2.Text = ""
            If tipo_consulta = "last_document" Then
                ' In the last-document path the number is unknown in advance, so the returned
                ' DOC_COMP is written back into TextBox52. The detail query below then binds that
                ' value as @camp1.
                TextBox52.Text = recSet.Item(11)
            End If
            CB_31.Text = recSet.Item(5)
            CB_30.Text = recSet.Item(6)
            NumBanco = recSet.Item(6)
            ' If the combo box does not keep the stored bank text and column 5 is zero, the stored
            ' bank is reported as removed.
            If CB_30.Text <> NumBanco And recSet.Item(5) = 0 Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If
            If IsDBNull(recSet.Item(7)) = False Then
                porc_iva = recSet.Item(7)
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2)
            If IsDBNull(recSet.Item(8)) = False Then
                val2 = recSet.Item(8)
            Else
                val2 = 0
            End If
            If IsDBNull(recSet.Item(9)) = False Then
                rte_fte = recSet.Item(9)
                TB_36.Text = FormatNumber(rte_fte, 2)
            Else
                rte_fte = 0
            End If
            If IsDBNull(recSet.Item(10)) = False Then
                rte_iva = recSet.Item(10)
                TB_37.Text = FormatNumber(rte_iva, 2)
            Else
                rte_iva = 0
                TB_37.Text = "0"
            End If
            If tipo_consulta = "last_document" Then
                If IsDBNull(recSet.Item(13)) = False Then
                    val10_dcto = recSet.Item(13)
                    TB_42.Text = FormatNumber(val10_dcto, 2)
                Else
                    val10_dcto = 0
                End If
            Else
                If IsDBNull(recSet.Item(13)) = False Then
                    val10_dcto = recSet.Item(13)
                    TB_42.Text = FormatNumber(val10_dcto, 2)
                Else
                    val10_dcto = 0
                End If
            End If
            ' TB_6 is filled here from the header's VALT2 before the detail loop, which can
            ' overwrite val2 with per-line values.
            TB_6.Text = FormatNumber(val2, 2)
            If IsDBNull(recSet.Item(14)) = False Then
                ' A null electronic-invoice flag from the company table defaults to "N".
                genera_fact_electr = recSet.Item(14)
            Else
                genera_fact_electr = "N"
            End If
            titulo_mail = recSet.Item(15)
            namefra_mail = recSet.Item(16)
            If IsDBNull(recSet.Item(17)) = False Then
                rte_ica = recSet.Item(17)
                TB_38.Text = FormatNumber(rte_ica, 2)
            Else
                rte_ica = 0
            End If
            vend_pedido = recSet.Item(18)
            ' Currency, exchange rate and freight arrive already defaulted by the SQL ISNULL calls
            ' to 'COP', 0 and 0.
            moneda_exp = recSet.Item(19)
            trm_valor = recSet.Item(20)
            TB_54.Text = FormatNumber(trm_valor, 2)
            flete_valor = recSet.Item(21)
            TB_55.Text = FormatNumber(flete_valor, 2)
            Lb_12.Text = recSet.Item(22)
            ' The header reader must be closed before the same connection runs the detail query,
            ' because only one open reader per connection is allowed here.
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' Lines come back in their saved ORDENPTOS order, with a missing order treated as 0.
            ' Each line is joined to cr_table5 for the product description.
            Sql.CommandText = "Select B7.APTO, B7.PTO, B7.VALOR1, CAST(B7.VALOR5 AS INTEGER), B7.VALOR7, A5.DESCR, DATO2, B7.VALOR2, B7.VALOR3, B7.VALOR4, B7.FECHA_ENTREGA, ISNULL(B7.IVA_PTO,0)" &
                              " from [cr_table7] A7, [cr_table7det] B7, [cr_table5] A5 WHERE A5.DOCUMENT = B7.PTO AND A5.COMPANY = A7.COMPANY AND A7.DOCUMENT = B7.DOCUMENT AND A7.DOC_COMP = @camp1 AND A7.COMPANY =  @camp3 AND IsNull([TIP_CONS],'') = @camp2 ORDER BY ISNULL(B7.ORDENPTOS,0) ASC"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Do While recSet.Read
                    ' The item text is a running row number: 1 for the first line, 2 for the next,
                    ' and so on.
                    Dim aLLx As New ListViewItem(rLbx_2.Items.Count + 1)

                    ' Only characters 6 to 15 of the product code are shown, trimmed. For example,
                    ' "ABCDE1234567890" becomes "1234567890".
                    c2 = Trim(Mid(recSet.Item(1), 6, 10))
                    aLLx.SubItems.Add(c2)
                    aLLx.SubItems.Add(recSet.Item(5))
                    ' The list view has two layouts. The wide one, with more than eight columns,
                    ' shows extra values, the delivery date and a computed total.
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = recSet.Item(7)
                        aLLx.SubItems.Add(FormatNumber(val1, 2))
                        fecha_pago = recSet.Item(10)
                        aLLx.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))
                        val2 = recSet.Item(8)
                        aLLx.SubItems.Add(FormatNumber(val2, 2))
                        val4 = recSet.Item(4)
                        aLLx.SubItems.Add(FormatNumber(val4, 2))
                        val3 = recSet.Item(9)
                        aLLx.SubItems.Add(FormatNumber(val3, 2))
                        val5 = recSet.Item(2)
                        val7 = recSet.Item(11)
                        aLLx.SubItems.Add(FormatNumber(val5, 2))
                        ' The line total is VALOR1 times VALOR7. For example, 3 × 2,500 gives
                        ' "7,500.00".
                        aLLx.SubItems.Add(FormatNumber(val5 * val4, 2))
                        aLLx.SubItems.Add(recSet.Item(3))
                        aLLx.SubItems.Add(val7)
                    Else
                        val4 = recSet.Item(4)
                        val5 = recSet.Item(2)
                        val7 = recSet.Item(11)
                        aLLx.SubItems.Add(FormatNumber(val4, 2))
                        aLLx.SubItems.Add(FormatNumber(val5, 2))
                        ' With tipo_ico "A" the total column repeats VALOR1 unchanged, and
                        ' otherwise it is VALOR7 × VALOR1.
                        If tipo_ico = "A" Then
                            aLLx.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            aLLx.SubItems.Add(FormatNumber(val4 * val5, 2))
                        End If
                        ' A visible TB_17 switches this column from the integer VALOR5 to DATO2.
                        If TB_17.Visible = True Then
                            aLLx.SubItems.Add(recSet.Item(6))
                        Else
                            aLLx.SubItems.Add(recSet.Item(3))
                        End If
                        aLLx.SubItems.Add(val7)
                    End If
                    rLbx_2.Items.Add(aLLx)
                Loop
            End If
        Else
            ' If no header is found, the number box is cleared and consec_id is set to 0, which
            ' suppresses the follow-up calls below.
            MsgBox(av_97, MsgBoxStyle.OkOnly)
            TextBox52.Text = ""
            consec_id = 0
        End If
        ' This closes whichever reader is still open: the header reader when nothing was found,
        ' otherwise the detail reader.
        recSet.Close()
        datConnection.Close()
        If consec_id > 0 Then
            ' These run only after the connection is closed, so they may open their own.
            call_Detalles()
            calcpaque()
        End If
        Exit Sub
Error_:
        ' The cleanup mirrors the normal path, so that the shared command, reader and connection
        ' can be reused after any failure.
        Sql.Parameters.Clear()
        If recSet IsNot Nothing AndAlso recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub

End Class
