' Loads a pending order into the PEDIDO form by its document number, then passes the amount due to
' the CASH form. call_PedPend reads the number from TB_41 and may look up the order's salesperson.
' It builds the detail query from report configuration rows, fills rLbx_2 and the header controls
' from the result, then runs call_Detalles and calcpaque. When CB_31 holds "0", cash_move derives
' the discount, subtotal, VAT and withholdings from valtotal, porc_iva and val10_dcto. Option
' Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub call_PedPend()
        Dim sw1 As Integer
        Dim tdcto As String
        On Error GoTo e0

        ' An empty document number stops the method before any connection is opened.
        If TB_41.Text = "" Then Exit Sub

        conexionppal()

        ' Because of Option Compare Text, "pedido" or "Order" also match.
        If rLb_41.Text = "PEDIDO" Or rLb_41.Text = "ORDER" Then
            ' The salesperson row is matched by the first two characters of the user's mail, and
            ' the fixed support address is left out. If nothing matches, vend_pedido and TB_52
            ' keep their earlier values.
            Sql.CommandText = "Select TOP 1 A.VENDEDOR, B.[NAME] from cr_table22 A, cr_table2 B WHERE A.COMPANY = B.COMPANY AND SUBSTRING(B.MAIL,1,2) = A.VENDEDOR AND A.COMPANY = '" & codempresa & "' AND B.MAIL <> 'soporte@pos-vendor.example' AND A.DOC_COMP = @doc_comp"
            Sql.Parameters.Clear()
            ' CDec throws on non-numeric text, which sends control to the e0 handler.
            Sql.Parameters.AddWithValue("@doc_comp", CDec(TB_41.Text))
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                recSet.Read()
                vend_pedido = recSet.Item(0)
                TB_52.Text = recSet.Item(1)
            End If
            recSet.Close()
            Sql.Parameters.Clear()
        End If

        rLbx_1.Items.Clear()

        ' The detail query is stored as configuration rows. The first row supplies the tables,
        ' criteria and ORDER BY text. Every row, sorted by ORDER_REPORT, adds one selected field.
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 " & _
            "WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' AND A1.NAME = '" & codempresa & "rLbx_1FACTURA' AND A1.NAME = A2.NAME " & _
            " ORDER BY A2.ORDER_REPORT ASC"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        If recSet.HasRows Then
            recSet.Read()
            orderbyfin = recSet.Item(2)
            campos = recSet.Item(3)
            ' Restaurant companies ("RES") filter on B22.DATO1, and all others filter on
            ' A22.DOC_COMP. Both use the same @doc_comp parameter.
            If tipoemp = "RES" Then
                consultaini = " " + recSet.Item(0) + " " + recSet.Item(1) + " AND B22.DATO1 = @doc_comp"
            Else
                consultaini = " " + recSet.Item(0) + " " + recSet.Item(1) + " AND A22.DOC_COMP = @doc_comp"
            End If
            ' The first row's field was already taken above, so this loop only appends the fields
            ' of the remaining rows.
            While recSet.Read()
                campos = campos + ", " + recSet.Item(3)
            End While
        End If
        recSet.Close()
        ' The pieces are joined with no extra spaces, so the stored text must carry its own
        ' spacing, except the leading space added to consultaini.
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@doc_comp", CDec(TB_41.Text))
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then

            Dim TotReg As Integer
            TotReg = 0
            While recSet.Read

                ' This only holds on the first row, because after each row sw1 equals FieldCount.
                ' If the order in column 6 (column 10 in the wide layout) differs from the one
                ' shown, the old lines are cleared. Otherwise the new lines are appended.
                If sw1 = 0 And TotReg = 0 Then
                    Dim colPed As Integer = 6
                    ' A list with more than 8 columns uses the wide layout, in which the order
                    ' number moves from field 6 to field 10.
                    If rLbx_2.Columns.Count > 8 Then colPed = 10
                    If Lb_12.Text <> recSet.Item(colPed) Then
                        Lb_12.Text = ""
                        rLbx_2.Items.Clear()
                    End If
                End If

                ' Each item's text is its running row number, starting at 1. The fields then
                ' follow as subitems.
                Dim rtItems As New ListViewItem(TotReg + 1)
                sw1 = 0
                While sw1 <> recSet.FieldCount
                    ' Fields sent to header controls are not added as subitems. Those controls are
                    ' overwritten on every row, so the last row's values remain.
                    If rLbx_2.Columns.Count > 8 Then
                        If sw1 = 2 Or sw1 = 4 Or sw1 = 5 Or sw1 = 6 Or sw1 = 7 Or sw1 = 8 Then
                            rtItems.SubItems.Add(FormatNumber(recSet.Item(sw1), 2))
                        ElseIf sw1 = 3 Then
                            rtItems.SubItems.Add(Format(recSet.Item(sw1), "yyyy-MM-dd"))
                        ElseIf sw1 = 10 Then
                            Lb_12.Text = recSet.Item(sw1)
                        ElseIf sw1 = 11 Then
                            CB_31.Text = recSet.Item(sw1)
                        ElseIf sw1 = 12 Then
                            TB_10.Text = recSet.Item(sw1)
                        ElseIf sw1 = 13 Then
                            CB_32.Text = recSet.Item(sw1)
                        Else
                            rtItems.SubItems.Add(recSet.Item(sw1))
                        End If
                    Else
                        If sw1 = 2 Or sw1 = 3 Or sw1 = 4 Then
                            rtItems.SubItems.Add(FormatNumber(recSet.Item(sw1), 2))
                        ElseIf sw1 = 6 Then
                            Lb_12.Text = recSet.Item(sw1)
                        ElseIf sw1 = 7 Then
                            CB_31.Text = recSet.Item(sw1)
                        ElseIf sw1 = 8 Then
                            TB_10.Text = recSet.Item(sw1)
                        ElseIf sw1 = 9 Then
                            ' When the second flag character of ParametrosAndroid is "1", field 9
                            ' is shown as a column. Otherwise it sets the VAT percentage for the
                            ' whole order.
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                rtItems.SubItems.Add(FormatNumber(recSet.Item(sw1), 2))
                            Else
                                TB_7.Text = recSet.Item(sw1)
                                porc_iva = TB_7.Text
                            End If
                        ElseIf sw1 = 10 Then
                            tdcto = recSet.Item(sw1)
                        ElseIf sw1 = 11 Then
                            ' tdcto and val10_dcto are taken from the last row read.
                            val10_dcto = recSet.Item(sw1)
                        Else
                            rtItems.SubItems.Add(recSet.Item(sw1))
                        End If

                    End If
                    sw1 = sw1 + 1
                End While

                rLbx_2.Items.Add(rtItems)
                TotReg = TotReg + 1

            End While

            TB_42.Text = FormatNumber(val10_dcto, 2)

            ' tdcto starts as Nothing, which VB treats as equal to "". If field 10 never appears,
            ' bandTipoConse becomes False.
            If tdcto <> "" Then
                bandTipoConse = True
                CB_39.Text = tdcto
            Else
                bandTipoConse = False
            End If
        End If

        recSet.Close()
        datConnection.Close()

        ' TB_7.Text is converted to a number for this comparison, so non-numeric text raises an
        ' error and jumps to e0.
        If TB_7.Text > 0 And TB_7.Visible = True Then
            If nameform = "FACTURA" Then
                calcpaque()
            End If
        End If

        ' Lb_12 is filled only when a result row carried the order number. An empty label means no
        ' order was loaded, so the form is cleared.
        If Lb_12.Text <> "" Then
            call_Detalles()
            ' Outside FACTURA, or with a zero rate, the VAT and tip rates are reset to 0 before
            ' calcpaque recomputes the totals.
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
            ' Only orders whose CB_31 value is "0" open the cash screen straight away.
            If CB_31.Text = "0" Then
                cash_move()
            End If
        Else
            If tipoemp = "RES" Then
                MessageBox.Show(av_96)
            Else
                MessageBox.Show(av_125)
            End If
            limpiar()
        End If
        Exit Sub
