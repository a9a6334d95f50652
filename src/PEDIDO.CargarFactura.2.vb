' Loads one saved document into the form: its header fields go into text boxes, labels and
' module-level variables, and its detail lines become rows of the rLbx_2 list view. A header query
' runs first; it is a stored procedure when tipo_consulta is "last_document", otherwise a select
' by document number, CB_39 type and company. The header reader must be closed before the detail
' query reuses the shared Sql command and datConnection. After both readers and the connection are
' closed, call_Detalles and calcpaque run only when consec_id is positive. Because of Option
' Compare Text, comparisons such as tipo_consulta = "last_document", the "S" flag and tipo_ico =
' "A" ignore letter case.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub call_fraInv()
        On Error GoTo ProcError
        tip_cons_llamado = CB_39.Text
        Call conexionppal()
        If tipo_consulta = "last_document" Then
            Sql.CommandText = "exec spProcedimiento108" & " @camp2, @camp3"
        Else
            ' The code below reads columns by ordinal position (0 to 22), so the order of this
            ' select list must not change.
            Sql.CommandText = "Select A.DOCUMENT, A.[NOW], A.[CAUSE ANNUL], A.[ANNUL], A.[OBSERV], A.[FORMA_PAGO], A.[CAMPO1], A.[VALT1], A.[VALT2], A.[VALT4], A.[VALT5], A.DOC_COMP, A.FECHA_FRA, A.DCTO, C.HAB_CysaRio, C.TITULO, C.NEIFRA, IsNull(A.RTE_ICA, 0) RTE_ICA, A.VENDEDOR, ISNULL(A.MONEDA, 'COP'), ISNULL(A.TRM, 0), ISNULL(A.FLETE, 0), A.CLIENTE from [cr_table7] A, [cr_table30] C WHERE A.DOC_COMP = @camp1 AND C.COMPANY = A.COMPANY AND A.TIP_CONS = C.TIP_CONS AND A.COMPANY = @camp3 AND IsNull(A.[TIP_CONS],'') = @camp2"
        End If
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after execution so that the detail query can add the same
        ' three names again on this shared command.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet.Item(0)

            ' A header whose column 3 is "S" only triggers a warning showing the text in column 2;
            ' loading carries on.
            If Not IsDBNull(recSet.Item(3)) Then
                If recSet.Item(3) = "S" Then
                    Dim respuesta = recSet.Item(2)
                    MsgBox(aviso16 & respuesta, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            If tipo_consulta = "last_document" Then
                If Not IsDBNull(recSet.Item(12)) Then
                    ' The date in column 12 is preferred, and column 1 is used only when it is
                    ' null.
                    Lb_3.Text = Format(recSet.Item(12), "yyyy/MM/dd")
                Else
                    Lb_3.Text = Format(recSet.Item(1), "yyyy/MM/dd")
                End If
            Else
                If Not IsDBNull(recSet.Item(12)) Then
                    Lb_3.Text = Format(recSet.Item(12), "yyyy/MM/dd")
                Else
                    Lb_3.Text = Format(recSet.Item(1), "yyyy/MM/dd")
                End If
            End If

            TB_10.Text = recSet.Item(4)
            TB_2.Text = ""
            'para poder actualizar los pedidos
            If tipo_consulta = "last_document" Then
                ' In "last_document" mode TextBox52 takes column 11 from the result, and this
                ' value then feeds @camp1 in the detail query.
                TextBox52.Text = recSet.Item(11)
            End If
            'HASTA AQUI
            CB_31.Text = recSet.Item(5)
            CB_30.Text = recSet.Item(6)
            NumBanco = recSet.Item(6)

            If (CB_30.Text <> NumBanco) And recSet.Item(5) = 0 Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If

            If Not IsDBNull(recSet.Item(7)) Then
                porc_iva = recSet.Item(7)
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2)

            If Not IsDBNull(recSet.Item(8)) Then
                val2 = recSet.Item(8)
            Else
                val2 = 0
            End If

            ' When the value is null, TB_36 is reset to "0", like TB_37 below.
            If Not IsDBNull(recSet.Item(9)) Then
                rte_fte = recSet.Item(9)
                TB_36.Text = FormatNumber(rte_fte, 2)
            Else
                rte_fte = 0
                TB_36.Text = "0"
            End If

            If Not IsDBNull(recSet.Item(10)) Then
                rte_iva = recSet.Item(10)
                TB_37.Text = FormatNumber(rte_iva, 2)
            Else
                rte_iva = 0
                TB_37.Text = "0"
            End If

            If tipo_consulta = "last_document" Then
                If Not IsDBNull(recSet.Item(13)) Then
                    val10_dcto = recSet.Item(13)
                    ' TB_42 is written only when the value exists, so on null it keeps its earlier
                    ' text; TB_38 works the same way.
                    TB_42.Text = FormatNumber(val10_dcto, 2)
                Else
                    val10_dcto = 0
                End If
            Else
                If Not IsDBNull(recSet.Item(13)) Then
                    val10_dcto = recSet.Item(13)
                    TB_42.Text = FormatNumber(val10_dcto, 2)
                Else
                    val10_dcto = 0
                End If
            End If
            ' TB_6 is filled here, before the detail loop, because the wide-column branch below
            ' overwrites val2 for each line.
            TB_6.Text = FormatNumber(val2, 2)

            If Not IsDBNull(recSet.Item(14)) Then
                genera_fact_electr = recSet.Item(14)
            Else
                ' An absent value is treated as "N".
                genera_fact_electr = "N"
            End If

            titulo_mail = recSet.Item(15)
            namefra_mail = recSet.Item(16)

            If Not IsDBNull(recSet.Item(17)) Then
                rte_ica = recSet.Item(17)
                TB_38.Text = FormatNumber(rte_ica, 2)
            Else
                rte_ica = 0
            End If

            vend_pedido = recSet.Item(18)

            ' Columns 19 to 21 are wrapped in ISNULL in the query, so they default to 'COP', 0 and
            ' 0.
            moneda_exp = recSet.Item(19)
            trm_valor = recSet.Item(20)
            TB_54.Text = FormatNumber(trm_valor, 2)
            flete_valor = recSet.Item(21)
            TB_55.Text = FormatNumber(flete_valor, 2)
            Lb_12.Text = recSet.Item(22)
            ' The header reader must close before the command runs again, since the connection
            ' carries only one open reader here.
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' Lines are sorted by ORDENPTOS, and a null value counts as 0, so those lines come
            ' first.
            Sql.CommandText = "Select B7.APTO, B7.PTO, B7.VALOR1, CAST(B7.VALOR5 AS INTEGER), B7.VALOR7, A5.DESCR, DATO2, B7.VALOR2, B7.VALOR3, B7.VALOR4, B7.FECHA_ENTREGA, ISNULL(B7.IVA_PTO,0) from [cr_table7] A7, [cr_table7det] B7, [cr_table5] A5 WHERE A5.DOCUMENT = B7.PTO AND A5.COMPANY = A7.COMPANY AND A7.DOCUMENT = B7.DOCUMENT AND A7.DOC_COMP = @camp1 AND A7.COMPANY = @camp3 AND IsNull([TIP_CONS],'') = @camp2 ORDER BY ISNULL(B7.ORDENPTOS,0) ASC"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read
                    ' The item text is a running row number: the third line read gets "3".
                    Dim Lts As New ListViewItem(rLbx_2.Items.Count + 1)
                    ' Takes up to ten characters starting at position 6 of PTO. For example,
                    ' "ABCD-XYZ123" gives "XYZ123".
                    c2 = Trim(Mid(recSet.Item(1), 6, 10))
                    Lts.SubItems.Add(c2)
                    Lts.SubItems.Add(recSet.Item(5))

                    ' The layout depends on the list's column count. More than 8 columns gets the
                    ' wide set with date and extra values; otherwise only quantity, value and a
                    ' total are shown.
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = recSet.Item(7)
                        Lts.SubItems.Add(FormatNumber(val1, 2))
                        fecha_pago = recSet.Item(10)
                        Lts.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))

                        val2 = recSet.Item(8)
                        Lts.SubItems.Add(FormatNumber(val2, 2))
                        val4 = recSet.Item(4)
                        Lts.SubItems.Add(FormatNumber(val4, 2))
                        val3 = recSet.Item(9)
                        Lts.SubItems.Add(FormatNumber(val3, 2))
                        val5 = recSet.Item(2)
                        val7 = recSet.Item(11)
                        Lts.SubItems.Add(FormatNumber(val5, 2))
                        ' The product of value 2 and value 4 is shown. For example, 2.5 and 4 give
                        ' "10.00".
                        Lts.SubItems.Add(FormatNumber(val5 * val4, 2))
                        Lts.SubItems.Add(recSet.Item(3))
                        Lts.SubItems.Add(val7)
                    Else
                        val4 = recSet.Item(4)
                        val5 = recSet.Item(2)
                        val7 = recSet.Item(11)

                        Lts.SubItems.Add(FormatNumber(val4, 2))
                        Lts.SubItems.Add(FormatNumber(val5, 2))
                        ' When tipo_ico is "A", the total column shows the value itself instead of
                        ' value times quantity.
                        If tipo_ico = "A" Then
                            Lts.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            Lts.SubItems.Add(FormatNumber(val4 * val5, 2))
                        End If

                        ' The column shown depends on TB_17 being visible: DATO2 when it is,
                        ' otherwise the integer cast of VALOR5.
                        If TB_17.Visible = True Then
                            Lts.SubItems.Add(recSet.Item(6))
                        Else
                            Lts.SubItems.Add(recSet.Item(3))
                        End If

                        Lts.SubItems.Add(val7)
                    End If
                    rLbx_2.Items.Add(Lts)
                Loop
            End If
        Else
            ' When no header row exists, the message is shown and TextBox52 is cleared. consec_id
            ' is left with whatever value it held before.
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        ' This closes the header reader when no row was found, or the detail reader otherwise.
        recSet.Close()
        datConnection.Close()

        If consec_id > 0 Then
            Call call_Detalles()
            Call calcpaque()
        End If

        Exit Sub

ProcError:
        ' The error path repeats the cleanup, so the shared command, reader and connection are
        ' left ready for the next call.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
