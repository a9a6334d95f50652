' Recomputes the order or document totals shown on the PEDIDO form from the rows of the rLbx_2
' list, or of rrLbx_5 for NUEVO_GASTO when hpm2 is "E". It writes the results into the form-level
' fields valtotal, total_IVA, pagtotal, valor_rte_iva and valor_rte_ica and into the total labels.
' A per-row loop first accumulates amounts using the column layout for the current nameform.
' FACTURA, PEDIDO, NC and NDE then get a closing block that recomputes discount, subtotal, tax and
' withholdings and exits. COMPRA, NUEVO_GASTO, ND and AJUSTE_ANE get a second closing block, and
' every other form only shows the raw sum. Option Compare Text makes every nameform, tipo_ico and
' currency comparison case-insensitive.
Option Compare Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports textboxAutoExplicativoVB.textboxAutoExplicativoVB
Imports System.Data.SqlClient
Imports ThoughtWorks.QRCode.Codec
Imports System.Drawing.Imaging
Imports System.CodeDom
Imports System.Text.Json
Imports System.Net.Http.Headers
Imports System.Linq.Expressions
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports ClosedXML.Excel
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cell text is added or multiplied straight into numeric fields, so each cell is converted to
    ''' a number at run time; a cell that can't be converted raises an error and control jumps to
    ''' MakeError.
    ''' </summary>
    Private Sub calcpaque()
        ' Any failure abandons the whole calculation part-way, so the shared total fields keep
        ' whatever partial sums they had reached.
        On Error GoTo MakeError
        ' The shared totals are reset first because every branch below adds onto them; without the
        ' reset, a second call would add the rows again on top of the previous result.
        valtotal = 0
        total_IVA = 0
        pagtotal = 0
        valor_rte_iva = 0
        valor_rte_ica = 0
        ' NUEVO_GASTO only reads rrLbx_5 when hpm2 is "E"; otherwise it falls through to the
        ' rLbx_2 loop and reads column 3 there.
        If nameform = "NUEVO_GASTO" And hpm2 = "E" Then
            ' Items are indexed from i - 1, so an empty list skips the loop and every total stays
            ' at zero.
            For i = 1 To rrLbx_5.Items.Count
                ' Labels are rewritten on every row with the running sum, so only the values from
                ' the last row remain visible.
                valtotal = valtotal + rrLbx_5.Items(i - 1).SubItems(7).Text
                If rte_iva > 0 Then
                    ' Example: valtotal 1000, porc_iva 19 and rte_iva 15 give 1000 × 0.19 × 0.15 =
                    ' 28.5.
                    valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                Else
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                End If
                Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)
                ' Example: with the values above and rte_fte 2.5, the result is 1190 − 25 − 28.5 =
                ' 1136.5.
                pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
                Lb_15.Text = FormatNumber(pagtotal, 2)
                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
            Next
        ElseIf nameform = "AJUSTE_ANE" Then
            ' AJUSTE_ANE uses the same rrLbx_5 column and the same formulas as the NUEVO_GASTO "E"
            ' case, without needing hpm2.
            For i = 1 To rrLbx_5.Items.Count
                valtotal = valtotal + rrLbx_5.Items(i - 1).SubItems(7).Text
                If rte_iva > 0 Then
                    valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                Else
                    Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                End If
                Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)
                pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
                Lb_15.Text = FormatNumber(pagtotal, 2)
                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
            Next
        Else
            For i = 1 To rLbx_2.Items.Count
                ' For COBRO with TB_22 shown, column 2 is reduced by columns 3 to 6 and increased
                ' by column 7; with TB_22 hidden, columns 2 to 6 are all added.
                If nameform = "COBRO" And TB_22.Visible = True Then
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(2).Text - rLbx_2.Items(i - 1).SubItems(3).Text - rLbx_2.Items(i - 1).SubItems(4).Text - rLbx_2.Items(i - 1).SubItems(5).Text - rLbx_2.Items(i - 1).SubItems(6).Text + rLbx_2.Items(i - 1).SubItems(7).Text
                ElseIf nameform = "COBRO" Then
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(2).Text + rLbx_2.Items(i - 1).SubItems(3).Text + rLbx_2.Items(i - 1).SubItems(4).Text + rLbx_2.Items(i - 1).SubItems(5).Text + rLbx_2.Items(i - 1).SubItems(6).Text
                ElseIf nameform = "PAGOPRESTAMO" Then
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(2).Text + rLbx_2.Items(i - 1).SubItems(3).Text + rLbx_2.Items(i - 1).SubItems(4).Text
                ElseIf nameform = "O_COMPRA" Then
                    ' O_COMPRA sets pagtotal and Lb_15 to the running sum on each row. After the
                    ' loop it reaches the last Else, which also puts the sum in Lb_13.
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(5).Text
                    pagtotal = valtotal
                    Lb_15.Text = FormatNumber(valtotal, 2)
                ElseIf nameform = "PAGO" Then
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(2).Text - rLbx_2.Items(i - 1).SubItems(3).Text - rLbx_2.Items(i - 1).SubItems(4).Text - rLbx_2.Items(i - 1).SubItems(5).Text - rLbx_2.Items(i - 1).SubItems(6).Text
                ElseIf nameform = "PAGO2" Then 'PAGO2
                    ' PAGO2 reads a different layout, adding columns 7, 8 and 9.
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(7).Text + rLbx_2.Items(i - 1).SubItems(8).Text + rLbx_2.Items(i - 1).SubItems(9).Text
                ElseIf nameform = "CRUCE_CL" Then
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(3).Text
                ElseIf nameform = "CRUCE_PV" Then
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(3).Text
                ElseIf nameform = "NDE" Then
                    ' The row amount is the product of columns 5 and 6. It feeds both the tax
                    ' accumulation and valtotal.
                    Dim vtotal As Double = rLbx_2.Items(i - 1).SubItems(5).Text * rLbx_2.Items(i - 1).SubItems(6).Text
                    Dim valiva As Double
                    ' Characters 2 and 3 of ParametrosAndroid act as two flags. When character 2
                    ' is "1", each row's own rate from column 8 is used; otherwise the flat
                    ' porc_iva applies. When character 3 is "1", the amount is treated as already
                    ' containing the tax, so the tax is extracted by dividing by 1 + rate. A
                    ' string shorter than three characters makes Mid return an empty string, which
                    ' lands in the final Else.
                    If Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        ' Example: vtotal 119, val10_dcto 10 and valiva 19 give 119 × 0.9 / 1.19 ×
                        ' 0.19 = 17.1.
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) / (1 + valiva / 100) * (valiva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "0" Then
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        ' With tax added on top, the same discounted amount of 107.1 at 19 gives
                        ' 20.349.
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) * (valiva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "0" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) / (1 + valiva / 100) * porc_iva / 100
                    Else
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) * porc_iva / 100
                    End If
                    valtotal = valtotal + vtotal
                    ' When Lb_15 is hidden, only the sums accumulate and no withholding labels or
                    ' pagtotal are set inside the loop.
                    If Lb_15.Visible = True Then
                        ' With tipo_ico "P", porc_propina is added on top instead of tax and
                        ' withholdings; for example, 1000 at 10 gives 1100. For NDE, the block
                        ' after the loop still recomputes pagtotal without porc_propina.
                        If tipo_ico = "P" Then 'Propina al Consumo
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_ica > 0 Then
                                ' rte_ica is a per-thousand rate on the discounted total; for
                                ' example, 1000 with no discount and rte_ica 10 gives 10.
                                valor_rte_ica = valtotal * (1 - val10_dcto / 100) * (rte_ica / 1000)
                                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                            Else
                                ' The integer 0 is shown unformatted as "0", unlike the
                                ' two-decimal text in the other branch.
                                Lb_38.Text = 0
                            End If
                            If rte_iva > 0 Then
                                ' The rte_iva withholding is taken from the tax accumulated so
                                ' far, not from valtotal, so per-row rates are respected.
                                valor_rte_iva = total_IVA * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If
                            Lb_33.Text = FormatNumber(valtotal * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            ' If both flags are "1", the total already holds the tax. If only
                            ' character 2 is "1", the accumulated tax is added. If only character
                            ' 3 is "1", no tax is added but withholdings are subtracted. If
                            ' neither is "1", the flat porc_iva is added.
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                    pagtotal = valtotal
                                Else
                                    pagtotal = valtotal + total_IVA
                                End If
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                pagtotal = (valtotal) - (valtotal * rte_fte / 100) - valor_rte_iva
                            Else
                                pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
                            End If
                            Lb_15.Text = FormatNumber(pagtotal, 2)
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                Lb_18.Text = FormatNumber(total_IVA, 2)
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                ' This extracts the tax contained in an inclusive total; for
                                ' example, 119 − 119 / 1.19 = 19.
                                Lb_18.Text = FormatNumber(valtotal - (valtotal / (1 + porc_iva / 100)), 2)
                            Else
                                Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                            End If
                        End If
                    End If
                ElseIf nameform = "ND" Then 'Nota debito
                    ' ND multiplies columns 4 and 5 and always applies the flat porc_iva, with no
                    ' ParametrosAndroid flags.
                    valtotal = valtotal + (rLbx_2.Items(i - 1).SubItems(4).Text * rLbx_2.Items(i - 1).SubItems(5).Text)
                    If Lb_15.Visible = True Then
                        If tipo_ico = "P" Then 'Propina al Consumo
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_iva > 0 Then
                                valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If
                            Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)
                            pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
                            Lb_15.Text = FormatNumber(pagtotal, 2)
                            Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                        End If
                    End If
                ElseIf nameform = "NC" Then 'Nota credito
                    ' NC follows the same formulas and flag handling as NDE, on the same columns.
                    Dim vtotal As Double = rLbx_2.Items(i - 1).SubItems(5).Text * rLbx_2.Items(i - 1).SubItems(6).Text 'Total
                    Dim valiva As Double
                    If Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) / (1 + valiva / 100) * (valiva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "0" Then
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) * (valiva / 100)
                    ElseIf Mid(ParametrosAndroid, 2, 1) = "0" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) / (1 + valiva / 100) * porc_iva / 100
                    Else
                        valiva = rLbx_2.Items(i - 1).SubItems(8).Text
                        total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) * porc_iva / 100
                    End If
                    valtotal = valtotal + vtotal
                    If Lb_15.Visible = True Then
                        If tipo_ico = "P" Then 'Propina al Consumo
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_ica > 0 Then
                                valor_rte_ica = valtotal * (1 - val10_dcto / 100) * (rte_ica / 1000)
                                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                            Else
                                Lb_38.Text = 0
                            End If

                            If rte_iva > 0 Then
                                valor_rte_iva = total_IVA * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If

                            Lb_33.Text = FormatNumber(valtotal * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                    pagtotal = valtotal
                                Else
                                    pagtotal = valtotal + total_IVA
                                End If
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                pagtotal = (valtotal) - (valtotal * rte_fte / 100) - valor_rte_iva
                            Else
                                pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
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
                    ' More than eight columns selects the wider layout, with the amount in column
                    ' 9 and the rate in column 11. Otherwise the amount is in column 5 and the
                    ' rate in column 7.
                    If rLbx_2.Columns.Count > 8 Then 'compras
                        Dim vtotal As Double = rLbx_2.Items(i - 1).SubItems(9).Text
                        Dim valiva As Double
                        ' In the wide layout, tax only accumulates when character 2 is "1";
                        ' otherwise total_IVA stays zero for these rows.
                        If Mid(ParametrosAndroid, 2, 1) = "1" Then
                            valiva = rLbx_2.Items(i - 1).SubItems(11).Text
                            If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) / (1 + valiva / 100) * (valiva / 100)
                            Else
                                total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) * (valiva / 100)
                            End If
                        End If
                        valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(9).Text
                    Else
                        If Mid(ParametrosAndroid, 2, 1) = "1" Then
                            Dim vtotal As Double = rLbx_2.Items(i - 1).SubItems(5).Text
                            Dim valiva As Double
                            ' valiva is only read for FACTURA. For PEDIDO it is never assigned and
                            ' stays 0, so those rows add no tax in the narrow layout.
                            If nameform = "FACTURA" Then
                                valiva = rLbx_2.Items(i - 1).SubItems(7).Text
                            End If
                            If Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                                total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) / (1 + valiva / 100) * (valiva / 100)
                            ElseIf Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "0" Then
                                total_IVA = total_IVA + vtotal * (1 - val10_dcto / 100) * (valiva / 100)
                            Else
                                ' This is reached only when character 2 is "1" and character 3 is
                                ' neither "1" nor "0". It applies the row rate without the
                                ' discount.
                                total_IVA = total_IVA + (vtotal * valiva / 100)
                            End If
                        End If
                        valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(5).Text
                    End If
                    If Lb_15.Visible = True Then
                        If tipo_ico = "P" Then 'Propina al Consumo
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_ica > 0 Then
                                valor_rte_ica = valtotal * (1 - val10_dcto / 100) * (rte_ica / 1000)
                                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                            Else
                                Lb_38.Text = 0
                            End If
                            If rte_iva > 0 Then
                                valor_rte_iva = total_IVA * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If
                            ' When prices include tax, the withholding base removes the tax first;
                            ' for example, 1190 / 1.19 = 1000, and at rte_fte 2.5 that gives 25.
                            If Mid(ParametrosAndroid, 3, 1) = "1" Then 'estamos con iva incluido
                                Lb_33.Text = FormatNumber((valtotal / (1 + porc_iva / 100)) * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            Else
                                Lb_33.Text = FormatNumber(valtotal * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                            End If
                            If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                If Mid(ParametrosAndroid, 3, 1) = "1" Then
                                    pagtotal = valtotal
                                Else
                                    pagtotal = valtotal + total_IVA
                                End If
                            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" Then
                                pagtotal = (valtotal) - (valtotal * rte_fte / 100) - valor_rte_iva
                            Else
                                pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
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
                    ' COMPRA uses the same column-count test as FACTURA to find the amount, but
                    ' ignores per-row rates.
                    If rLbx_2.Columns.Count > 8 Then ' compras
                        valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(9).Text
                    Else
                        valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(5).Text
                    End If
                    If Lb_15.Visible = True Then
                        If tipo_ico = "P" Then 'Propina al Consumo
                            Lb_15.Text = FormatNumber(valtotal * (1 + porc_propina / 100), 2)
                            pagtotal = valtotal * (1 + porc_propina / 100)
                        Else
                            If rte_iva > 0 Then
                                valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            Else
                                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                            End If
                            Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)
                            pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
                            Lb_15.Text = FormatNumber(pagtotal, 2)
                            Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                        End If
                    End If
                ElseIf nameform = "NUEVO_GASTO" Then
                    ' Without hpm2 "E", NUEVO_GASTO sums column 3 of rLbx_2 and applies the flat
                    ' porc_iva.
                    valtotal = valtotal + rLbx_2.Items(i - 1).SubItems(3).Text
                    If rte_iva > 0 Then
                        valor_rte_iva = valtotal * (porc_iva / 100) * (rte_iva / 100)
                        Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                    Else
                        Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                    End If
                    Lb_33.Text = FormatNumber(valtotal * rte_fte / 100, 2)
                    pagtotal = (valtotal * (1 + porc_iva / 100)) - (valtotal * rte_fte / 100) - valor_rte_iva
                    Lb_15.Text = FormatNumber(pagtotal, 2)
                    Lb_18.Text = FormatNumber(valtotal * (porc_iva / 100), 2)
                End If
            Next
        End If
        ' This block overwrites the labels and pagtotal that the loop left for these four forms,
        ' whatever tipo_ico is. It ends with Exit Sub, so the later blocks never run for them.
        If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Then
            Dim val_dcto As Double
            If Mid(ParametrosAndroid, 3, 1) = "1" Then ' el precio tiene iva incluido
                ' Example: valtotal 1190 with tax included, porc_iva 19 and val10_dcto 10 gives
                ' 1000 × 0.10 = 100.
                val_dcto = (valtotal / (1 + porc_iva / 100)) * val10_dcto / 100
            Else
                val_dcto = valtotal * val10_dcto / 100
            End If
            Lb_42.Text = FormatNumber(val_dcto, 2)
            Dim val_subtotal As Double
            If Mid(ParametrosAndroid, 3, 1) = "1" Then ' el precio tiene iva incluido
                If Mid(ParametrosAndroid, 2, 1) = "1" Then
                    ' Here the accumulated tax is already net of the discount, so it is subtracted
                    ' from the discounted total; for example, 1190 with no discount minus 190
                    ' gives 1000.
                    val_subtotal = (valtotal * (1 - val10_dcto / 100)) - total_IVA
                Else
                    val_subtotal = (valtotal / (1 + porc_iva / 100)) * (1 - val10_dcto / 100)
                End If
            Else
                val_subtotal = valtotal * (1 - val10_dcto / 100)
            End If
            Lb_43.Text = FormatNumber(val_subtotal, 2)
            ' The four branches cover the combinations of the two ParametrosAndroid flags. Only
            ' the last two recompute total_IVA at the flat porc_iva from the discounted subtotal.
            If Mid(ParametrosAndroid, 3, 1) = "1" And Mid(ParametrosAndroid, 2, 1) = "1" Then 'si tiene descuento y el precio tiene iva no lo calculamos
                Lb_18.Text = FormatNumber(total_IVA, 2)
                ' Dividing by 1 − val10_dcto / 100 removes the discount again, so Lb_13 shows the
                ' pre-discount amount without tax.
                Lb_13.Text = FormatNumber(val_subtotal / (1 - val10_dcto / 100), 2)
                ' Withholdings in this block also require TB_37 or TB_38 to be visible; otherwise
                ' they are forced to zero even when rte_iva or rte_ica is set.
                If rte_iva > 0 And TB_37.Visible = True Then
                    valor_rte_iva = total_IVA * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If
                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                If rte_ica > 0 And TB_38.Visible = True Then
                    valor_rte_ica = val_subtotal * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If

                ' Example: subtotal 1000, tax 190, rte_fte 2.5, rte_iva 15 and rte_ica 10 give
                ' 1190 − 25 − 28.5 − 10 = 1126.5.
                pagtotal = (val_subtotal + total_IVA) - (val_subtotal * rte_fte / 100) - valor_rte_iva - valor_rte_ica
                Lb_15.Text = FormatNumber(pagtotal, 2)
            ElseIf Mid(ParametrosAndroid, 3, 1) = "0" And Mid(ParametrosAndroid, 2, 1) = "1" Then 'con iva no incluido
                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(valtotal, 2)
                If rte_iva > 0 And TB_37.Visible = True Then
                    valor_rte_iva = total_IVA * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If
                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                If rte_ica > 0 And TB_38.Visible = True Then
                    valor_rte_ica = val_subtotal * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If
                pagtotal = (val_subtotal + total_IVA) - (val_subtotal * rte_fte / 100) - valor_rte_iva - valor_rte_ica
                Lb_15.Text = FormatNumber(pagtotal, 2)
            ElseIf Mid(ParametrosAndroid, 3, 1) = "1" And Mid(ParametrosAndroid, 2, 1) = "0" Then 'si tiene descuento y el precio tiene iva
                ' The tax summed in the loop is replaced with the flat porc_iva on the discounted
                ' net subtotal.
                total_IVA = val_subtotal * porc_iva / 100
                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(valtotal, 2)
                pagtotal = val_subtotal + total_IVA
                If rte_iva > 0 And TB_37.Visible = True Then 'rte_iva es mayor que 0 y no está incluido
                    valor_rte_iva = val_subtotal * (porc_iva / 100) * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If

                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                If rte_ica > 0 And TB_38.Visible = True Then
                    valor_rte_ica = val_subtotal * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If
                Lb_38.Text = FormatNumber(valor_rte_ica, 2)
                ' Only this branch rewrites Lb_33 here; the other branches keep the value the loop
                ' left.
                Lb_33.Text = FormatNumber((valtotal / (1 + porc_iva / 100)) * (1 - val10_dcto / 100) * rte_fte / 100, 2)
                ' The tax added back is porc_iva on the subtotal, which matches the total_IVA
                ' computed above.
                pagtotal = (val_subtotal * (1 + porc_iva / 100)) - (val_subtotal * rte_fte / 100) - valor_rte_iva - valor_rte_ica
                Lb_15.Text = FormatNumber(pagtotal, 2)
            Else 'el precio y tampoco hay iva
                total_IVA = val_subtotal * porc_iva / 100

                Lb_18.Text = FormatNumber(total_IVA, 2)
                Lb_13.Text = FormatNumber(valtotal, 2)
                pagtotal = val_subtotal + total_IVA
                If rte_iva > 0 And TB_37.Visible = True Then
                    valor_rte_iva = val_subtotal * (porc_iva / 100) * (rte_iva / 100)
                Else
                    valor_rte_iva = 0
                End If
                Lb_34.Text = FormatNumber(valor_rte_iva, 2)
                If rte_ica > 0 And TB_38.Visible = True Then
                    valor_rte_ica = val_subtotal * (rte_ica / 1000)
                Else
                    valor_rte_ica = 0
                End If
                pagtotal = (val_subtotal * (1 + porc_iva / 100)) - (val_subtotal * rte_fte / 100) - valor_rte_iva - valor_rte_ica
                Lb_15.Text = FormatNumber(pagtotal, 2)
            End If
            ' Both balances are derived from the final pagtotal, so they must come after every
            ' branch has set it.
            Lb_48.Text = FormatNumber(pagtotal - val_tot_anticipo, 2)
            Lb_58.Text = FormatNumber(pagtotal - value_bank2, 2)
            ' Leaving here keeps the Else at the end from overwriting Lb_13 with the raw valtotal.
            Exit Sub
        End If

        ' These forms skip ParametrosAndroid entirely and always apply the discount, then the flat
        ' porc_iva on top.
        If nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Or nameform = "ND" Or nameform = "AJUSTE_ANE" Then

            ' Example: valtotal 1000 and val10_dcto 5 give 950; at porc_iva 19 the tax is 180.5.
            Dim val_subtotal As Double = valtotal * (1 - val10_dcto / 100)

            Lb_43.Text = FormatNumber(val_subtotal, 2)
            total_IVA = val_subtotal * porc_iva / 100
            Lb_18.Text = FormatNumber(total_IVA, 2)

            Lb_13.Text = FormatNumber(valtotal, 2)
            pagtotal = val_subtotal + total_IVA
            ' Unlike the loop, these withholdings also depend on the visibility of TB_37 and
            ' TB_38. Lb_34 and Lb_38 are not rewritten here.
            If rte_iva > 0 And TB_37.Visible = True Then
                valor_rte_iva = val_subtotal * (porc_iva / 100) * (rte_iva / 100)
            Else
                valor_rte_iva = 0
            End If
            If rte_ica > 0 And TB_38.Visible = True Then
                valor_rte_ica = val_subtotal * (rte_ica / 1000)
            Else
                valor_rte_ica = 0
            End If
            ' Example: subtotal 950 with porc_iva 19, rte_fte 2.5 and no other withholdings gives
            ' 1130.5 − 23.75 = 1106.75.
            pagtotal = (val_subtotal * (1 + porc_iva / 100)) - (val_subtotal * rte_fte / 100) - valor_rte_iva - valor_rte_ica
            ' When trm_valor is positive and CB_53 does not show "COP" (in any letter case), the
            ' amount is multiplied by trm_valor; for example, 100 × 4000 gives 400000. Only Lb_15
            ' shows the converted figure.
            If trm_valor > 0 And CB_53.Text <> "COP" Then
                pagtotal = pagtotal * trm_valor
            End If
            Lb_15.Text = FormatNumber(pagtotal, 2)
        Else
            ' Every other form, such as COBRO, PAGO or the CRUCE ones, only shows the raw
            ' accumulated sum.
            Lb_13.Text = FormatNumber(valtotal, 2)
        End If
        Exit Sub
MakeError:
        ' recSet is closed only while it is still open, so the handler does not fail on a reader
        ' that is already closed.
        If recSet.IsClosed = False Then recSet.Close()

        MsgBox("Error " & Err.Description)
    End Sub

End Class