' The handler releases the shared command, reader and connection so the next call starts clean,
' then shows the error text.
e0:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub

    Private Sub cash_move()
        Dim dcto_App As Double
        Dim subt_App As Double


        ' With the third flag character set to "1", valtotal is treated as including VAT. For
        ' example, 119 at 19% gives a base of 100, and a 10% discount then gives 10.
        If Mid(ParametrosAndroid, 3, 1) = "1" Then
            dcto_App = (valtotal / (1 + porc_iva / 100)) * val10_dcto / 100
        Else
            dcto_App = valtotal * val10_dcto / 100
        End If
        Lb_42.Text = FormatNumber(dcto_App, 2)

        If Mid(ParametrosAndroid, 3, 1) = "1" Then
            subt_App = (valtotal / (1 + porc_iva / 100)) * (1 - (val10_dcto / 100))
        Else
            subt_App = valtotal * (1 - (val10_dcto / 100))
        End If
        Lb_43.Text = FormatNumber(subt_App, 2)

        ' In the VAT-inclusive mode with the second flag also set, total_IVA is used as it already
        ' stands and pagtotal is left unchanged here.
        If Mid(ParametrosAndroid, 3, 1) = "1" Then
            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                Lb_13.Text = FormatNumber(valtotal - total_IVA, 2)
            Else
                ' Continuing the example, a subtotal of 90 at 19% gives VAT of 17.10 and a payable
                ' amount of 107.10.
                total_IVA = subt_App * porc_iva / 100
                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(valtotal / (1 + porc_iva / 100), 2)
                pagtotal = subt_App + total_IVA
                Lb_15.Text = FormatNumber(pagtotal, 2)
            End If
        Else
            total_IVA = subt_App * porc_iva / 100
            Lb_18.Text = FormatNumber(total_IVA, 2)
            Lb_13.Text = FormatNumber(valtotal, 2)
            pagtotal = subt_App + total_IVA
            ' When TB_37 shows "S", a VAT withholding of 15% of the VAT is applied. For example,
            ' 90 × 0.19 × 0.15 = 2.565.
            If TB_37.Text = "S" And TB_37.Visible = True Then
                valor_rte_iva = (subt_App) * (porc_iva / 100) * (15 / 100)
            Else
                valor_rte_iva = 0
            End If
            ' This value replaces the one set a few lines above. With subtotal 90, 19% VAT,
            ' rte_fte 2.5 and the withholding applied, it gives 107.10 − 2.25 − 2.565 = 102.285.
            pagtotal = (subt_App * (1 + (porc_iva / 100))) - (subt_App * rte_fte / 100) - (valor_rte_iva)
            Lb_15.Text = FormatNumber(pagtotal, 2)
        End If

        ' CASH receives the total as formatted text rounded to two decimals.
        CASH.valor_total = FormatNumber(pagtotal, 2)
        CASH.Show()
    End Sub
End Class
