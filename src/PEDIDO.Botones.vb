' Links the form's detail grid and its buttons to the mode held in nameform. Selecting a grid row
' copies that row's cells into text boxes and into shared fields such as val1, val4, val5,
' porc_iva and codeProd. Which cells go where depends on the mode. The row's first-column text is
' also stored in indexlistv. Button4 then calls the save routine for that same mode, so one mode
' string decides both how a row is read and how the form is saved. Option Compare Text makes every
' plain string comparison in this file case-insensitive, so "factura" or "s" match the upper-case
' literals.
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each branch reads fixed SubItems positions, so a row with fewer cells than its branch
    ''' expects raises an out-of-range error. A mode that matches no branch leaves every field and
    ''' box unchanged.
    ''' </summary>
    Private Sub rLbx_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rLbx_2.SelectedIndexChanged
        '--- seleccionar registro grid
        If rLbx_2.SelectedItems.Count > 0 Then
            If nameform = "COBRO" Then
                Lb_12.Text = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                val1 = rLbx_2.SelectedItems.Item(0).SubItems(2).Text
                val2 = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                porc_iva = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                val4 = rLbx_2.SelectedItems.Item(0).SubItems(5).Text
                val5 = rLbx_2.SelectedItems.Item(0).SubItems(6).Text

                TB_5.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text
                TB_6.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                TB_7.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                TB_8.Text = rLbx_2.SelectedItems.Item(0).SubItems(5).Text
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text
                ' Column 7 is read only when the grid has more than seven columns. With a
                ' seven-column layout, val7 and TB_22 keep whatever values they held before.
                If rLbx_2.Columns.Count > 7 Then
                    val7 = rLbx_2.SelectedItems.Item(0).SubItems(7).Text
                    TB_22.Text = rLbx_2.SelectedItems.Item(0).SubItems(7).Text
                End If

                ' indexlistv takes the item's own text (the first column), not a subitem. Every
                ' branch in this handler ends by setting it.
                indexlistv = rLbx_2.SelectedItems.Item(0).Text

            ElseIf nameform = "PAGO" Then
                Lb_12.Text = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_5.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text 'val1
                TB_6.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                ' Unlike COBRO, PAGO stores only porc_iva in a shared field. val1, val2, val4 and
                ' val5 are not touched here, so they keep their earlier values.
                porc_iva = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                TB_7.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                TB_8.Text = rLbx_2.SelectedItems.Item(0).SubItems(5).Text ' val4
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text 'val5
                indexlistv = rLbx_2.SelectedItems.Item(0).Text

            ElseIf nameform = "PAGO2" Then
                ' PAGO2 rows start with the date, the third party's name and id. This pushes the
                ' amounts further right than in PAGO: the IVA percentage sits at column 7 instead
                ' of 4.
                fecha_pago = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_4.Text = rLbx_2.SelectedItems.Item(0).SubItems(1).Text 'fecha
                Lb_15.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text 'nom tercero
                TB_14.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text ' id tercero
                Lb_12.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(5).Text
                TB_6.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text
                porc_iva = rLbx_2.SelectedItems.Item(0).SubItems(7).Text
                val4 = rLbx_2.SelectedItems.Item(0).SubItems(8).Text
                val5 = rLbx_2.SelectedItems.Item(0).SubItems(9).Text
                ' These three boxes are shown with two decimals, so a cell holding 19 appears as
                ' 19.00. A non-numeric cell makes FormatNumber raise a conversion error.
                TB_7.Text = FormatNumber(porc_iva, 2)
                TB_8.Text = FormatNumber(val4, 2)
                TB_9.Text = FormatNumber(val5, 2)
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            ElseIf nameform = "ND" Then
                ' ND reads the value from column 4 and the detail from column 5. That is one
                ' position left of the NC/NDE layout below. Both layouts copy column 7 into CB_39
                ' only while that combo is visible.
                TB_1.Text = rLbx_2.SelectedItems.Item(0).SubItems(1).Text 'Descripcion del concepto
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(2).Text  'codigo del  concepto
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'cedula tercero
                val3 = rLbx_2.SelectedItems.Item(0).SubItems(4).Text ' val
                TB_8.Text = val3
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(5).Text 'detalle item
                If CB_39.Visible = True Then
                    CB_39.Text = rLbx_2.SelectedItems.Item(0).SubItems(7).Text 'unidad de negocios
                End If
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            ElseIf nameform = "NC" Or nameform = "NDE" Then
                TB_1.Text = rLbx_2.SelectedItems.Item(0).SubItems(1).Text 'Descripcion del concepto
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(2).Text  'codigo del  concepto
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'cedula tercero
                ' For NC and NDE, column 4 is skipped: the value comes from column 5 and the
                ' detail from column 6.
                val3 = rLbx_2.SelectedItems.Item(0).SubItems(5).Text ' val
                TB_8.Text = val3
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text 'detalle item
                If CB_39.Visible = True Then
                    CB_39.Text = rLbx_2.SelectedItems.Item(0).SubItems(7).Text 'unidad de negocios
                End If
                indexlistv = rLbx_2.SelectedItems.Item(0).Text

            ElseIf nameform = "COMPRA" Or nameform = "FACTURA" Or nameform = "PEDIDO" Then
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text 'val3
                ' Grids with more than eight columns carry the commercial discount and payment
                ' date at columns 3 and 4, with val1, val4 and val5 at columns 5 to 7. Narrower
                ' grids hold val4 and val5 at columns 3 and 4 and set no discount, date or val1.
                If rLbx_2.Columns.Count > 8 Then
                    dcto_ccial = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'dcto_comercial
                    fecha_pago = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                    TB_4.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text 'fecha_pago
                    val1 = rLbx_2.SelectedItems.Item(0).SubItems(5).Text
                    TB_5.Text = FormatNumber(val1, 2) 'val1 + iva
                    val4 = rLbx_2.SelectedItems.Item(0).SubItems(6).Text
                    TB_8.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text 'val4
                    val5 = rLbx_2.SelectedItems.Item(0).SubItems(7).Text
                    TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(7).Text 'val5
                Else
                    val4 = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'val4
                    TB_8.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                    val5 = rLbx_2.SelectedItems.Item(0).SubItems(4).Text 'val5
                    TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                    ' TB_17 is filled from column 6 only while it is visible, so a hidden box
                    ' keeps its text.
                    If TB_17.Visible Then
                        TB_17.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text
                    End If


                End If
                ' InStr returns 0 when the code 12Z is absent from permisos, and then a FACTURA
                ' selection disables TB_9. For example, permisos "01A12Z" gives 4 and leaves the
                ' box as it was. This handler never sets Enabled back to True.
                If InStr(1, permisos, "12Z", CompareMethod.Text) = 0 And nameform = "FACTURA" Then
                    TB_9.Enabled = False
                End If 'valor sin iva
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            ElseIf nameform = "TRASLADO" Then
                ' TRASLADO shows column 3 in TB_9 but does not copy it into val5.
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text 'val3
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'val5
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            ElseIf nameform = "ASIGNNOV" Then
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text 'val3
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'val4
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            ElseIf nameform = "O_COMPRA" Then
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text 'val3
                ' O_COMPRA puts column 3 into TB_8 and sets no shared value field apart from
                ' codeProd.
                TB_8.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'cant
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            ElseIf nameform = "AJUSTE" Then
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text
                val3 = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                ' AJUSTE shows val3 with two decimals but copies the val5 cell into TB_9
                ' unformatted.
                TB_7.Text = FormatNumber(val3, 2)
                val5 = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text 'val5
                indexlistv = rLbx_2.SelectedItems.Item(0).Text

            ElseIf nameform = "CRUCE_CL" Then
                ' The cross modes turn on the amount box and rLb_5 when a row is picked and take
                ' val1 from column 3. The CL and PV branches are identical here and differ only in
                ' the save routine that Button4 calls.
                TB_5.Enabled = True
                rLb_5.Enabled = True
                val1 = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                TB_5.Text = FormatNumber(val1, 2) 'val1
                indexlistv = rLbx_2.SelectedItems.Item(0).Text

            ElseIf nameform = "CRUCE_PV" Then
                TB_5.Enabled = True
                rLb_5.Enabled = True
                val1 = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                TB_5.Text = FormatNumber(val1, 2) 'val1
                indexlistv = rLbx_2.SelectedItems.Item(0).Text

            ElseIf nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE" Then
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_16.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text 'cedula del tercero
                val5 = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                TB_9.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text 'val del gasto
                TB_10.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text 'detalle del gasto
                indexlistv = rLbx_2.SelectedItems.Item(0).Text

            ElseIf nameform = "PAGOPRESTAMO" Then
                ' The loan name in column 1 becomes codeProd and is also shown in Lb_12. The
                ' capital payment from column 3 goes to both val3 and TB_6.
                codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                Lb_12.Text = codeProd 'nombre prestamo
                TB_5.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text
                val3 = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                TB_6.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text ' abono a capital
                TB_7.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text 'val5  interes
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            End If
        End If

    End Sub


    ''' <summary>
    ''' Button1, Button2 and Button3 call recuperar, limpiar and anular directly, whatever the mode.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        recuperar()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        limpiar()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        anular()

    End Sub

    ''' <summary>
    ''' Saves by the same nameform value the grid handler uses. GESTION, GASTO, ANTICIPO_CL,
    ''' ANTICIPO_PV, PRESTAMO and TRASLADO_C_B have save routines here but no branch in the
    ''' selection handler. A mode matching none of these saves nothing.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If nameform = "FACTURA" Then
            ' When ing_solo_local is "S" (or "s", given Option Compare Text), the invoice goes to
            ' sav_fact_local. Any other value, including an empty one, uses sav_fact_optimizado.
            If ing_solo_local = "S" Then
                sav_fact_local()
            Else
                sav_fact_optimizado()
            End If
        ElseIf nameform = "PEDIDO" Then
            sav_Ped_Optimizado()
        ElseIf nameform = "COBRO" Then
            sav_Cobro()
        ElseIf nameform = "PAGO" Then
            sav_Pago()
        ElseIf nameform = "PAGO2" Then
            sav_Pago2()
        ElseIf nameform = "NC" Then
            sav_NC()
        ElseIf nameform = "ND" Then
            sav_ND()
        ElseIf nameform = "NDE" Then
            sav_NDE()
        ElseIf nameform = "ASIGNNOV" Then
            savAsigNov()
        ElseIf nameform = "GESTION" Then
            savGestion()
        ElseIf nameform = "GASTO" Then
            savGasto()
        ElseIf nameform = "NUEVO_GASTO" Then
            ' NUEVO_GASTO uses sav_Gasto_Optimizado, while the separate GASTO mode above calls
            ' savGasto.
            sav_Gasto_Optimizado()
        ElseIf nameform = "AJUSTE_ANE" Then
            sav_Ajuste_nom_elec_Optimizado()
        ElseIf nameform = "COMPRA" Then
            sav_Compra_Optimizado()
        ElseIf nameform = "O_COMPRA" Then
            sav_O_Compra()
        ElseIf nameform = "TRASLADO" Then
            sav_Trasl()
        ElseIf nameform = "AJUSTE" Then
            sav_Ajuste()
        ElseIf nameform = "CRUCE_CL" Then
            sav_cruce_cl()
        ElseIf nameform = "CRUCE_PV" Then
            sav_cruce_pv()
        ElseIf nameform = "ANTICIPO_CL" Then
            sav_Anticipo_Cl()
        ElseIf nameform = "ANTICIPO_PV" Then
            sav_Anticipo_Pv()
        ElseIf nameform = "PRESTAMO" Then
            sav_Prestamo()
        ElseIf nameform = "PAGOPRESTAMO" Then
            sav_PagoPrestamo()
        ElseIf nameform = "TRASLADO_C_B" Then
            savTrasCajaBanco()
        End If


    End Sub


End Class
