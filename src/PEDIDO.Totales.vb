' Computes the subtotal, tax, withholdings, discount and amount payable shown on the form from the
' rows of its list views, choosing formulas by the form-level mode string nameform. A first pass
' sums rows from rrLbx_5 or rLbx_2 into shared fields (valtotal, total_IVA, pagtotal,
' valor_rte_iva, valor_rte_ica) and refreshes labels after each row. A second pass, for sales-type
' and purchase-type modes, derives a discounted net from those sums and replaces the payable and
' tax figures. Characters 2 and 3 of ParametrosAndroid act as flags throughout. Option Compare
' Text makes every string comparison here case-insensitive.
Option Compare Text
Partial Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads form state (nameform, hpm2,
    ''' ParametrosAndroid, the percentage fields and the list contents) and writes results both to
    ''' form-level fields and to labels, so it must run after any change to rows, rates or discount
    ''' to keep fields and display in step.
    ''' </summary>
    Private Sub calcpaque()
        ' Any runtime error, such as a list cell whose text does not convert to a number, jumps to
        ' ERRORES. Labels written before the failure keep their new text and later ones keep their
        ' old text.
        On Error GoTo ERRORES
        Dim fila As Integer
        Dim cant_fact As Double, val_iva As Double
        ' These accumulators are form fields, not locals, so they are zeroed here for each call to
        ' start fresh. Because valor_rte_iva is zero, the Else branches below display 0.00 when
        ' rte_iva is not positive.
        valtotal = 0
        total_IVA = 0
        pagtotal = 0
        valor_rte_iva = 0
        valor_rte_ica = 0
        ' With Option Compare Text, "nuevo_gasto" and "e" also select this branch. Rows come from
        ' rrLbx_5 here, not rLbx_2, and column 7 holds the amount.
        If nameform = "NUEVO_GASTO" And hpm2 = "E" Then
            'gasto otros
            For fila = 1 To rrLbx_5.Items.Count
                ' The cell text is converted to Double implicitly because the other operand is a
                ' Double. Text that is not numeric raises an error and goes to the handler.
                valtotal = valtotal + rrLbx_5.Items(fila - 1).SubItems(7).Text

                'calcular reteiva
                If rte_iva > 0 Then
                    ' This is recomputed on every pass from the running total, so only the values
                    ' after the last row remain. Example with rows 100 and 200, porc_iva 19,
                    ' rte_iva 15 and rte_fte 4: after row two valtotal is 300 and the retained IVA
                    ' is 300*0.19*0.15 = 8.55.
                    valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                Else
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                End If

                'calcular retefte
                Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)

                ' Continuing the example: 300*1.19 - 300*4/100 - 8.55 = 357 - 12 - 8.55 = 336.45,
                ' and Lb_18 shows 57. With no rows the loop does not run, so the labels keep their
                ' previous text while the fields stay at zero.
                pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva
                Lb_15.Text = FormatNumber(pagtotal, 2)
                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)

            Next
        ElseIf nameform = "AJUSTE_ANE" Then
            ' Uses the same formulas and the same rrLbx_5 column 7 as the NUEVO_GASTO branch. The
            ' block after the loop later replaces these figures with neto-based ones.
            For fila = 1 To rrLbx_5.Items.Count
                valtotal = valtotal + rrLbx_5.Items(fila - 1).SubItems(7).Text

                'calcular reteiva
                If rte_iva > 0 Then
                    valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                Else
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                End If

                'calcular retefte
                Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)

                pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva
                Lb_15.Text = FormatNumber(pagtotal, 2)
                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)

            Next
        Else
            ' Holds a per-row value for the FACTURA/PEDIDO branch. It is declared outside the
            ' loop, so it keeps its value from one row to the next.
            Dim val10_i As Double
            For fila = 1 To rLbx_2.Items.Count
                ' Every remaining mode iterates rLbx_2. nameform does not change inside the loop,
                ' so all rows take the same branch. With TB_22 visible, the row adds column 2
                ' minus columns 3 to 6 plus column 7, e.g. 1000 - 50 - 0 - 0 - 0 + 20 = 970.
                If nameform = "COBRO" And TB_22.Visible Then
                    'suma los descuentos
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(2).Text - rLbx_2.Items(fila - 1).SubItems(3).Text - rLbx_2.Items(fila - 1).SubItems(4).Text - rLbx_2.Items(fila - 1).SubItems(5).Text - rLbx_2.Items(fila - 1).SubItems(6).Text + rLbx_2.Items(fila - 1).SubItems(7).Text
                ElseIf nameform = "COBRO" Then
                    ' Evaluation runs left to right. valtotal plus the first cell already gives a
                    ' Double, so each further + is numeric addition, not string joining.
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(2).Text + rLbx_2.Items(fila - 1).SubItems(3).Text + rLbx_2.Items(fila - 1).SubItems(4).Text + rLbx_2.Items(fila - 1).SubItems(5).Text + rLbx_2.Items(fila - 1).SubItems(6).Text
                ElseIf nameform = "PAGOPRESTAMO" Then
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(2).Text + rLbx_2.Items(fila - 1).SubItems(3).Text + rLbx_2.Items(fila - 1).SubItems(4).Text

                ElseIf nameform = "O_COMPRA" Then
                    ' In this mode pagtotal and Lb_15 track the running sum row by row, and no tax
                    ' or withholding is applied. The final Else after the loop also shows valtotal
                    ' in Lb_13.
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(5).Text
                    pagtotal = valtotal
                    Lb_15.Text = FormatNumber(valtotal, 2)
                ElseIf nameform = "PAGO" Then
                    ' Each row adds column 2 less columns 3 to 6, e.g. 500 - 20 - 10 - 0 - 0 =
                    ' 470.
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(2).Text - rLbx_2.Items(fila - 1).SubItems(3).Text - rLbx_2.Items(fila - 1).SubItems(4).Text - rLbx_2.Items(fila - 1).SubItems(5).Text - rLbx_2.Items(fila - 1).SubItems(6).Text
                ElseIf nameform = "PAGO2" Then
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(7).Text + rLbx_2.Items(fila - 1).SubItems(8).Text + rLbx_2.Items(fila - 1).SubItems(9).Text
                ElseIf nameform = "CRUCE_CL" Then
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(3).Text
                ElseIf nameform = "CRUCE_PV" Then
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(3).Text
                ElseIf nameform = "NDE" Then
                    ' The line amount is column 5 times column 6, both converted from text. Column
                    ' 8 holds the row's tax rate.
                    cant_fact = rLbx_2.Items(fila - 1).SubItems(5).Text * rLbx_2.Items(fila - 1).SubItems(6).Text
                    ' Character 2 selects the row's rate from column 8 instead of porc_iva.
                    ' Character 3 treats the amount as tax-inclusive and extracts the tax by
                    ' dividing by 1 + rate. With both set to "1", amount 238, rate 19 and
                    ' val10_dcto 10: 238*0.9/1.19*0.19 = 34.2. With both "0" and porc_iva 19, the
                    ' same row adds 238*0.9*0.19 = 40.698.
                    If Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) / (1 + val_iva / 100) * (val_iva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "0" Then
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) * (val_iva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "0" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) / (1 + val_iva / 100) * porc_iva / 100
                    Else
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) * porc_iva / 100
                    End If
                    valtotal = valtotal + cant_fact
                    ' Labels are refreshed only while Lb_15 is visible. The fields still
                    ' accumulate when it is hidden.
                    If Lb_15.Visible Then
                        ' With tipo_ico "P" the payable is the total plus porc_propina percent,
                        ' e.g. 200 with 10 gives 220, and no withholdings are shown. The block
                        ' after the loop still recomputes pagtotal and Lb_15 for this mode.
                        If tipo_ico = "P" Then
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_ica > 0 Then
                                ' rte_ica is divided by 1000, so it is a per-thousand rate: a
                                ' discounted total of 1000 at rte_ica 9.66 gives 9.66.
                                valor_rte_ica = valtotal * (1 - val10_dcto / 100) * (rte_ica / 1000)
                                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                            Else
                                Lb_38.Text = 0
                            End If
                            If rte_iva > 0 Then
                                ' Retained IVA is taken as a share of the accumulated total_IVA,
                                ' so it follows the per-row rates chosen above rather than
                                ' porc_iva.
                                valor_rte_iva = total_IVA * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If

                            'calcular retefte
                            Lb_33.Text = FormatNumber(valtotal * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            ' With both flags "1", valtotal already contains the tax and is
                            ' payable as it stands. With only character 2, tax is added on top.
                            ' With only character 3, withholdings are subtracted from the
                            ' tax-inclusive total. With neither, porc_iva is added and then
                            ' withholdings are subtracted.
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                    pagtotal = valtotal 'valor de venta sin iva pero quitandole el descuento
                                Else
                                    pagtotal = valtotal + total_IVA
                                End If
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                pagtotal = valtotal - valtotal * rte_fte / 100 - valor_rte_iva
                            Else
                                pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva
                            End If

                            Lb_15.Text = FormatNumber(pagtotal, 2)
                            ' Lb_18 shows one of three values. With character 2 it is the
                            ' accumulated per-row tax. With character 3 it is the tax portion
                            ' taken from a tax-inclusive total (238 - 238/1.19 = 38 at 19%).
                            ' Otherwise it is porc_iva of the total.
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                Lb_18.Text = FormatNumber(total_IVA, 2)
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                Lb_18.Text = FormatNumber(valtotal - (valtotal / (1 + porc_iva / 100)), 2)
                            Else
                                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                            End If
                        End If
                    End If
                ElseIf nameform = "ND" Then
                    'cobro nota debito
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(4).Text * rLbx_2.Items(fila - 1).SubItems(5).Text
                    ' Unlike NDE and NC, this mode ignores ParametrosAndroid. Tax is porc_iva of
                    ' valtotal, and retained IVA is taken from that tax. The row amount added
                    ' above is column 4 times column 5.
                    If Lb_15.Visible Then
                        If tipo_ico = "P" Then
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            'calcular reteiva
                            If rte_iva > 0 Then
                                valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If

                            'calcular retefte
                            Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)

                            'cargo el valor a pago
                            pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva

                            Lb_15.Text = FormatNumber(pagtotal, 2)
                            Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                        End If
                    End If
                ElseIf nameform = "NC" Then
                    'cobro nota credito
                    'calculo para las nota credito
                    cant_fact = rLbx_2.Items(fila - 1).SubItems(5).Text * rLbx_2.Items(fila - 1).SubItems(6).Text
                    ' Repeats the NDE calculation on the same columns 5, 6 and 8.
                    If Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) / (1 + val_iva / 100) * (val_iva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "0" Then
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) * (val_iva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "0" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) / (1 + val_iva / 100) * porc_iva / 100
                    Else
                        val_iva = rLbx_2.Items(fila - 1).SubItems(8).Text
                        total_IVA = total_IVA + cant_fact * (1 - val10_dcto / 100) * porc_iva / 100
                    End If
                    valtotal = valtotal + cant_fact
                    If Lb_15.Visible Then
                        If tipo_ico = "P" Then
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_ica > 0 Then
                                valor_rte_ica = valtotal * (1 - val10_dcto / 100) * (rte_ica / 1000)
                                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                            Else
                                Lb_38.Text = 0
                            End If
                            'calcular reteiva
                            If rte_iva > 0 Then
                                valor_rte_iva = total_IVA * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If

                            'calcular retefte
                            Lb_33.Text = FormatNumber(valtotal * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                    pagtotal = valtotal 'valor de venta sin iva pero quitandole el descuento
                                Else
                                    pagtotal = valtotal + total_IVA
                                End If
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                pagtotal = valtotal - valtotal * rte_fte / 100 - valor_rte_iva
                            Else
                                pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva
                            End If
                            Lb_15.Text = FormatNumber(pagtotal, 2)
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                Lb_18.Text = FormatNumber(total_IVA, 2)
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                Lb_18.Text = FormatNumber(valtotal - (valtotal / (1 + porc_iva / 100)), 2)
                            Else
                                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                            End If
                        End If
                    End If
                ElseIf nameform = "FACTURA" Or nameform = "PEDIDO" Then
                    ' More than 8 columns selects a layout where column 9 is the line amount and
                    ' column 11 its tax rate. Otherwise column 5 is the amount and column 7 the
                    ' rate.
                    If rLbx_2.Columns.Count > 8 Then
                        'total descuento items
                        val_iva = rLbx_2.Items(fila - 1).SubItems(9).Text
                        If Mid(ParametrosAndroid, 2, 1) = "1" Then
                            'revsar iva
                            val10_i = rLbx_2.Items(fila - 1).SubItems(11).Text
                            If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                ' With character 3 "1", tax is extracted from a tax-inclusive
                                ' discounted line: 238 at 19% with a 10 discount gives 34.2.
                                ' Otherwise the rate is applied on top: 200*0.9*0.19 = 34.2.
                                total_IVA = total_IVA + val_iva * (1 - val10_dcto / 100) / (1 + val10_i / 100) * (val10_i / 100)
                            Else
                                total_IVA = total_IVA + val_iva * (1 - val10_dcto / 100) * (val10_i / 100)
                            End If
                        End If

                        valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(9).Text
                    Else

                        If Mid(ParametrosAndroid, 2, 1) = "1" Then
                            'revsar iva
                            val10_i = rLbx_2.Items(fila - 1).SubItems(5).Text
                            ' The rate column is read only in FACTURA mode.
                            If nameform = "FACTURA" Then
                                val_iva = rLbx_2.Items(fila - 1).SubItems(7).Text
                            End If
                            If Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                                total_IVA = total_IVA + val10_i * (1 - val10_dcto / 100) / (1 + val_iva / 100) * (val_iva / 100)
                            ElseIf Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "0" Then
                                total_IVA = total_IVA + val10_i * (1 - val10_dcto / 100) * (val_iva / 100)
                            Else
                                total_IVA = total_IVA + val10_i * val_iva / 100
                            End If

                        End If


                        valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(5).Text
                    End If


                    ' As in NDE, labels update only while Lb_15 is visible, and tipo_ico "P" shows
                    ' a tip-based payable.
                    If Lb_15.Visible Then
                        If tipo_ico = "P" Then
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_ica > 0 Then
                                valor_rte_ica = valtotal * (1 - val10_dcto / 100) * (rte_ica / 1000)
                                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                            Else
                                Lb_38.Text = 0
                            End If
                            'calcular reteiva
                            If rte_iva > 0 Then
                                valor_rte_iva = total_IVA * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                                End If

                                'calcular retefte
                            If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                'solo si esta seleccionada la opcion que deducir retefte sino se deduce se deja sobre el sin iva
                                Lb_33.Text = FormatNumber(valtotal / (1 + porc_iva / 100) * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            Else
                                ' With character 3 "0", retefte is taken directly on the
                                ' discounted total. The character 3 "1" case above first removes
                                ' tax at porc_iva: 238/1.19*0.9*2.5/100 = 4.5.
                                Lb_33.Text = FormatNumber(valtotal * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            End If

                                If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                    If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                        pagtotal = valtotal 'valor de venta sin iva pero quitandole el descuento
                                    Else
                                        pagtotal = valtotal + total_IVA
                                    End If
                                ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                    pagtotal = valtotal - valtotal * rte_fte / 100 - valor_rte_iva
                                Else
                                    pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva
                                End If

                                Lb_15.Text = FormatNumber(pagtotal, 2)
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                Lb_18.Text = FormatNumber(total_IVA, 2)
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                Lb_18.Text = FormatNumber(valtotal - (valtotal / (1 + porc_iva / 100)), 2)
                            Else
                                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                            End If
                        End If
                    End If
                ElseIf nameform = "COMPRA" Then
                    ' Uses the same column-layout test as FACTURA but accumulates no per-row tax.
                    ' Tax and withholdings come from porc_iva applied to valtotal.
                    If rLbx_2.Columns.Count > 8 Then
                        valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(9).Text
                    Else
                        valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(5).Text
                    End If

                    If Lb_15.Visible Then
                        If tipo_ico = "P" Then
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            'calcular reteiva
                            If rte_iva > 0 Then
                                valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If

                            'calcular retefte
                            Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)

                            'cargo el valor a pago
                            pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva
                            Lb_15.Text = FormatNumber(pagtotal, 2)
                            Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                        End If
                    End If

                ElseIf nameform = "NUEVO_GASTO" Then
                    'gasto normal
                    valtotal = valtotal + rLbx_2.Items(fila - 1).SubItems(3).Text
                    'calcular reteiva
                    If rte_iva > 0 Then
                        ' NUEVO_GASTO with hpm2 other than "E" reads column 3 of rLbx_2 and
                        ' applies the same formulas as the rrLbx_5 branch. It updates the labels
                        ' even when Lb_15 is hidden.
                        valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                        Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                    Else
                        Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                    End If

                    'calcular retefte
                    Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)

                    pagtotal = valtotal * (1 + porc_iva / 100) - valtotal * rte_fte / 100 - valor_rte_iva
                    Lb_15.Text = FormatNumber(pagtotal, 2)
                    Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)

                End If
            Next
        End If
        'al final ponemos el descuento

        If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Then
            ' Second pass for sales-type modes. The discount and net are derived from the final
            ' valtotal and total_IVA, and they replace the loop's payable whatever tipo_ico is.
            Dim val_despues_i As Double
            If Mid(ParametrosAndroid, 3, 1) = "1" Then
                ' Lb_42 shows the discount amount. With character 3 "1" it is taken on the pre-tax
                ' value: 238/1.19*10/100 = 20. Otherwise it is taken on the total: 200*10/100 =
                ' 20.
                val_despues_i = (valtotal / (1 + porc_iva / 100)) * val10_dcto / 100
            Else
                val_despues_i = valtotal * val10_dcto / 100
            End If

            Lb_42.Text = FormatNumber(val_despues_i, 2)
            Dim neto As Double
            ' neto is the discounted pre-tax base. With both flags: 238*0.9 - 34.2 = 180. With
            ' only character 3: 238/1.19*0.9 = 180. With character 3 "0": 200*0.9 = 180.
            If Mid(ParametrosAndroid, 3, 1) = "1" Then
                If Mid(ParametrosAndroid, 2, 1) = "1" Then
                    neto = valtotal * (1 - val10_dcto / 100) - total_IVA
                Else
                    neto = (valtotal / (1 + porc_iva / 100)) * (1 - val10_dcto / 100)
                End If
            Else
                neto = valtotal * (1 - val10_dcto / 100)
            End If

            Lb_43.Text = FormatNumber(neto, 2)
            ' With both flags, Lb_13 rebuilds the undiscounted base from neto, e.g. 180/0.9 = 200.
            If Mid(ParametrosAndroid, 3, 1) = "1" And Mid(ParametrosAndroid, 2, 1) = "1" Then
                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(neto / (1 - val10_dcto / 100), 2)
                'calcular reteiva

                If rte_iva > 0 And TB_37.Visible Then
                    valor_rte_iva = total_IVA * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If
                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                If rte_ica > 0 And TB_38.Visible Then
                    valor_rte_ica = neto * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If
                Lb_38.Text = FormatNumber(valor_rte_ica, 2)

                'cargo el valor a pago
                pagtotal = neto + total_IVA - neto * rte_fte / 100 - valor_rte_iva - valor_rte_ica
                ' Example with both flags, neto 180, total_IVA 34.2, rte_fte 2.5, rte_iva 15 and
                ' rte_ica 0: 180 + 34.2 - 4.5 - 5.13 - 0 = 204.57.
                Lb_15.Text = FormatNumber(pagtotal, 2)
            ElseIf Mid(ParametrosAndroid, 3, 1) = "0" And Mid(ParametrosAndroid, 2, 1) = "1" Then
                ' With only character 2, tax is the per-row sum, and Lb_13 shows valtotal before
                ' discount.
                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(valtotal, 2)
                'calcular reteiva
                If rte_iva > 0 And TB_37.Visible Then
                    valor_rte_iva = total_IVA * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If
                Lb_34.Text = FormatNumber(valor_rte_iva, 2)

                If rte_ica > 0 And TB_38.Visible Then
                    valor_rte_ica = neto * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If
                Lb_38.Text = FormatNumber(valor_rte_ica, 2)

                'cargo el valor a pago
                pagtotal = neto + total_IVA - neto * rte_fte / 100 - valor_rte_iva - valor_rte_ica
                Lb_15.Text = FormatNumber(pagtotal, 2)
            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" And Mid(ParametrosAndroid, 2, 1) = "0" Then
                'CON ESTA OPCION NO SE ALTER5A LA OTRA SI ES NECESARIO 
                total_IVA = neto * porc_iva / 100 'NO SE PUEDE ALTERAR LA OTRA SI ES NECESARIA
                ' With only character 3, tax is recomputed from neto at porc_iva and overwrites
                ' the loop's per-row total_IVA: 180*0.19 = 34.2.
                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(valtotal, 2)
                pagtotal = neto + total_IVA
                'calcular reteiva
                If rte_iva > 0 And TB_37.Visible Then
                    valor_rte_iva = neto * (porc_iva / 100) * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If
                Lb_34.Text = FormatNumber(valor_rte_iva, 2)

                If rte_ica > 0 And TB_38.Visible Then
                    ' This one keeps its own label update. The last branch of this block leaves
                    ' Lb_38 as the loop set it.
                    valor_rte_ica = neto * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If
                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                'calcular retefte
                Lb_33.Text = FormatNumber((valtotal / (1 + porc_iva / 100)) * (1 - val10_dcto / 100) * rte_fte / 100, 2)

                'cargo el valor a pago
                pagtotal = neto * (1 + porc_iva / 100) - neto * rte_fte / 100 - valor_rte_iva - valor_rte_ica
                ' Example: 180*1.19 - 180*2.5/100 - 180*0.19*0.15 - 0 = 214.2 - 4.5 - 5.13 =
                ' 204.57.
                Lb_15.Text = FormatNumber(pagtotal, 2)
            Else
                'no se deduce el iva entonces la resta es siempre sobre le total (neto)
                total_IVA = neto * porc_iva / 100
                ' With neither flag, the formulas match the character-3-only case, but neto is
                ' simply the discounted total. Lb_33 keeps the value the loop displayed.
                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(valtotal, 2)
                pagtotal = neto + total_IVA
                'calcular reteiva
                If rte_iva > 0 And TB_37.Visible Then
                    valor_rte_iva = neto * (porc_iva / 100) * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If
                Lb_34.Text = FormatNumber(valor_rte_iva, 2)

                If rte_ica > 0 And TB_38.Visible Then
                    valor_rte_ica = neto * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If

                'cargo el valor a pago
                pagtotal = neto * (1 + porc_iva / 100) - neto * rte_fte / 100 - valor_rte_iva - valor_rte_ica
                Lb_15.Text = FormatNumber(pagtotal, 2)
            End If
            ' Lb_48 and Lb_58 show the payable minus val_tot_anticipo and minus value_bank2, e.g.
            ' 204.57 - 50 = 154.57.
            Lb_48.Text = FormatNumber(pagtotal - val_tot_anticipo, 2)
            Lb_58.Text = FormatNumber(pagtotal - value_bank2, 2)
        ElseIf nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Or nameform = "ND" Or nameform = "AJUSTE_ANE" Then
            ' Purchase-type modes ignore ParametrosAndroid and per-row rates. neto is always the
            ' discounted valtotal taxed at porc_iva, and it replaces the loop's figures. The
            ' withholding labels are not refreshed in this block.
            Dim neto As Double
            neto = valtotal * (1 - val10_dcto / 100)
            Lb_43.Text = FormatNumber(neto, 2)
            total_IVA = neto * porc_iva / 100
            Lb_18.Text = FormatNumber(total_IVA, 2)
            Lb_13.Text = FormatNumber(valtotal, 2)
            ' Example: valtotal 300, discount 0, porc_iva 19, rte_fte 4, rte_iva 15, TB_37 visible
            ' and TB_38 hidden. This gives neto 300, tax 57, retained IVA 8.55 and a final
            ' pagtotal of 357 - 12 - 8.55 = 336.45.
            pagtotal = neto + total_IVA
            'calcular reteiva
            If rte_iva > 0 And TB_37.Visible Then
                valor_rte_iva = neto * (porc_iva / 100) * (rte_iva / 100)
            Else
                valor_rte_iva = 0
            End If

            If rte_ica > 0 And TB_38.Visible Then
                valor_rte_ica = neto * (rte_ica / 1000)
            Else
                valor_rte_ica = 0
            End If
            pagtotal = neto * (1 + porc_iva / 100) - neto * rte_fte / 100 - valor_rte_iva - valor_rte_ica
            ' When trm_valor is positive and the currency text is not "COP" (compared
            ' case-insensitively), only the payable is multiplied: 336.45 at 4000 gives 1,345,800.
            ' Lb_43, Lb_18 and Lb_13 stay unconverted.
            If trm_valor > 0 And CB_53.Text <> "COP" Then
                pagtotal = pagtotal * trm_valor
            End If

            Lb_15.Text = FormatNumber(pagtotal, 2)
        Else
            ' The remaining modes (COBRO, PAGO, PAGO2, PAGOPRESTAMO, O_COMPRA, CRUCE_CL, CRUCE_PV
            ' and unrecognised values) only show the sum in Lb_13. pagtotal stays zero for all of
            ' them except O_COMPRA.
            Lb_13.Text = FormatNumber(valtotal, 2)
        End If
        ' Exit Sub keeps the normal path from falling into the handler.
        Exit Sub
ERRORES:
        ' This method never opens recSet itself, but the handler closes it if it is open. It then
        ' shows Err.Description and does not rethrow, so callers cannot tell that the totals were
        ' left incomplete.
        If Not recSet.IsClosed Then recSet.Close()
        MsgBox("Error " & Err.Description)

    End Sub
End Class
