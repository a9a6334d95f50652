' When focus leaves TB_8, a numeric entry is stored in val4, shown with two decimals, and used to
' add a row to the rLbx_2 list or to rewrite its selected row. The row layout is chosen by
' nameform, the list's column count, and which boxes are filled or disabled. An empty indexlistv
' means append; any other value means edit the selected row. Prices, percentages and dates come
' from shared fields (val5, val1, dcto_ccial, val8, numero4_IVA, fecha_pago) that other code must
' set first. Each list branch resets indexlistv, calls calcpaque and exits, so only the first
' matching branch runs, and Option Compare Text makes comparisons such as nameform = "PEDIDO"
' case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub TB_8_Leave(sender As Object, e As EventArgs) Handles TB_8.Leave
        ' An empty box is ignored silently, so leaving TB_8 blank changes neither val4 nor the
        ' list.
        If TB_8.Text <> "" Then
            If IsNumeric(TB_8.Text) Then
                val4 = TB_8.Text
                ' The box is rewritten from val4 rather than from the raw text, so an entry of 3
                ' reads back as 3.00 in the current culture's number format.
                TB_8.Text = FormatNumber(val4, 2)
                ' This PEDIDO layout needs a product code, a description in TB_16 and a disabled
                ' TB_9. Its rows hold number, code, description, quantity (val4), val5, line total
                ' and numero4_IVA.
                If nameform = "PEDIDO" And tipoemp = "RES" And codeProd <> "" And TB_16.Text <> "" And TB_9.Enabled = False Then
                    If indexlistv = "" Then
                        ' The first column is one more than the current row count, so the third
                        ' row added shows 3.
                        Dim itm As New ListViewItem(rLbx_2.Items.Count + 1)
                        itm.SubItems.Add(codeProd)
                        itm.SubItems.Add(TB_16.Text)
                        itm.SubItems.Add(FormatNumber(val4, 2))
                        itm.SubItems.Add(FormatNumber(val5, 2))
                        ' The unit value takes the two percentage discounts one after the other.
                        ' For example, val5 = 100, dcto_ccial = 10 and val1 = 5 give 100 × 0.90 ×
                        ' 0.95 = 85.5, and a quantity of 2 gives a total of 171.00.
                        Dim val7 = val5 * (1 - (dcto_ccial / 100)) * (1 - (val1 / 100)) : itm.SubItems.Add(FormatNumber(val7 * val4, 2))
                        itm.SubItems.Add(FormatNumber(numero4_IVA, 2))
                        rLbx_2.Items.Add(itm) : rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        TB_16.Text = "" : TB_17.Text = "" : TB_5.Text = "" : TB_8.Text = "" : TB_9.Text = "" : codeProd = ""
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val4, 2)
                            ' In this layout, subitem 5 is the line total; only quantity and total
                            ' are refreshed, and the val5 column keeps its earlier value.
                            Dim val7 = val5 * (1 - (dcto_ccial / 100)) * (1 - (val1 / 100)) : rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val7 * val4, 2)
                            codeProd = "" : TB_16.Text = "" : TB_17.Text = "" : TB_5.Text = "" : TB_8.Text = "" : TB_9.Text = "" : codeProd = ""
                        End If
                    End If
                    ' The Exit Sub matters because a PEDIDO entry could also satisfy the
                    ' wider-layout test below and would otherwise be handled twice.
                    indexlistv = "" : calcpaque() : TB_16.Focus() : Exit Sub
                End If
                ' The wider PEDIDO layout, with more than 8 columns, needs TB_4 and TB_5 filled.
                ' Its columns are number, code, description, dcto_ccial, payment date, val1,
                ' quantity, val5, discounted unit value and total.
                If nameform = "PEDIDO" And rLbx_2.Columns.Count > 8 And TB_4.Text <> "" And TB_5.Text <> "" And TB_9.Enabled = False Then
                    If indexlistv = "" Then
                        Dim itm As New ListViewItem(rLbx_2.Items.Count + 1)
                        itm.SubItems.Add(codeProd)
                        itm.SubItems.Add(TB_16.Text)
                        itm.SubItems.Add(FormatNumber(dcto_ccial, 2))
                        ' CDate raises an exception if fecha_pago cannot be read as a date; the
                        ' yyyy-MM-dd text keeps the column culture-independent.
                        itm.SubItems.Add(Format(CDate(fecha_pago), "yyyy-MM-dd"))
                        itm.SubItems.Add(FormatNumber(val1, 2))
                        itm.SubItems.Add(FormatNumber(val4, 2))
                        itm.SubItems.Add(FormatNumber(val5, 2))
                        Dim val7 = val5 * (1 - (dcto_ccial / 100)) * (1 - (val1 / 100)) : itm.SubItems.Add(FormatNumber(val7, 2))
                        itm.SubItems.Add(FormatNumber(val7 * val4, 2))
                        rLbx_2.Items.Add(itm) : rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        TB_16.Text = "" : TB_17.Text = "" : TB_5.Text = "" : TB_8.Text = "" : TB_9.Text = "" : codeProd = ""
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(dcto_ccial, 2)
                            rLbx_2.SelectedItems(0).SubItems(4).Text = Format(CDate(fecha_pago), "yyyy-MM-dd")
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val1, 2)
                            rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val5, 2)
                            ' Both the net unit value (subitem 8) and the total (subitem 9) are
                            ' recomputed from the current val5, dcto_ccial and val1, not from the
                            ' values already in the row.
                            Dim val7 = val5 * (1 - (dcto_ccial / 100)) * (1 - (val1 / 100)) : rLbx_2.SelectedItems(0).SubItems(8).Text = FormatNumber(val7, 2)
                            rLbx_2.SelectedItems(0).SubItems(9).Text = FormatNumber(val7 * val4, 2)
                            codeProd = "" : TB_16.Text = "" : TB_17.Text = "" : TB_5.Text = "" : TB_8.Text = "" : TB_9.Text = ""
                        End If
                    End If
                    indexlistv = "" : calcpaque() : TB_16.Focus() : Exit Sub
                End If
                ' This FACTURA branch copies a row from the selection in rLbx_1, which must exist
                ' for SelectedItems(0) to work. Only the quantity and the total come from this
                ' handler.
                If nameform = "FACTURA" And rLbx_2.Columns.Count > 8 Then
                    If indexlistv = "" Then
                        Dim itm As New ListViewItem(rLbx_2.Items.Count + 1)
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(1).Text)
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(2).Text)
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(3).Text)
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(4).Text)
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(5).Text)
                        itm.SubItems.Add(FormatNumber(val4, 2))
                        ' val1 and val5 are overwritten from the source row's columns 5 and 7, so
                        ' the total uses that row's discount and price; these fields keep those
                        ' values afterwards.
                        val1 = rLbx_1.SelectedItems(0).SubItems(5).Text
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(7).Text)
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(8).Text)
                        val5 = rLbx_1.SelectedItems(0).SubItems(7).Text
                        Dim val7 = val5 * (1 - (dcto_ccial / 100)) * (1 - (val1 / 100))
                        itm.SubItems.Add(FormatNumber(val7 * val4, 2))
                        itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(10).Text)
                        ' Source column 12 is copied only when rLbx_2 has more than 11 columns,
                        ' keeping the row width equal to the list's column count.
                        If rLbx_2.Columns.Count > 11 Then itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(12).Text)
                        rLbx_2.Items.Add(itm) : rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val5, 2)
                            Dim val7 = val5 * (1 - (dcto_ccial / 100)) * (1 - (val1 / 100))
                            rLbx_2.SelectedItems(0).SubItems(8).Text = FormatNumber(val7, 2)
                            rLbx_2.SelectedItems(0).SubItems(9).Text = FormatNumber(val7 * val4, 2)
                        End If
                    End If
                    ' Unlike the other branches, this one does not return focus to TB_16.
                    codeProd = "" : TB_16.Text = "" : TB_17.Text = "" : TB_5.Text = "" : TB_8.Text = "" : TB_9.Text = "" : indexlistv = "" : calcpaque() : Exit Sub
                End If
                ' This branch is reached for FACTURA only when the list has 8 columns or fewer,
                ' because the wider layout already exited above.
                If nameform = "FACTURA" And TB_9.Enabled = False Then
                    If indexlistv = "" Then
                        Dim itm As New ListViewItem(rLbx_2.Items.Count + 1)
                        itm.SubItems.Add(codeProd)
                        itm.SubItems.Add(TB_16.Text)
                        ' With tipo_ico "A" and TB_8 disabled, val4 acts as a percentage markup on
                        ' val5 and is kept in val8 for later edits. For val5 = 200, 10 gives
                        ' 220.00, while −10 gives 200 / 0.9 = 222.22.
                        If tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = False Then
                            val8 = val4
                            If val4 < 0 Then
                                itm.SubItems.Add(FormatNumber(val5 / (1 + val4 / 100), 2))
                            Else
                                itm.SubItems.Add(FormatNumber(val5 * (1 + val4 / 100), 2))
                            End If
                        ElseIf tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = True Then
                            itm.SubItems.Add(FormatNumber(val4, 2))
                        ElseIf tipo_ico = "A" And nameform = "COMPRA" Then
                            val8 = val4
                            itm.SubItems.Add(FormatNumber(val4, 2))
                        Else
                            itm.SubItems.Add(FormatNumber(val4, 2))
                        End If
                        itm.SubItems.Add(FormatNumber(val5, 2))
                        ' For tipo_ico "A", the total column repeats val5 instead of multiplying
                        ' by val4, since val4 was a percentage there, not a quantity.
                        If tipo_ico = "A" Then
                            itm.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            itm.SubItems.Add(FormatNumber(val5 * val4, 2))
                        End If
                        ' Exactly one value is added here for FACTURA, so numero4_IVA always lands
                        ' in subitem 7.
                        If TB_17.Visible = True Then
                            itm.SubItems.Add(TB_17.Text)
                        ElseIf nameform = "FACTURA" Then
                            itm.SubItems.Add(CStr(0))
                        End If

                        itm.SubItems.Add(CStr(numero4_IVA))
                        rLbx_2.Items.Add(itm) : rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        codeProd = "" : TB_16.Text = "" : TB_17.Text = "" : TB_8.Text = "" : TB_9.Text = ""
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            If tipo_ico = "A" And nameform = "FACTURA" Then
                                ' An edit recomputes the price from val8, the percentage saved
                                ' when a row was last added, not from the newly entered val4.
                                rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(If(val8 < 0, val5 / (1 + val8 / 100), val5 * (1 + val8 / 100)), 2)
                            ElseIf tipo_ico = "A" And nameform = "COMPRA" Then
                                rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val4, 2)
                            Else
                                rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val4, 2)
                            End If
                            rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val5, 2)
                            If tipo_ico = "A" Then
                                rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val5, 2)
                            Else
                                rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val5 * val4, 2)
                            End If
                            If TB_17.Visible = True Then
                                rLbx_2.SelectedItems(0).SubItems(6).Text = TB_17.Text
                            End If
                            codeProd = "" : TB_16.Text = "" : TB_17.Text = "" : TB_8.Text = "" : TB_9.Text = ""
                        End If
                    End If
                    indexlistv = "" : calcpaque() : TB_16.Focus() : Exit Sub
                End If
                If nameform = "FACTURA" And rLbx_2.Columns.Count > 8 Then
                    If indexlistv <> "" Then
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val5, 2)
                            Dim val7 = val5 * (1 - (dcto_ccial / 100)) * (1 - (val1 / 100))
                            rLbx_2.SelectedItems(0).SubItems(8).Text = FormatNumber(val7, 2)
                            rLbx_2.SelectedItems(0).SubItems(9).Text = FormatNumber(val7 * val4, 2)
                            codeProd = "" : TB_16.Text = "" : TB_17.Text = "" : TB_5.Text = "" : TB_8.Text = "" : TB_9.Text = ""

                        End If
                    End If
                    indexlistv = "" : calcpaque() : TB_16.Focus() : Exit Sub
                End If
                ' Purchase-order rows hold number, code, description, quantity, unit price, total,
                ' supplier and inventory.
                If nameform = "O_COMPRA" Then
                    If indexlistv = "" Then
                        Dim itm2 As New ListViewItem(rLbx_2.Items.Count + 1)
                        itm2.SubItems.Add(codeProd)
                        itm2.SubItems.Add(TB_16.Text)
                        itm2.SubItems.Add(FormatNumber(val4, 2)) ' cantidad
                        ' Last_query must run before the next lines, because they read
                        ' precio_funt, supplier_funct and invent_funt right after it for this
                        ' code.
                        Last_query(codeProd)
                        itm2.SubItems.Add(FormatNumber(precio_funt, 2))
                        itm2.SubItems.Add(FormatNumber(precio_funt * val4, 2))
                        itm2.SubItems.Add(supplier_funct)
                        itm2.SubItems.Add(FormatNumber(invent_funt, 2))
                        rLbx_2.Items.Add(itm2) : rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        ' Only code, description and quantity are cleared, since this layout does
                        ' not use TB_5, TB_9 or TB_17.
                        codeProd = "" : TB_16.Text = "" : TB_8.Text = ""
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val4, 2)
                            Last_query(codeProd)
                            rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(precio_funt, 2)
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(precio_funt * val4, 2)
                            rLbx_2.SelectedItems(0).SubItems(6).Text = supplier_funct
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(invent_funt, 2)
                            codeProd = "" : TB_16.Text = "" : TB_8.Text = ""
                        End If
                    End If
                    indexlistv = "" : calcpaque() : TB_16.Focus() : Exit Sub
                End If
                ' For NUEVO_GASTO, the value is only stored and formatted, and focus moves on to
                ' TB_9 with no list change.
                If nameform = "NUEVO_GASTO" Then TB_9.Focus() : Exit Sub
            Else
                ' A non-numeric entry shows the av_111 message and is erased, so it is never kept
                ' in val4.
                MessageBox.Show(av_111) : TB_8.Text = ""
            End If
        End If
    End Sub

End Class
