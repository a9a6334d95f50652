Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Web
Imports System.Media
Imports textboxAutoExplicativoVB
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports generaxml_data
Imports System.Drawing.Imaging
Imports System.Linq

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This handler validates the amount in TB_9 when focus leaves it. It then adds or updates a
    ''' row of rLbx_2 whose layout depends on nameform, and in most branches recalculates through
    ''' calcpaque.
    ''' </summary>
    Private Sub TB_9_Leave(sender As Object, e As System.EventArgs) Handles TB_9.Leave
        ' An empty field is left alone and shows no message.
        If TB_9.Text <> "" Then
            ' The amount has passed the numeric check. From here, nameform picks one branch. The
            ' first branch whose conditions match runs, and most branches return through Exit Sub.
            ' If no branch matches, the handler ends after the reformatting above, so no row is
            ' added and indexlistv keeps its value.
            If IsNumeric(TB_9.Text) = True Then
                ' The IsNumeric check above guards this implicit conversion from text.
                val5 = TB_9.Text
                ' The field is reformatted in place with two decimals in the current culture, for
                ' example "1234.5" becomes "1,234.50" where the comma groups thousands.
                TB_9.Text = FormatNumber(val5, 2)

                ' Under Option Compare Text these name checks ignore case. When TB_22 is visible,
                ' no later branch matches COBRO or PAGO, so only the formatting above takes
                ' effect.
                If (nameform = "COBRO" Or nameform = "PAGO") And TB_22.Visible = False Then
                    ' An empty indexlistv means a new row is added; otherwise the selected row of
                    ' rLbx_2 is edited.
                    If indexlistv = "" And rLbx_1.SelectedItems.Count > 0 Then
                        ' The row text is the count plus one at the time of adding, so the third
                        ' row added to an empty list reads "3".
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        ' Sub-item 0 is the counter text, so this value lands at index 1. The full
                        ' layout of the new row is: 1 the rLbx_1 column, 2 val1, 3 val2, 4
                        ' porc_iva, 5 val4, 6 val5, 7 the rLbx_1 column 7. The edit path below
                        ' writes indexes 2 to 6 of this same layout.
                        NewLi.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(1).Text)
                        NewLi.SubItems.Add(FormatNumber(val1, 2))
                        NewLi.SubItems.Add(FormatNumber(val2, 2))
                        NewLi.SubItems.Add(FormatNumber(porc_iva, 2))
                        NewLi.SubItems.Add(FormatNumber(val4, 2))
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        ' Column 7 of the selected rLbx_1 row is read, so that row needs at least
                        ' eight sub-items.
                        NewLi.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(7).Text)
                        ' The row is added before the entry fields are cleared. The add uses
                        ' values already read from the form, so the clearing does not affect it.
                        rLbx_2.Items.Add(NewLi)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        ' With TB_9 emptied, leaving the field again without typing hits the empty
                        ' check at the top, so no duplicate row is added.
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' Editing leaves columns 1 and 7 as they were when the row was added.
                        rLbx_2.SelectedItems(0).SubItems(2).Text = FormatNumber(val1, 2)
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val2, 2)
                        rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(porc_iva, 2)
                        rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val5, 2)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    ElseIf indexlistv = "" And rLbx_1.SelectedItems.Count = 0 And Lb_15.Text <> "" Then
                        Mensaje = av_141
                        ' vbDefaultButton2 makes No the default answer, so pressing Enter declines
                        ' the row.
                        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                        Título = av_142
                        Respuesta = MsgBox(Mensaje, Estilo, Título)
                        ' If the user answers No, nothing is added. indexlistv is still reset and
                        ' calcpaque still runs below.
                        If Respuesta = vbYes Then
                            Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                            ' With no rLbx_1 row to copy from, column 1 gets 0. The row ends after
                            ' val5, at index 6, without the column 7 that the other add path
                            ' writes.
                            NewLi.SubItems.Add(0)
                            NewLi.SubItems.Add(FormatNumber(val1, 2))
                            NewLi.SubItems.Add(FormatNumber(val2, 2))
                            NewLi.SubItems.Add(FormatNumber(porc_iva, 2))
                            NewLi.SubItems.Add(FormatNumber(val4, 2))
                            NewLi.SubItems.Add(FormatNumber(val5, 2))
                            rLbx_2.Items.Add(NewLi)
                            Lb_12.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_7.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                        End If
                    End If
                    ' indexlistv is reset on every path of this branch, so the next entry adds a
                    ' new row.
                    indexlistv = ""
                    ' Totals are recalculated after the list change so they include this row.
                    calcpaque()
                    ' Focus goes back to rLbx_1 so the next source row can be picked.
                    rLbx_1.Focus()
                    Exit Sub
                ElseIf nameform = "PAGO2" Then
                    ' The PAGO2 add path does not check any selection. It builds a row of 10
                    ' sub-items, counter included. The date is at 1, Lb_15 at 2, TB_14 at 3, Lb_12
                    ' at 4, TB_16 at 5, TB_6 at 6, porc_iva at 7, val4 at 8 and val5 at 9.
                    If indexlistv = "" Then
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        ' The date is written as year-month-day.
                        NewLi.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))
                        NewLi.SubItems.Add(Lb_15.Text)
                        NewLi.SubItems.Add(TB_14.Text)
                        NewLi.SubItems.Add(Lb_12.Text)
                        NewLi.SubItems.Add(TB_16.Text)
                        NewLi.SubItems.Add(TB_6.Text)
                        NewLi.SubItems.Add(FormatNumber(porc_iva, 2))
                        NewLi.SubItems.Add(FormatNumber(val4, 2))
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(NewLi)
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
                        ' The edit path rewrites every index from 1 to 9, so an edited PAGO2 row
                        ' is fully rebuilt from the current fields.
                        rLbx_2.SelectedItems(0).SubItems(1).Text = Format(fecha_pago, "yyyy-MM-dd")
                        rLbx_2.SelectedItems(0).SubItems(2).Text = Lb_15.Text
                        rLbx_2.SelectedItems(0).SubItems(3).Text = TB_14.Text
                        rLbx_2.SelectedItems(0).SubItems(4).Text = Lb_12.Text
                        rLbx_2.SelectedItems(0).SubItems(5).Text = TB_16.Text
                        rLbx_2.SelectedItems(0).SubItems(6).Text = TB_6.Text
                        rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(porc_iva, 2)
                        rLbx_2.SelectedItems(0).SubItems(8).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems(0).SubItems(9).Text = FormatNumber(val5, 2)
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
                    ' PAGO2 sends focus to TB_4, which was just cleared, ready for the next
                    ' payment entry.
                    TB_4.Focus()
                    Exit Sub
                ElseIf nameform = "NC" Or nameform = "NDE" Then
                    ' The NC and NDE layout is: 1 TB_1, 2 codeProd, 3 TB_16, 4 val3, 5 val4, 6
                    ' val5, then CB_39 when visible, and last numero4_IVA.
                    If indexlistv = "" Then
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        NewLi.SubItems.Add(TB_1.Text)
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)
                        NewLi.SubItems.Add(FormatNumber(val3, 2))
                        NewLi.SubItems.Add(FormatNumber(val4, 2))
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        ' numero4_IVA lands at index 7 when CB_39 is hidden and at index 8 when it
                        ' is shown.
                        If CB_39.Visible = True Then
                            NewLi.SubItems.Add(CB_39.Text)
                        End If
                        ' Here numero4_IVA is formatted with two decimals. The PEDIDO and
                        ' COMPRA/FACTURA branches add it unformatted.
                        NewLi.SubItems.Add(FormatNumber(numero4_IVA, 2))

                        rLbx_2.Items.Add(NewLi)
                        ' The add path keeps TB_1 for the next row, while the edit path below also
                        ' clears TB_1.
                        Lb_15.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_16.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' The edit path rewrites indexes 1 to 6, and index 7 only while CB_39 is
                        ' visible.
                        rLbx_2.SelectedItems(0).SubItems(1).Text = TB_1.Text
                        rLbx_2.SelectedItems(0).SubItems(2).Text = codeProd
                        rLbx_2.SelectedItems(0).SubItems(3).Text = TB_16.Text
                        ' The edit path leaves the numero4_IVA column as it was.
                        rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val3, 2)
                        rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val5, 2)
                        If CB_39.Visible = True Then
                            rLbx_2.SelectedItems(0).SubItems(7).Text = CB_39.Text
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
                    ' Totals are recalculated after both the add and the edit paths.
                    calcpaque()
                    rLbx_1.Focus()
                    Exit Sub
                ElseIf nameform = "ND" Then
                    ' ND uses the NC layout without the val3 column and without numero4_IVA. The
                    ' layout is 1 TB_1, 2 codeProd, 3 TB_16, 4 val4, 5 val5, then CB_39 at 6 when
                    ' it is visible.
                    If indexlistv = "" Then
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        NewLi.SubItems.Add(TB_1.Text)
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)

                        NewLi.SubItems.Add(FormatNumber(val4, 2))
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        If CB_39.Visible = True Then
                            NewLi.SubItems.Add(CB_39.Text)
                        End If
                        rLbx_2.Items.Add(NewLi)
                        Lb_15.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_16.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(1).Text = TB_1.Text
                        rLbx_2.SelectedItems(0).SubItems(2).Text = codeProd
                        rLbx_2.SelectedItems(0).SubItems(3).Text = TB_16.Text
                        rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val5, 2)
                        If CB_39.Visible = True Then
                            rLbx_2.SelectedItems(0).SubItems(7).Text = CB_39.Text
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
                    ' ND sends focus to TB_16, while NC and NDE send it to rLbx_1.
                    TB_16.Focus()
                    Exit Sub
                ElseIf nameform = "PEDIDO" And codeProd <> "" And val5 > 0 And rLbx_2.Columns.Count > 8 Then
                    ' valbrut is declared once and shared by the add and edit paths. Each path
                    ' computes it with the same formula.
                    Dim valbrut As Double
                    If indexlistv = "" Then
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        ' The layout is: 1 codeProd, 2 TB_16, 3 dcto_ccial, 4 date, 5 val1, 6
                        ' val4, 7 val5, 8 valbrut, 9 valbrut × val4, 10 numero4_IVA, and 11 a
                        ' second numero4_IVA when present.
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)
                        NewLi.SubItems.Add(FormatNumber(dcto_ccial, 2))
                        NewLi.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))
                        NewLi.SubItems.Add(FormatNumber(val1, 2))
                        NewLi.SubItems.Add(FormatNumber(val4, 2))
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        ' The net figure applies both percentage discounts one after the other.
                        ' For example, val5 100, dcto_ccial 10 and val1 5 give 100 × 0.90 × 0.95 =
                        ' 85.50.
                        valbrut = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)
                        NewLi.SubItems.Add(FormatNumber(valbrut, 2))
                        ' This column is the net figure times val4. With the 85.50 above and val4
                        ' 3 it reads 256.50.
                        NewLi.SubItems.Add(FormatNumber(valbrut * val4, 2))
                        ' numero4_IVA is added as is, without FormatNumber, so it shows in its
                        ' default text form.
                        NewLi.SubItems.Add(numero4_IVA)
                        ' Lists with more than 11 columns get numero4_IVA twice.
                        If rLbx_2.Columns.Count > 11 Then
                            NewLi.SubItems.Add(numero4_IVA)
                        End If
                        rLbx_2.Items.Add(NewLi)
                        ' The new row is scrolled into view.
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        ' Clearing codeProd means another leave of TB_9 adds no row until a new
                        ' product code is set, because this branch requires codeProd to be
                        ' non-empty.
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_5.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' The edit path rewrites indexes 3 to 9. The product code, the text at
                        ' index 2 and the numero4_IVA columns stay as they were added.
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(dcto_ccial, 2)
                        rLbx_2.SelectedItems(0).SubItems(4).Text = Format(fecha_pago, "yyyy-MM-dd")
                        rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val1, 2)
                        rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val5, 2)
                        valbrut = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)
                        ' The same formula as the add path is used here, so the net and extended
                        ' columns stay consistent after an edit.
                        rLbx_2.SelectedItems(0).SubItems(8).Text = FormatNumber(valbrut, 2)
                        rLbx_2.SelectedItems(0).SubItems(9).Text = FormatNumber(valbrut * val4, 2)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_5.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    ' calcpaque runs after the row is added or edited, so the totals include the
                    ' new figures.
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub
                ElseIf (nameform = "COMPRA" Or nameform = "FACTURA" Or nameform = "PEDIDO") And
                    codeProd <> "" And val5 > 0 Then

                    ' InStr returns 0 when "12Z" is absent from permisos. Under Option Compare
                    ' Text this search ignores case.
                    If InStr(1, permisos, "12Z") = 0 And nameform = "FACTURA" Then
                        ' TB_9 is disabled before the stock check runs. A FACTURA entry without
                        ' the "12Z" permission therefore leaves TB_9 disabled, even when the stock
                        ' check then stops the entry.
                        TB_9.Enabled = False
                    End If

                    ' When this check stops the entry, no row is added, indexlistv is not reset
                    ' and totals are not recalculated. TB_9 keeps its formatted amount.
                    If tip_inv = "C" And cant_inv_actual < val4 And TextBox52.Text = "" And nameform <> "COMPRA" Then
                        ' For example, with tip_inv "C", cant_inv_actual 2 and val4 3 on a FACTURA
                        ' with TextBox52 empty, av_245 is shown and the handler returns. The same
                        ' entry on a COMPRA is allowed.
                        MessageBox.Show(av_245, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Exit Sub
                    End If
                    If indexlistv = "" Then
                        ' The layout is: 1 codeProd, 2 TB_16, 3 a val4-based figure, 4 val5, 5 the
                        ' total, then a TB_17 or 0 column where applicable, and last numero4_IVA.
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)
                        ' For FACTURA with tipo_ico "A", the state of TB_8 decides the column.
                        ' When TB_8 is disabled, column 3 holds val5 adjusted by val4 as a
                        ' percentage. When TB_8 is enabled, it holds val4 itself.
                        If tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = False Then
                            ' val8 keeps this val4 so that the edit path can rebuild the same
                            ' column from val8 later.
                            val8 = val4
                            If val4 < 0 Then
                                ' A negative val4 divides instead of multiplies. With val5 100,
                                ' val4 19 gives 119.00, and val4 -10 gives 100 / 0.90 = 111.11.
                                NewLi.SubItems.Add(FormatNumber(val5 / (1 + (val4 / 100)), 2))
                            Else
                                ' A val4 of 0 leaves val5 unchanged, for example 100 stays 100.00.
                                NewLi.SubItems.Add(FormatNumber(val5 * (1 + (val4 / 100)), 2))
                            End If
                        ElseIf tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = True Then
                            ' val8 is not updated here, so it keeps whatever an earlier entry
                            ' stored. The FACTURA edit path below reads that val8.
                            NewLi.SubItems.Add(FormatNumber(val4, 2))
                        ElseIf tipo_ico = "A" And nameform = "COMPRA" Then
                            ' COMPRA stores val8 too, but its edit path writes val4 directly.
                            val8 = val4
                            NewLi.SubItems.Add(FormatNumber(val4, 2))
                        Else
                            NewLi.SubItems.Add(FormatNumber(val4, 2))
                        End If

                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        ' When tipo_ico is "A", the total column holds val5 itself. Otherwise it
                        ' holds val5 × val4, for example 12.50 × 4 = 50.00.
                        If tipo_ico = "A" Then
                            NewLi.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            NewLi.SubItems.Add(FormatNumber(val5 * val4, 2))
                        End If
                        ' FACTURA without TB_17 adds 0 so that numero4_IVA still lands in the same
                        ' column.
                        If TB_17.Visible = True Then
                            NewLi.SubItems.Add(TB_17.Text)
                        ElseIf nameform = "FACTURA" Then
                            NewLi.SubItems.Add(0)
                        End If
                        ' numero4_IVA lands at index 7 when TB_17 is visible or nameform is
                        ' FACTURA. Otherwise it lands at index 6.
                        NewLi.SubItems.Add(numero4_IVA)
                        rLbx_2.Items.Add(NewLi)
                        ' The new row is scrolled into view so it shows even in a long list.
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                        ' CHANGE_PRICES must receive codeProd before it is cleared two lines
                        ' below.
                        CHANGE_PRICES.code_string = codeProd
                        ' Both values are set on every COMPRA, FACTURA or PEDIDO add. This happens
                        ' whether or not CHANGE_PRICES is shown below.
                        CHANGE_PRICES.costo_hoy = val5
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        ' This only applies to COMPRA when an earlier cost exists and differs.
                        ' Both answers show the same difference message; only Yes opens
                        ' CHANGE_PRICES.
                        If last_cost_comp > 0 And val5 <> last_cost_comp And nameform = "COMPRA" Then
                            ' vbDefaultButton2 makes No the default, so pressing Enter shows the
                            ' difference message without opening CHANGE_PRICES.
                            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                            Mensaje = av_425
                            Título = av_426
                            Respuesta = MsgBox(Mensaje, Estilo, Título)
                            If Respuesta = vbYes Then
                                ' The outer test already guarantees a positive last_cost_comp, a
                                ' different val5 and COMPRA. So in practice only the comparison of
                                ' val5 against last_cost_comp picks the message.
                                If last_cost_comp > 0 And val5 <> last_cost_comp And val5 > last_cost_comp And nameform = "COMPRA" Then
                                    ' The message shows the cost difference times cant_inv_actual,
                                    ' rounded to whole units. With 20 in stock, val5 15 and
                                    ' last_cost_comp 12, it shows 60.
                                    MessageBox.Show(av_422 & FormatNumber(cant_inv_actual * (val5 - last_cost_comp), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ElseIf last_cost_comp > 0 And val5 <> last_cost_comp And val5 < last_cost_comp And nameform = "COMPRA" Then
                                    ' A lower cost uses av_424 with the difference reversed. With
                                    ' 20 in stock, val5 10 and last_cost_comp 12, it shows 40.
                                    MessageBox.Show(av_424 & FormatNumber(cant_inv_actual * (last_cost_comp - val5), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                ' Show opens CHANGE_PRICES without waiting, so this handler goes
                                ' on to clear indexlistv, recalculate and move focus while that
                                ' form stays open.
                                CHANGE_PRICES.Show()
                                CHANGE_PRICES.Focus()
                            Else
                                ' On No, the same rising or falling message is shown, but
                                ' CHANGE_PRICES is not opened.
                                If last_cost_comp > 0 And val5 <> last_cost_comp And val5 > last_cost_comp And nameform = "COMPRA" Then
                                    MessageBox.Show(av_422 & FormatNumber(cant_inv_actual * (val5 - last_cost_comp), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ElseIf last_cost_comp > 0 And val5 <> last_cost_comp And val5 < last_cost_comp And nameform = "COMPRA" Then
                                    MessageBox.Show(av_424 & FormatNumber(cant_inv_actual * (last_cost_comp - val5), 0).ToString & " " & av_423, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If

                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' The edit path rewrites only indexes 3, 4 and 5, plus index 6 when TB_17
                        ' is visible. The code, the text at index 2 and numero4_IVA stay as they
                        ' were added.
                        If tipo_ico = "A" And nameform = "FACTURA" Then
                            ' This uses the val8 saved when the row was added, not the current
                            ' val4, and the add path's rule, so an edited row is built from the
                            ' same figure.
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(If(val8 < 0, val5 / (1 + (val8 / 100)), val5 * (1 + (val8 / 100))), 2)
                        ElseIf tipo_ico = "A" And nameform = "COMPRA" Then
                            ' For COMPRA and for every other case, column 3 is simply the current
                            ' val4.
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val4, 2)
                        Else
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val4, 2)
                        End If

                        rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val5, 2)
                        If tipo_ico = "A" Then
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val5, 2)
                        Else
                            ' The total column follows the same tipo_ico rule as the add path.
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val5 * val4, 2)
                        End If
                        If TB_17.Visible = True Then
                            ' When TB_17 is hidden, index 6 is left as it was, so a FACTURA row
                            ' keeps its 0.
                            rLbx_2.SelectedItems(0).SubItems(6).Text = TB_17.Text
                        End If
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    ' This line is reached after an add or an edit, but not when the stock check
                    ' returned early.
                    calcpaque()
                    ' Focus ends on TB_44 when it is visible and on TB_16 otherwise, whatever TB_7
                    ' received first.
                    If TB_7.Text <> "" And TB_7.Visible = True Then
                        TB_7.Focus()
                    End If
                    If TB_44.Visible = True Then
                        ' This focus call runs last, so it overrides the TB_7 focus set just
                        ' above.
                        TB_44.Focus()
                    Else
                        TB_16.Focus()
                    End If
                    Exit Sub
                ElseIf nameform = "NUEVO_GASTO" And codeProd <> "" And val5 > 0 And (CB_39.Text = "" Or hpm2 = "D") Then

                    ' The NUEVO_GASTO layout is: 1 codeProd, 2 TB_16, 3 val5, 4 TB_10 with
                    ' surrounding spaces trimmed. The edit path rewrites all four, including the
                    ' code.
                    If indexlistv = "" Then
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        NewLi.SubItems.Add(Trim(TB_10.Text))
                        rLbx_2.Items.Add(NewLi)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        codeProd = ""
                        TB_16.Text = ""
                        TB_10.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(1).Text = codeProd
                        rLbx_2.SelectedItems(0).SubItems(2).Text = TB_16.Text
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val5, 2)
                        rLbx_2.SelectedItems(0).SubItems(4).Text = Trim(TB_10.Text)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_10.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub
                ElseIf nameform = "NUEVO_GASTO" And hpm2 = "E" Then

                    ' This is reached with hpm2 "E" when the branch above did not match, such as
                    ' when CB_39 holds text, codeProd is empty or val5 is zero or less. Only focus
                    ' moves. No row is added, indexlistv is kept and calcpaque does not run.
                    TB_6.Focus()

                ElseIf nameform = "TRASLADO" Then
                    ' TRASLADO does not check codeProd or val5. The layout is 1 codeProd, 2 TB_16,
                    ' 3 val5, and the edit path rewrites only index 3.
                    If indexlistv = "" Then
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(NewLi)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val5, 2)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    End If
                    ' TRASLADO recalculates totals, unlike AJUSTE and ASIGNNOV below.
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub
                ElseIf nameform = "AJUSTE" Then
                    If indexlistv = "" Then
                        ' The AJUSTE layout is: 1 codeProd, 2 TB_16, 3 val3, 4 val5. The edit path
                        ' rewrites indexes 3 and 4.
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)
                        ' A digit count of -1 uses the regional default, while the edit path below
                        ' always uses 2 decimals.
                        NewLi.SubItems.Add(FormatNumber(val3, -1))
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(NewLi)
                        codeProd = ""
                        TB_16.Text = ""
                        ' AJUSTE also clears TB_7 on both paths, along with the amount field.
                        TB_7.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val3, 2)
                        rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val5, 2)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                        TB_7.Text = ""
                    End If
                    ' AJUSTE and ASIGNNOV return without calling calcpaque.
                    indexlistv = ""
                    TB_16.Focus()
                    Exit Sub
                ElseIf nameform = "ASIGNNOV" Then
                    If indexlistv = "" Then
                        ' The ASIGNNOV layout is: 1 codeProd, 2 TB_16, 3 val5. The edit path
                        ' rewrites only index 3.
                        Dim NewLi As New ListViewItem(rLbx_2.Items.Count + 1)
                        NewLi.SubItems.Add(codeProd)
                        NewLi.SubItems.Add(TB_16.Text)
                        NewLi.SubItems.Add(FormatNumber(val5, 2))
                        rLbx_2.Items.Add(NewLi)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val5, 2)
                        codeProd = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                    End If
                    indexlistv = ""
                    ' Focus returns to TB_16 for the next code, and no totals are recalculated.
                    TB_16.Focus()
                    Exit Sub
                End If
            Else
                ' Non-numeric text shows av_111 and is cleared.
                MessageBox.Show(av_111)
                ' The message is shown before the field is cleared. After that, leaving TB_9 again
                ' while it is still empty hits the empty check at the top and shows nothing.
                TB_9.Text = ""
            End If
        End If
    End Sub

End Class
