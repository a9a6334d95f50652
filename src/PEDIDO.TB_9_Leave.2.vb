' Turns the amount typed into TB_9 into a row in the rLbx_2 list view, or writes it into the
' selected row, when the box loses focus. The form's mode in nameform picks the branch, and each
' branch has its own column layout built from shared form-level values (val1 to val8, codeProd,
' porc_iva, numero4_IVA, fecha_pago). An empty indexlistv means "add a new row"; otherwise the
' branch edits the selected row. After a change, most branches clear the entry boxes, reset
' indexlistv, call calcpaque and move focus to the next input. Option Compare Text makes every
' nameform and hpm2 comparison case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports System.Math
Imports System.Object
Imports generaxml_data
Imports ClosedXML.Excel
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The mode checks run in order and each matching block ends with Exit Sub, so at most one
    ''' block acts. A mode that matches no block, such as PEDIDO with an empty codeProd or a zero
    ''' amount, only gets the two-decimal reformatting of TB_9. With COBRO or PAGO and TB_22
    ''' visible, nothing after the formatting applies either, because "PAGO" does not equal "PAGO2".
    ''' </summary>
    Private Sub TB_9_Leave(sender As Object, e As System.EventArgs) Handles TB_9.Leave
        ' Leaving the box blank does nothing at all, so tabbing through an empty TB_9 never adds
        ' or changes a row.
        If TB_9.Text <> "" Then
            If IsNumeric(TB_9.Text) Then
                ' The numeric value is kept in val5 before the text is reformatted, so every later
                ' branch works from val5 and not from the formatted text.
                val5 = TB_9.Text
                ' The omitted FormatNumber arguments use the regional defaults for leading zero,
                ' parentheses and digit grouping. Under a locale with comma grouping, "1234.5"
                ' becomes "1,234.50".
                TB_9.Text = FormatNumber(val5, 2, , , )
                If (nameform = "COBRO" Or nameform = "PAGO") And TB_22.Visible = False Then
                    ' This adds a row only when the user is not editing and an item is picked in
                    ' rLbx_1. Column 0 is the running row number (three existing rows give "4").
                    ' Column 1 is subitem 1 of the picked item and column 7 is its subitem 7.
                    ' Columns 2 to 6 hold val1, val2, porc_iva, val4 and val5.
                    If indexlistv = "" And rLbx_1.SelectedItems.Count > 0 Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(1).Text)
                        lisview.SubItems.Add(FormatNumber(val1, 2))
                        lisview.SubItems.Add(FormatNumber(val2, 2))
                        lisview.SubItems.Add(FormatNumber(porc_iva, 2))
                        lisview.SubItems.Add(FormatNumber(val4, 2))
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        lisview.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(7).Text)
                        rLbx_2.Items.Add(lisview)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' This runs whenever the add condition failed and rLbx_2 has a selection,
                        ' even with indexlistv empty. Only columns 2 to 6 are rewritten, so the
                        ' identifying columns 1 and 7 from rLbx_1 stay as they were.
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = FormatNumber(val1, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val2, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = FormatNumber(porc_iva, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(6).Text = FormatNumber(val5, 2)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    ElseIf indexlistv = "" And rLbx_1.SelectedItems.Count = 0 And Lb_15.Text <> "" Then
                        ' This is reached only when nothing is selected in either list and Lb_15
                        ' has text. The confirmed row gets 0 in column 1 and no column 7, so it is
                        ' one subitem shorter than rows added from rLbx_1.
                        Mensaje = av_141
                        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                        Título = av_142
                        Respuesta = MsgBox(Mensaje, Estilo, Título)
                        If Respuesta = vbYes Then
                            Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                            lisview.SubItems.Add(0)
                            lisview.SubItems.Add(FormatNumber(val1, 2))
                            lisview.SubItems.Add(FormatNumber(val2, 2))
                            lisview.SubItems.Add(FormatNumber(porc_iva, 2))
                            lisview.SubItems.Add(FormatNumber(val4, 2))
                            lisview.SubItems.Add(FormatNumber(val5, 2))
                            rLbx_2.Items.Add(lisview)
                            Lb_12.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_7.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                        End If
                    End If
                    ' indexlistv is reset and calcpaque runs even when no row changed, for example
                    ' after answering No or when neither list had a selection.
                    indexlistv = ""
                    calcpaque()
                    rLbx_1.Focus()
                    Exit Sub
                End If
                If nameform = "PAGO2" Then
                    ' In PAGO2 the choice between adding and editing depends only on indexlistv,
                    ' not on any rLbx_1 selection. The row layout is 1 date, 2 Lb_15, 3 TB_14, 4
                    ' Lb_12, 5 TB_16, 6 TB_6, 7 porc_iva, 8 val4, 9 val5.
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        ' The "yyyy-MM-dd" pattern writes a four-digit year, a two-digit month and
                        ' a two-digit day, so the dates in this column sort correctly as text.
                        lisview.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))
                        lisview.SubItems.Add(Lb_15.Text)
                        lisview.SubItems.Add(TB_14.Text)
                        lisview.SubItems.Add(Lb_12.Text)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(TB_6.Text)
                        lisview.SubItems.Add(FormatNumber(porc_iva, 2))
                        lisview.SubItems.Add(FormatNumber(val4, 2))
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(lisview)
                        Lb_12.Text = ""
                        Lb_15.Text = ""
                        TB_4.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_14.Text = ""
                        TB_16.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' The edit branch rewrites columns 1 to 9 in the same positions the add
                        ' branch created them, so a row keeps one consistent layout however often
                        ' it is edited.
                        rLbx_2.SelectedItems.Item(0).SubItems(1).Text = Format(fecha_pago, "yyyy-MM-dd")
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = Lb_15.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = TB_14.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = Lb_12.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(5).Text = TB_16.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(6).Text = TB_6.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(7).Text = FormatNumber(porc_iva, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(8).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(9).Text = FormatNumber(val5, 2)
                        Lb_12.Text = ""
                        Lb_15.Text = ""
                        TB_4.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_14.Text = ""
                        TB_16.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    ' PAGO2 sends focus back to TB_4, which was just cleared, ready for the next
                    ' payment line.
                    TB_4.Focus()
                    Exit Sub
                End If
                If nameform = "NC" Or nameform = "NDE" Then
                    ' The NC/NDE layout is 1 TB_1, 2 codeProd, 3 TB_16, 4 val3, 5 val4, 6 val5.
                    ' Column 7 is CB_39's text only when CB_39 is visible.
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(TB_1.Text)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(FormatNumber(val3, 2))
                        lisview.SubItems.Add(FormatNumber(val4, 2))
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        If CB_39.Visible = True Then
                            lisview.SubItems.Add(CB_39.Text) 'PORCENTAJE IVA
                        End If
                        ' numero4_IVA lands in column 8 when CB_39 is visible and in column 7 when
                        ' it is hidden, so code that reads this column depends on CB_39's
                        ' visibility when the row was added.
                        lisview.SubItems.Add(FormatNumber(numero4_IVA, 2)) 'STOCK
                        rLbx_2.Items.Add(lisview)
                        Lb_15.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_16.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems.Item(0).SubItems(1).Text = TB_1.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = codeProd
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = TB_16.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = FormatNumber(val3, 2) 'CANTIDAD
                        rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val4, 2) 'VALOR SIN IVA
                        rLbx_2.SelectedItems.Item(0).SubItems(6).Text = FormatNumber(val5, 2) 'VALOR + IVA
                        ' With CB_39 hidden, column 7 is left alone, so the numero4_IVA value
                        ' stored there at add time is kept.
                        If CB_39.Visible = True Then
                            rLbx_2.SelectedItems.Item(0).SubItems(7).Text = CB_39.Text '% IVA
                        End If
                        Lb_15.Text = ""
                        ' Only the edit path clears TB_1; after an add, TB_1 keeps its text for
                        ' the next line.
                        TB_1.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_16.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    rLbx_1.Focus()
                    Exit Sub
                End If
                If nameform = "ND" Then
                    ' ND uses the NC layout without the val3 column: 4 val4, 5 val5, and 6 CB_39's
                    ' text when CB_39 is visible. No numero4_IVA column is added.
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(TB_1.Text)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(FormatNumber(val4, 2)) 'VALOR SIN IVA
                        lisview.SubItems.Add(FormatNumber(val5, 2)) 'VALOR + IVA
                        If CB_39.Visible = True Then
                            lisview.SubItems.Add(CB_39.Text) '% IVA
                        End If
                        rLbx_2.Items.Add(lisview)
                        Lb_15.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_16.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems.Item(0).SubItems(1).Text = TB_1.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = codeProd
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = TB_16.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = FormatNumber(val4, 2) 'VALOR SIN IVA
                        rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val5, 2) 'VALOR + IVA
                        If CB_39.Visible = True Then
                            rLbx_2.SelectedItems.Item(0).SubItems(6).Text = CB_39.Text '% IVA
                        End If
                        Lb_15.Text = ""
                        TB_1.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_16.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub
                End If

                ' This PEDIDO block needs a product, a positive amount and more than 8 columns in
                ' rLbx_2. If rLbx_2 has 8 or fewer columns, PEDIDO falls through to the
                ' COMPRA/FACTURA block below instead.
                If nameform = "PEDIDO" And codeProd <> "" And val5 > 0 And rLbx_2.Columns.Count > 8 Then
                    Dim wval10 As Double
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(FormatNumber(dcto_ccial, 2))
                        lisview.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))
                        lisview.SubItems.Add(FormatNumber(val1, 2))
                        lisview.SubItems.Add(FormatNumber(val4, 2))
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        ' The net unit price applies the commercial discount and then the val1
                        ' percentage one after the other. Example: val5 100, dcto_ccial 10, val1 5
                        ' gives 100 × 0.90 × 0.95 = 85.50.
                        wval10 = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)
                        lisview.SubItems.Add(FormatNumber(wval10, 2))
                        ' The line total multiplies the net price by val4. Continuing the example,
                        ' val4 of 2 gives 171.00.
                        lisview.SubItems.Add(FormatNumber(wval10 * val4, 2)) 'PRECIO + IVA
                        lisview.SubItems.Add(numero4_IVA) 'TARIFA IVA PORCENTAJE
                        ' The extra column is added only when the list view defines more than 11
                        ' columns, so the item's subitem count follows the columns that exist.
                        If rLbx_2.Columns.Count > 11 Then
                            lisview.SubItems.Add(numero4_IVA) 'STOCK
                        End If
                        rLbx_2.Items.Add(lisview)
                        ' EnsureVisible scrolls the list so the newly added last row is on screen.
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_5.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' Editing rewrites columns 3 to 9 and leaves the product code, the
                        ' description and the trailing numero4_IVA columns as they were.
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(dcto_ccial, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = Format(fecha_pago, "yyyy-MM-dd")
                        rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val1, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(6).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(7).Text = FormatNumber(val5, 2)
                        ' The net price is computed again from the current inputs, so column 8 and
                        ' column 9 stay consistent with the edited discount and quantity.
                        wval10 = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)
                        rLbx_2.SelectedItems.Item(0).SubItems(8).Text = FormatNumber(wval10, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(9).Text = FormatNumber(wval10 * val4, 2) 'PRECIO + IVA
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_5.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub
                End If

                ' This is the shared block for purchases, invoices and PEDIDO lists with 8 or
                ' fewer columns. It still needs a product code and a positive amount.
                If (nameform = "COMPRA" Or nameform = "FACTURA" Or nameform = "PEDIDO") And codeProd <> "" And val5 > 0 Then
                    ' InStr with compare mode 1 does a text comparison, and 0 means "12Z" is
                    ' absent from permisos. For FACTURA, TB_9 is disabled before the row is
                    ' handled, so later lines cannot change the price here.
                    If InStr(1, permisos, "12Z", 1) = 0 And nameform = "FACTURA" Then
                        TB_9.Enabled = False  'NO PERMITIR CAMBIO DE PRECIO EN VENTAS
                    End If
                    ' The stock check applies when tip_inv is "C", current stock is below val4,
                    ' TextBox52 is empty and the mode is not COMPRA. On failure it exits before
                    ' indexlistv is reset or calcpaque runs, so the entered values stay for
                    ' correction.
                    If tip_inv = "C" And cant_inv_actual < val4 And TextBox52.Text = "" And nameform <> "COMPRA" Then
                        MessageBox.Show(av_245, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    ElseIf indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        ' For this case column 3 is val5 adjusted by val4 as a percentage. A
                        ' negative val4 divides instead of multiplying: val5 100 with val4 19
                        ' gives 119.00, and with val4 -19 gives 100 / 0.81 = 123.46. A val4 of
                        ' -100 makes the divisor zero. val4 is saved in val8 so the edit branch
                        ' can repeat the same calculation.
                        If tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = False Then 'si se edita la cant  y es autoconsumo no sumo iva
                            val8 = val4
                            If val4 < 0 Then
                                lisview.SubItems.Add(FormatNumber(val5 / (1 + val4 / 100), 2))
                            Else
                                lisview.SubItems.Add(FormatNumber(val5 * (1 + val4 / 100), 2))
                            End If
                        ElseIf tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = True Then 'si no se edita la cant y es autoconsumo no sumo iva
                            lisview.SubItems.Add(FormatNumber(val4, 2))
                        ElseIf tipo_ico = "A" And nameform = "COMPRA" Then 'si no se edita la cant y es autoconsumo no sumo iva
                            ' For COMPRA, val8 is saved as well, although column 3 just gets val4.
                            val8 = val4
                            lisview.SubItems.Add(FormatNumber(val4, 2))
                        Else
                            lisview.SubItems.Add(FormatNumber(val4, 2)) 'porc IVA
                        End If
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        ' Column 5 is the line total: val5 on its own when tipo_ico is "A",
                        ' otherwise val5 × val4. For example, 12.5 × 4 gives 50.00.
                        If tipo_ico = "A" Then 'si no se edita la cant y es autoconsumo no sumo iva
                            lisview.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            lisview.SubItems.Add(FormatNumber(val5 * val4, 2))
                        End If
                        ' Column 6 is TB_17's text when it is visible, 0 for FACTURA, and missing
                        ' otherwise. numero4_IVA therefore ends up in column 6 or column 7
                        ' depending on mode and visibility.
                        If TB_17.Visible Then
                            lisview.SubItems.Add(TB_17.Text) 'CAMBIO DE PESO COMPRAS
                        ElseIf nameform = "FACTURA" Then
                            lisview.SubItems.Add(0)
                        End If
                        lisview.SubItems.Add(numero4_IVA) 'STOCK
                        rLbx_2.Items.Add(lisview)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        ' The code and cost are passed to CHANGE_PRICES before codeProd is cleared
                        ' two lines below. Swapping that order would hand CHANGE_PRICES an empty
                        ' code.
                        CHANGE_PRICES.code_string = codeProd
                        CHANGE_PRICES.costo_hoy = val5
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        ' This applies only in COMPRA when a previous cost exists and differs. The
                        ' message amount is current stock times the cost difference, shown without
                        ' decimals. Example: stock 10, last cost 4, new cost 5 gives 10. Answering
                        ' Yes shows that message and then opens CHANGE_PRICES. Answering No shows
                        ' the same message without opening it.
                        If last_cost_comp > 0 And val5 <> last_cost_comp And nameform = "COMPRA" Then
                            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                            Mensaje = av_425 'Si la casilla [Recordarme actualizar precio] esta marcada no se abre..!
                            Título = av_426 '&Actualizar precios de venta...?
                            Respuesta = MsgBox(Mensaje, Estilo, Título)
                            If Respuesta = vbYes Then
                                ' The repeated conditions are already true at this point, so only
                                ' the direction of the change decides between the av_422 message
                                ' and the av_424 message.
                                If last_cost_comp > 0 And val5 <> last_cost_comp And val5 > last_cost_comp And nameform = "COMPRA" Then
                                    MessageBox.Show(av_422 & FormatNumber(cant_inv_actual * (val5 - last_cost_comp), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ElseIf last_cost_comp > 0 And val5 <> last_cost_comp And val5 < last_cost_comp And nameform = "COMPRA" Then
                                    MessageBox.Show(av_424 & FormatNumber(cant_inv_actual * (last_cost_comp - val5), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                CHANGE_PRICES.Show()
                                CHANGE_PRICES.Focus()
                            ElseIf last_cost_comp > 0 And val5 <> last_cost_comp And val5 > last_cost_comp And nameform = "COMPRA" Then
                                MessageBox.Show(av_422 & FormatNumber(cant_inv_actual * (val5 - last_cost_comp), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ElseIf last_cost_comp > 0 And val5 <> last_cost_comp And val5 < last_cost_comp And nameform = "COMPRA" Then
                                MessageBox.Show(av_424 & FormatNumber(cant_inv_actual * (last_cost_comp - val5), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' The FACTURA edit uses val8, the value last stored by an add that set it.
                        ' It ignores TB_8's state, so the adjusted price follows the val4 that was
                        ' current when the row was added.
                        If tipo_ico = "A" And nameform = "FACTURA" Then
                            If val8 < 0 Then
                                rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val5 / (1 + val8 / 100), 2)
                            Else
                                rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val5 * (1 + val8 / 100), 2)
                            End If
                        ElseIf tipo_ico = "A" And nameform = "COMPRA" Then
                            rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val4, 2)
                        Else
                            rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val4, 2)
                        End If
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = FormatNumber(val5, 2)
                        If tipo_ico = "A" Then
                            rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val5, 2)
                        Else
                            rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val5 * val4, 2)
                        End If
                        ' Column 6 is overwritten only when TB_17 is visible. Otherwise the 0 or
                        ' the stock value in that position is kept.
                        If TB_17.Visible Then
                            rLbx_2.SelectedItems.Item(0).SubItems(6).Text = TB_17.Text 'CAMBIO DEL PESO EN B/S COMPRAS
                        End If
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    ' The focus calls run in sequence, so the last one wins. If TB_44 is visible
                    ' it takes focus and the handler exits; otherwise TB_16 takes focus, even
                    ' after TB_7 got it first.
                    If TB_7.Text <> "" And TB_7.Visible Then
                        TB_7.Focus()
                    End If
                    If TB_44.Visible Then
                        TB_44.Focus()
                        Exit Sub
                    End If
                    TB_16.Focus()
                    Exit Sub
                End If

                ' A NUEVO_GASTO line needs a product, a positive amount, and either an empty CB_39
                ' or hpm2 "D". Its layout is 1 code, 2 TB_16, 3 val5, 4 TB_10 trimmed of
                ' surrounding spaces.
                If nameform = "NUEVO_GASTO" And codeProd <> "" And val5 > 0 And (CB_39.Text = "" Or hpm2 = "D") Then
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        lisview.SubItems.Add(Trim(TB_10.Text))
                        rLbx_2.Items.Add(lisview)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        codeProd = ""
                        TB_16.Text = ""
                        TB_10.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' Unlike most edits, this one also rewrites the product code and the
                        ' description from the current inputs.
                        rLbx_2.SelectedItems.Item(0).SubItems(1).Text = codeProd
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = TB_16.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val5, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = Trim(TB_10.Text)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_10.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub
                End If
                ' With hpm2 "E" (or a nonempty CB_39) no row is written and indexlistv is not
                ' reset; focus just moves to TB_6.
                If nameform = "NUEVO_GASTO" And hpm2 = "E" Then
                    TB_6.Focus()
                    Exit Sub
                End If
                ' TRASLADO does not check codeProd or a positive amount, so a row can be added
                ' with an empty code. An edit only rewrites the amount in column 3.
                If nameform = "TRASLADO" Then
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(lisview)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val5, 2)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub
                End If
                'SI ES AJUSTE DE INVENTARIO----------------------------------------------------------------------------
                If nameform = "AJUSTE" Then
                    ' AJUSTE adds val3 in column 3 and val5 in column 4. The -1 digits argument
                    ' formats val3 with the computer's regional number of decimals, while the edit
                    ' path uses two. Neither AJUSTE nor ASIGNNOV calls calcpaque.
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(FormatNumber(val3, -1))
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(lisview)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_7.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val3, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = FormatNumber(val5, 2)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                        TB_7.Text = ""
                    End If
                    indexlistv = ""
                    TB_16.Focus()
                    Exit Sub
                End If
                ' ASIGNNOV keeps the TRASLADO layout and edit rule (amount in column 3) but skips
                ' calcpaque.
                If nameform = "ASIGNNOV" Then
                    If indexlistv = "" Then
                        Dim lisview As New ListViewItem(rLbx_2.Items.Count + 1)
                        lisview.SubItems.Add(codeProd)
                        lisview.SubItems.Add(TB_16.Text)
                        lisview.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(lisview)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val5, 2)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    TB_16.Focus()
                    Exit Sub
                End If
            Else
                ' Non-numeric text shows the av_111 message and is cleared, so no branch ever
                ' receives an invalid val5.
                MessageBox.Show(av_111)
                TB_9.Text = ""
            End If


        End If
    End Sub
End Class
