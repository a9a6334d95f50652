' Turns the Return key in the pick list rrLbx_3 into a selection for the field that opened it.
' nameform and fromcontrl together pick one branch, and the first branch that matches wins. A
' branch copies the row's first column (a code) into a field or label and its second column (a
' description) into the text box named by fromcontrl. Some branches also read price, stock, tax or
' retention columns, or call a loader for the chosen party. The list is always closed at the end.
' Option Compare Text makes every string test here case-insensitive, so "factura" matches
' "FACTURA".
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the Return key does anything; other keys fall through with no effect, so arrow keys
    ''' still move the selection inside the list.
    ''' </summary>
    Private Sub rrLbx_3_KeyDown(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyDown
        If e.KeyCode = Keys.Return Then
            ' Only the first selected row, SelectedItems(0), is ever read. With nothing selected,
            ' no field is filled, but the list is still closed below.
            If rrLbx_3.SelectedItems.Count > 0 Then
                ' Each branch expects its own column layout in rrLbx_3. For example, stock is
                ' column 4 for FACTURA and PEDIDO products but column 2 for COMPRA, so the list
                ' must be filled to match nameform before it is shown.
                If nameform = "ASIGNNOV" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "ASIGNNOV" And fromcontrl = "TB_14" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    ' Runs after both the code and the name are set, so call_asigNov sees the new
                    ' selection.
                    call_asigNov()
                ElseIf nameform = "GASTO" And fromcontrl = "TB_14" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "PAGO2" And fromcontrl = "TB_14" Then
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "PAGO2" And fromcontrl = "TB_16" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf (nameform = "COMPRA" Or nameform = "O_COMPRA") And fromcontrl = "TB_14" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "PRESTAMO" And fromcontrl = "TB_14" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf (nameform = "FACTURA" Or nameform = "PEDIDO") And fromcontrl = "TB_14" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    ' code_client keeps the client code apart from the label, and tipo_cliente
                    ' (column 2) is kept for the product branches below, which choose the price
                    ' column by it.
                    code_client = Lb_12.Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    tipo_cliente = rrLbx_3.SelectedItems(0).SubItems(2).Text
                    If nameform = "FACTURA" Then
                        Lb_46.Text = rrLbx_3.SelectedItems(0).SubItems(3).Text
                        ' A value is taken only if it is numeric and its box is shown. A blank or
                        ' non-numeric column leaves the earlier value and text in place.
                        ' FormatNumber shows two decimals, so "5" appears as 5.00.
                        If IsNumeric(rrLbx_3.SelectedItems(0).SubItems(4).Text) And TB_42.Visible Then
                            val10_dcto = CDbl(rrLbx_3.SelectedItems(0).SubItems(4).Text)
                            TB_42.Text = FormatNumber(val10_dcto, 2)
                        End If
                        ' CB_31 gets the raw column text, not a formatted number.
                        If IsNumeric(rrLbx_3.SelectedItems(0).SubItems(5).Text) And CB_31.Visible Then
                            CB_31.Text = rrLbx_3.SelectedItems(0).SubItems(5).Text
                        End If
                        If IsNumeric(rrLbx_3.SelectedItems(0).SubItems(6).Text) And TB_36.Visible Then
                            rte_fte = CDbl(rrLbx_3.SelectedItems(0).SubItems(6).Text)
                            TB_36.Text = FormatNumber(rte_fte, 2)
                        End If
                        If IsNumeric(rrLbx_3.SelectedItems(0).SubItems(7).Text) And TB_37.Visible Then
                            rte_iva = CDbl(rrLbx_3.SelectedItems(0).SubItems(7).Text)
                            TB_37.Text = FormatNumber(rte_iva, 2)
                        End If
                        If IsNumeric(rrLbx_3.SelectedItems(0).SubItems(8).Text) And TB_38.Visible Then
                            rte_ica = CDbl(rrLbx_3.SelectedItems(0).SubItems(8).Text)
                            TB_38.Text = FormatNumber(rte_ica, 2)
                        End If
                        tip_tributo_exportador = rrLbx_3.SelectedItems(0).SubItems(9).Text
                        ' Only the exact values 5, 6, 7 or 8 in column 9 show the export controls.
                        ' Any other value leaves them as they are.
                        If tip_tributo_exportador = "5" Or tip_tributo_exportador = "6" Or tip_tributo_exportador = "7" Or tip_tributo_exportador = "8" Then
                            mostrar_controles_export()
                        End If
                        ' This loader runs only when Module1.ing_solo_local is anything but "S".
                        If Module1.ing_solo_local <> "S" Then
                            call_ant_pte_x_cruzar()
                        End If
                    End If
                    ' When TB_17 is shown, TB_7 is reset to "0". CB_31 is reset too, unless
                    ' rrLbx_4 is visible, in which case the value just set from column 5 is kept.
                    If TB_17.Visible Then
                        If Not rrLbx_4.Visible Then
                            CB_31.Text = "0"
                        End If
                        TB_7.Text = "0"
                    End If
                    ' The discount and pending-order loaders run only when rLbx_2 has more than 8
                    ' columns.
                    If rLbx_2.Columns.Count > 8 Then
                        If nameform = "PEDIDO" Then
                            call_dcto_ccial()
                        End If
                        ' Both sides of AndAlso test the same thing, so this reduces to FACTURA
                        ' with ing_solo_local not equal to "S".
                        If nameform = "FACTURA" And Module1.ing_solo_local <> "S" AndAlso Module1.ing_solo_local <> "S" Then
                            call_PedPend_x_cliente()
                        End If
                    End If
                    ' calcpaque runs for both FACTURA and PEDIDO once the client fields above are
                    ' set.
                    calcpaque()
                ElseIf nameform = "COBRO" And fromcontrl = "TB_14" Then
                    ' Both grids are cleared before call_cartera so that no rows from the previous
                    ' party remain. ANTICIPO_CL calls the same loader below without clearing
                    ' first.
                    rLbx_1.Items.Clear()
                    rLbx_2.Items.Clear()
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_cartera()
                ElseIf nameform = "CRUCE_CL" And fromcontrl = "TB_14" Then
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_ant_pen()
                ElseIf nameform = "CRUCE_PV" And fromcontrl = "TB_14" Then
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_ant_pen_pv()
                ElseIf nameform = "ANTICIPO_CL" And fromcontrl = "TB_14" Then
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_cartera()
                ElseIf nameform = "ANTICIPO_PV" And fromcontrl = "TB_14" Then
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_cuentxpag()
                ElseIf nameform = "PAGOPRESTAMO" And fromcontrl = "TB_14" Then
                    rLbx_1.Items.Clear()
                    rLbx_2.Items.Clear()
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_PrestamoXpagar()
                ElseIf nameform = "PAGO" And fromcontrl = "TB_14" Then
                    rLbx_1.Items.Clear()
                    rLbx_2.Items.Clear()
                    Lb_15.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_cuentxpag()
                ElseIf nameform = "COMPRA" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    ' CDbl throws if any of columns 2, 3 or 4 is blank or not numeric, so the
                    ' COMPRA product list must fill all three.
                    cant_inv_actual = CDbl(rrLbx_3.SelectedItems(0).SubItems(2).Text)
                    iva_pto_compra = CDbl(rrLbx_3.SelectedItems(0).SubItems(3).Text)
                    last_cost_comp = CDbl(rrLbx_3.SelectedItems(0).SubItems(4).Text)
                ElseIf nameform = "FACTURA" And fromcontrl = "TB_52" Then
                    vend_pedido = rrLbx_3.SelectedItems(0).Text
                    TB_52.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "O_COMPRA" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "FACTURA" And fromcontrl = "TB_16" Then
                    ' When Module1.tip_inv is "C", a product with stock (column 4) of zero or less
                    ' is refused with a message, unless TextBox52 has text. On refusal nothing is
                    ' copied, but the list still closes.
                    If Module1.tip_inv = "C" And CDbl(rrLbx_3.SelectedItems(0).SubItems(4).Text) <= 0 And TextBox52.Text = "" Then
                        MessageBox.Show(Module1.av_245, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Else
                        codeProd = rrLbx_3.SelectedItems(0).Text
                        TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                        cant_inv_actual = CDbl(rrLbx_3.SelectedItems(0).SubItems(4).Text)
                        numero4_IVA = CDbl(rrLbx_3.SelectedItems(0).SubItems(5).Text)
                        ' Clients of type "X" take their price from column 3 and everyone else
                        ' from column 2. Example: tipo_cliente "X" with column 3 = 1500 puts 1500
                        ' in TB_9.
                        If tipo_cliente = "X" Then
                            TB_9.Text = rrLbx_3.SelectedItems(0).SubItems(3).Text
                            ' Without the "12Z" permission, a zero price unlocks TB_9 for typing
                            ' and a positive price locks it. With "12Z", TB_9 keeps whatever
                            ' enabled state it already had.
                            If CDbl(rrLbx_3.SelectedItems(0).SubItems(3).Text) = 0 And InStr(1, Module1.permisos, "12Z", CompareMethod.Text) = 0 Then
                                TB_9.Enabled = True
                            ElseIf CDbl(rrLbx_3.SelectedItems(0).SubItems(3).Text) > 0 And InStr(1, Module1.permisos, "12Z", CompareMethod.Text) = 0 Then
                                TB_9.Enabled = False
                            End If
                            ' val5 gets the list price only while TB_9 is locked. When TB_9 is
                            ' editable, val5 is left as it was, so the typed value is used
                            ' instead.
                            If Not TB_9.Enabled Then
                                val5 = CDbl(rrLbx_3.SelectedItems(0).SubItems(3).Text)
                            End If
                        ElseIf Module1.tipo_ico = "A" And CDbl(rrLbx_3.SelectedItems(0).SubItems(2).Text) <= 40 Then
                            ' When tipo_ico is "A" and column 2 is 40 or less, only val4 gets the
                            ' value (for example 19 gives val4 = 19). TB_9 and val5 are not
                            ' touched on this path.
                            val4 = CDbl(rrLbx_3.SelectedItems(0).SubItems(2).Text)
                        Else
                            TB_9.Text = rrLbx_3.SelectedItems(0).SubItems(2).Text
                            If CDbl(rrLbx_3.SelectedItems(0).SubItems(2).Text) = 0 And InStr(1, Module1.permisos, "12Z", CompareMethod.Text) = 0 Then
                                TB_9.Enabled = True
                            ElseIf CDbl(rrLbx_3.SelectedItems(0).SubItems(2).Text) > 0 And InStr(1, Module1.permisos, "12Z", CompareMethod.Text) = 0 Then
                                TB_9.Enabled = False
                            End If
                            If Not TB_9.Enabled Then
                                val5 = CDbl(rrLbx_3.SelectedItems(0).SubItems(2).Text)
                            End If
                        End If
                    End If
                ElseIf nameform = "PEDIDO" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    cant_inv_actual = CDbl(rrLbx_3.SelectedItems(0).SubItems(4).Text)
                    numero4_IVA = CDbl(rrLbx_3.SelectedItems(0).SubItems(5).Text)
                    ' Unlike FACTURA, PEDIDO always loads the column-2 price into both TB_9 and
                    ' val5, with no permission check or stock check.
                    TB_9.Text = rrLbx_3.SelectedItems(0).SubItems(2).Text
                    val5 = CDbl(rrLbx_3.SelectedItems(0).SubItems(2).Text)
                    ' A visible but empty CB_31 is given "0" so later numeric use of it has a
                    ' value.
                    If CB_31.Text = "" And CB_31.Visible Then
                        CB_31.Text = "0"
                    End If
                    ' A product chosen before any client makes call_cliente1 run, so an order line
                    ' always follows a client lookup.
                    If Lb_12.Text = "" And Lb_12.Visible Then
                        call_cliente1()
                    End If
                ElseIf nameform = "TRASLADO" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "NC" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    numero4_IVA = CDbl(rrLbx_3.SelectedItems(0).SubItems(3).Text)
                ElseIf nameform = "NDE" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    numero4_IVA = CDbl(rrLbx_3.SelectedItems(0).SubItems(3).Text)
                ElseIf nameform = "ND" And fromcontrl = "TB_14" Then
                    ' ND chosen from TB_14 stores the same code in both codeProd and Lb_12.
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    Lb_12.Text = codeProd
                ElseIf nameform = "ND" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "AJUSTE_ANE" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_14" And hpm2 = "E" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_Detalles_empleado_nomina()
                ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_14" Then
                    Lb_12.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "AJUSTE" And fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                End If
            End If
            ' Runs on every Return, even with no selection, a refused product or no matching
            ' branch, so the pick list always closes.
            salirlistview3()
        End If
    End Sub
End Class
