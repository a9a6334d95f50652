' Handles focus leaving TB_8. A numeric entry is stored in val4, shown again with two decimals,
' and then used either to append a row to the rLbx_2 ListView or to rewrite its selected row.
' Which columns get written depends on nameform and on form state such as tipoemp, the rLbx_2
' column count and whether TB_9 is enabled, and only the first matching branch runs. Shared fields
' (codeProd, val1, val5, dcto_ccial, numero4_IVA, indexlistv) must already hold the current
' product's data, with an empty indexlistv meaning add and a non-empty one meaning edit. Option
' Compare Text makes every string test here case-insensitive.
Option Compare Text

Imports TextBoxAutoExplicativo
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Information
Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports ThoughtWorks.QRCode.Codec
Imports System.Math
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Printing

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form


#Region "Recuadro TB_8"
    Private Sub TB_8_Leave(sender As Object, e As EventArgs) Handles TB_8.Leave

        ' An empty box does nothing at all: no message, no list change, no calcpaque.
        If TB_8.Text <> "" Then


            ' IsNumeric guards the implicit conversion of the text into val4 on the next line;
            ' anything else falls to the message at the end.
            If IsNumeric(TB_8.Text) Then

                val4 = TB_8.Text
                ' The box is reformatted before any branch runs, so a numeric entry that matches
                ' no branch is only redisplayed, for example 3 becomes 3.00.
                TB_8.Text = FormatNumber(val4, 2)

                ' Restaurant-type orders. This branch needs a product code and a description, and
                ' it only fires while TB_9 is disabled.
                If nameform = "PEDIDO" And tipoemp = "RES" And codeProd <> "" And TB_16.Text <> "" And TB_9.Enabled = False Then  'el codigo y la descripcion no estan vacios

                    Dim val_dcto As Double
                    ' indexlistv being empty selects the add path; any other value means a row was
                    ' picked for editing and the Else path rewrites the selected row.
                    If indexlistv = "" Then ' si es la primera vez que selecciono el products, es decir si lvitems esta vacio

                        ' The first column is a 1-based row number taken from the current count,
                        ' so with three rows already listed the new one shows 4.
                        Dim lvitems As New ListViewItem(rLbx_2.Items.Count + 1)
                        lvitems.SubItems.Add(codeProd)

                        lvitems.SubItems.Add(TB_16.Text)
                        lvitems.SubItems.Add(FormatNumber(val4, 2))
                        lvitems.SubItems.Add(FormatNumber(val5, 2))

                        ' The base value val5 is reduced by dcto_ccial percent and then by val1
                        ' percent. For example 100 with 10 and 5 gives 100 × 0.90 × 0.95 = 85.5,
                        ' and with val4 = 2 the row total becomes 171.00.
                        val_dcto = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)


                        ' This layout is number, code, description, val4, val5, total,
                        ' numero4_IVA, at indexes 0 to 6.
                        lvitems.SubItems.Add(FormatNumber(val_dcto * val4, 2))
                        lvitems.SubItems.Add(FormatNumber(numero4_IVA, 2))


                        rLbx_2.Items.Add(lvitems)
                        ' EnsureVisible scrolls the ListView so the row just added is on screen.
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                        ' The entry boxes and codeProd are cleared so the next product starts from
                        ' blank inputs.
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_5.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        codeProd = ""

                    Else
                        ' With nothing selected, the edit path changes no row and leaves the boxes
                        ' filled, although indexlistv is still reset below.
                        If rLbx_2.SelectedItems.Count > 0 Then
                            ' Only the val4 column and the total at index 5 are rewritten here;
                            ' the val5 and numero4_IVA columns keep the values they had when the
                            ' row was added.
                            rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val4, 2)

                            val_dcto = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)

                            rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val_dcto * val4, 2)

                            codeProd = ""
                            TB_16.Text = ""
                            TB_17.Text = ""
                            TB_5.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            codeProd = ""
                        End If
                    End If
                    ' Resetting indexlistv means the next Leave adds a new row unless another row
                    ' is picked for editing first; calcpaque runs after every change to the list.
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub

                ElseIf nameform = "PEDIDO" And rLbx_2.Columns.Count > 8 And TB_4.Text <> "" And TB_5.Text <> "" And TB_9.Enabled = False Then

                    Dim val_dcto As Double
                    If indexlistv = "" Then ' si es la primera vez que selecciono el products, es decir si lvitems esta vacio

                        Dim lvitems As New ListViewItem(rLbx_2.Items.Count + 1)
                        lvitems.SubItems.Add(codeProd)

                        lvitems.SubItems.Add(TB_16.Text)
                        ' Columns 3 to 9 hold dcto_ccial, fecha_pago as yyyy-MM-dd, val1, val4,
                        ' val5, the discounted value, and that value times val4.
                        lvitems.SubItems.Add(FormatNumber(dcto_ccial, 2))
                        lvitems.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))

                        lvitems.SubItems.Add(FormatNumber(val1, 2))
                        lvitems.SubItems.Add(FormatNumber(val4, 2))
                        lvitems.SubItems.Add(FormatNumber(val5, 2))

                        val_dcto = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)
                        lvitems.SubItems.Add(FormatNumber(val_dcto, 2))
                        lvitems.SubItems.Add(FormatNumber(val_dcto * val4, 2))


                        rLbx_2.Items.Add(lvitems)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_5.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        codeProd = ""
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            ' The edit path writes the same indexes 3 to 9 as the add path, so
                            ' both keep one column layout.
                            rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(dcto_ccial, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(4).Text = Format(fecha_pago, "yyyy-MM-dd")
                            rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(val1, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(6).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(7).Text = FormatNumber(val5, 2)

                            val_dcto = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)
                            rLbx_2.SelectedItems.Item(0).SubItems(8).Text = FormatNumber(val_dcto, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(9).Text = FormatNumber(val_dcto * val4, 2)

                            codeProd = ""
                            TB_16.Text = ""
                            TB_17.Text = ""
                            TB_5.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                        End If
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub

                ElseIf nameform = "FACTURA" And rLbx_2.Columns.Count > 8 Then

                    Dim val_dcto As Double


                    If indexlistv = "" Then ' si es la primera vez que selecciono el products, es decir si lvitems esta vacio

                        Dim lvitems As New ListViewItem(rLbx_2.Items.Count + 1)
                        ' Source subitems 1 to 5 land at the same indexes, val4 goes to 6, source
                        ' 7 and 8 go to 7 and 8, the total goes to 9 and source 10 goes to 10.
                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(1).Text)

                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(2).Text)
                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(3).Text)

                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(4).Text)
                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(5).Text)
                        lvitems.SubItems.Add(FormatNumber(val4, 2))

                        ' val1 and val5 are overwritten from the source row's text before the
                        ' formula runs, so the discount uses that row's values and keeps them for
                        ' later edits; dcto_ccial still comes from shared state.
                        val1 = rLbx_1.SelectedItems.Item(0).SubItems(5).Text
                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(7).Text)
                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(8).Text)
                        val5 = rLbx_1.SelectedItems.Item(0).SubItems(7).Text
                        val_dcto = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)

                        lvitems.SubItems.Add(FormatNumber(val_dcto * val4, 2))

                        lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(10).Text)
                        ' Source subitem 12 is copied only when rLbx_2 has more than eleven
                        ' columns, which gives the row a twelfth subitem.
                        If rLbx_2.Columns.Count > 11 Then
                            lvitems.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(12).Text)
                        End If


                        rLbx_2.Items.Add(lvitems)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            ' Editing rewrites val4, val5, the discounted value and the total, so
                            ' column 8 now holds the computed value and no longer the copied
                            ' source text.
                            rLbx_2.SelectedItems.Item(0).SubItems(6).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(7).Text = FormatNumber(val5, 2)


                            val_dcto = val5 * (1 - dcto_ccial / 100) * (1 - val1 / 100)

                            rLbx_2.SelectedItems.Item(0).SubItems(8).Text = FormatNumber(val_dcto, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(9).Text = FormatNumber(val_dcto * val4, 2)
                        End If

                    End If

                    ' Unlike the other branches, the clearing here happens whether or not a row
                    ' was selected, and focus is not moved back to TB_16.
                    codeProd = ""
                    TB_16.Text = ""
                    TB_17.Text = ""
                    TB_5.Text = ""
                    TB_8.Text = ""
                    TB_9.Text = ""
                    indexlistv = ""
                    calcpaque()
                    Exit Sub

                ElseIf nameform = "FACTURA" And TB_9.Enabled = False Then
                    If indexlistv = "" Then ' si es la primera vez que selecciono el products, es decir si lvitems esta vacio

                        Dim lvitems As New ListViewItem(rLbx_2.Items.Count + 1)
                        lvitems.SubItems.Add(codeProd)

                        lvitems.SubItems.Add(TB_16.Text)
                        ' When tipo_ico is A and TB_8 is disabled, val4 is treated as a percentage
                        ' applied to val5 and is kept in val8 so that a later edit can reapply it.
                        If tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = False Then
                            val8 = val4
                            If val4 < 0 Then 'Si el valor del iva sirve para determinar una perdida
                                ' With a negative val4 the value is divided instead of multiplied.
                                ' For example val5 = 100 and val4 = -10 gives 100 / 0.90 = 111.11,
                                ' while val4 = 19 on the next path gives 119.00.
                                lvitems.SubItems.Add(FormatNumber(val5 / (1 + val4 / 100), 2)) ' se disminuye el valor del costo, 
                                'Como resulta ser negativo, el precioU queda un poco mas abajo del precio con iva, porque se sumará el valor absoluto del iva
                            Else
                                lvitems.SubItems.Add(FormatNumber(val5 * (1 + val4 / 100), 2)) ' se aumenta el valor del costo, el medio de pago cubre esta perdida
                            End If

                        ElseIf tipo_ico = "A" And nameform = "FACTURA" And TB_8.Enabled = True Then
                            lvitems.SubItems.Add(FormatNumber(val4, 2))
                        ElseIf tipo_ico = "A" And nameform = "COMPRA" Then
                            val8 = val4
                            lvitems.SubItems.Add(FormatNumber(val4, 2))
                        Else
                            lvitems.SubItems.Add(FormatNumber(val4, 2))
                        End If

                        lvitems.SubItems.Add(FormatNumber(val5, 2))
                        ' For tipo_ico A the total column repeats val5; otherwise it is val5 times
                        ' val4.
                        If tipo_ico = "A" Then
                            lvitems.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            lvitems.SubItems.Add(FormatNumber(val5 * val4, 2))
                        End If

                        If TB_17.Visible Then
                            lvitems.SubItems.Add(TB_17.Text)
                        ElseIf nameform = "FACTURA" Then
                            ' When TB_17 is hidden, a 0 keeps the column count fixed so that
                            ' numero4_IVA always lands at index 7.
                            lvitems.SubItems.Add(0)
                        End If
                        lvitems.SubItems.Add(numero4_IVA)
                        rLbx_2.Items.Add(lvitems)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()


                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            If tipo_ico = "A" And nameform = "FACTURA" Then
                                ' The edit path reads val8, not val4, because for type A rows TB_8
                                ' held the percentage when the row was added.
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

                            ' Index 6 is rewritten only while TB_17 is visible; otherwise the
                            ' stored value stays as it is.
                            If TB_17.Visible Then
                                rLbx_2.SelectedItems.Item(0).SubItems(6).Text = TB_17.Text
                            End If

                            codeProd = ""
                            TB_16.Text = ""
                            TB_17.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                        End If
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub

                ElseIf nameform = "O_COMPRA" Then

                    If indexlistv = "" Then ' si es la primera vez que selecciono el products, es decir si lvitems esta vacio

                        Dim lvitems As New ListViewItem(rLbx_2.Items.Count + 1)
                        lvitems.SubItems.Add(codeProd)

                        lvitems.SubItems.Add(TB_16.Text)
                        lvitems.SubItems.Add(FormatNumber(val4, 2))
                        ' Last_query(codeProd) runs before precio_funt, supplier_funct and
                        ' invent_funt are read, and the row takes whatever those fields hold after
                        ' the call.
                        Last_query(codeProd)
                        lvitems.SubItems.Add(FormatNumber(precio_funt, 2))
                        lvitems.SubItems.Add(FormatNumber(val4 * precio_funt, 2))
                        lvitems.SubItems.Add(supplier_funct)
                        lvitems.SubItems.Add(FormatNumber(invent_funt, 2))


                        rLbx_2.Items.Add(lvitems)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                        codeProd = ""
                        TB_16.Text = ""
                        TB_8.Text = ""
                    Else
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val4, 2)
                            ' The edit path repeats the same lookup so the price, supplier and
                            ' inventory shown in the row follow the current codeProd.
                            Last_query(codeProd)
                            rLbx_2.SelectedItems.Item(0).SubItems(4).Text = FormatNumber(precio_funt, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(5).Text = FormatNumber(precio_funt * val4, 2)
                            rLbx_2.SelectedItems.Item(0).SubItems(6).Text = supplier_funct
                            rLbx_2.SelectedItems.Item(0).SubItems(7).Text = FormatNumber(invent_funt, 2)

                            codeProd = ""
                            TB_16.Text = ""
                            TB_8.Text = ""
                        End If
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_16.Focus()
                    Exit Sub

                ElseIf nameform = "NUEVO_GASTO" Then
                    TB_9.Focus()
                    Exit Sub

                End If
            Else
                ' A non-numeric entry shows the av_111 message and empties the box, leaving val4
                ' unchanged.
                MessageBox.Show(av_111)
                TB_8.Text = ""
            End If
        End If
    End Sub
#End Region


End Class
