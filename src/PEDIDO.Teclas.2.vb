' Maps keyboard shortcuts on the PEDIDO form to actions, choosing the action by the pressed key
' and the global nameform string that says which document the form is editing. Save and print
' shortcuts dispatch to per-document routines. F8 and F9 overwrite a price or date in the grid and
' then recalculate totals through calcpaque. camb_conse reassigns a sale's consecutive number
' through two stored procedures. It shares the form-level Sql command, recSet reader and
' datConnection with the rest of the class, so each query must close them before the next one
' opens. Option Compare Text makes every string "=" here case-insensitive, so "factura" matches
' "FACTURA".
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e.KeyData holds the key code plus its modifier flags, so comparing it as an integer with a
    ''' sum such as Keys.Alt + Keys.A matches only that exact combination; Alt+Shift+A falls through
    ''' every branch.
    ''' </summary>
    Private Sub PEDIDO_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Save is allowed only while Button4 is visible. Most inner branches test it again, but
        ' CRUCE_CL, CRUCE_PV, PRESTAMO and PAGOPRESTAMO rely on this outer test alone.
        If CInt(e.KeyData) = Keys.Alt + Keys.A And Button4.Visible = True Then
            If nameform = "FACTURA" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                ' An ing_solo_local flag of "S" sends the invoice to the local save routine. Any
                ' other value uses the optimized one.
                If ing_solo_local = "S" Then
                    sav_fact_local()
                Else
                    sav_fact_optimizado()
                End If
            ElseIf nameform = "PEDIDO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Ped_Optimizado()
            ElseIf nameform = "COBRO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Cobro()
            ElseIf nameform = "ANTICIPO_CL" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Anticipo_Cl()
            ElseIf nameform = "PAGO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Pago()
            ElseIf nameform = "PAGO2" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Pago2()
            ElseIf nameform = "NC" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_NC()
            ElseIf nameform = "ND" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_ND()
            ElseIf nameform = "NDE" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_NDE()
            ElseIf nameform = "ASIGNNOV" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savAsigNov()
            ElseIf nameform = "GESTION" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savGestion()
            ElseIf nameform = "GASTO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savGasto()
            ElseIf nameform = "TRASLADO_C_B" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savTrasCajaBanco()
            ElseIf nameform = "COMPRA" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Compra_Optimizado()
            ElseIf nameform = "NUEVO_GASTO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Gasto_Optimizado()
            ElseIf nameform = "AJUSTE_ANE" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Ajuste_nom_elec_Optimizado()
            ElseIf nameform = "O_COMPRA" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_O_Compra()
            ElseIf nameform = "TRASLADO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Trasl()
            ElseIf nameform = "AJUSTE" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Ajuste()
            ElseIf nameform = "CRUCE_CL" Then
                e.SuppressKeyPress = True
                sav_cruce_cl()
            ElseIf nameform = "CRUCE_PV" Then
                e.SuppressKeyPress = True
                sav_cruce_pv()
            ElseIf nameform = "PRESTAMO" Then
                ' Unlike the other save branches, PRESTAMO and PAGOPRESTAMO leave SuppressKeyPress
                ' unset, so the keystroke still reaches the focused control.
                sav_Prestamo()
            ElseIf nameform = "PAGOPRESTAMO" Then
                sav_PagoPrestamo()
            End If
        ElseIf CInt(e.KeyData) = Keys.Alt + Keys.X And Me.Button3.Visible Then
            ' Voiding is offered only while Button3 is visible.
            anular()
        ElseIf CInt(e.KeyData) = Keys.F1 Then
            ayuda()
        ElseIf CInt(e.KeyData) = Keys.Escape Then
            CHANGE_PRICES.Close()
        ElseIf CInt(e.KeyData) = Keys.F3 And usuario = "soporte@posvendor.example" And CB_39.Text = "SETP" Then
            TextBox52.Text = ""
        ElseIf CInt(e.KeyData) = Keys.F9 Then
            ' F9 on NUEVO_GASTO needs at least one grid row and a chosen type. The prompt is
            ' seeded with column 9 of the last row, and the answer replaces column 9 in every row.
            If nameform = "NUEVO_GASTO" And rrLbx_5.Items.Count > 0 And CB_39.Text <> "" Then
                fecha_fin_nom = CDate(rrLbx_5.Items(rrLbx_5.Items.Count - 1).SubItems(9).Text)
                Try
                    ' A Cancel (empty string) or unparsable entry makes CDate throw, so the Catch
                    ' below shows aviso6 and the grid is left unchanged.
                    fecha_fin_nom = CDate(InputBox(aviso6, "CysaRio", Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")))
                    If Not IsDate(fecha_fin_nom) Then
                        MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                        recSet.Close()
                        datConnection.Close()
                        Exit Sub
                    Else
                        ' i runs from 1 to Count and indexes with i - 1, so every row from 0 to
                        ' Count - 1 gets the same formatted date.
                        For i = 1 To rrLbx_5.Items.Count
                            rrLbx_5.Items(i - 1).SubItems(9).Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
                        Next
                        calcpaque()
                    End If
                Catch ex As Exception
                    MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                End Try
            End If
        ElseIf CInt(e.KeyData) = Keys.F8 Then
            ' F8 on an invoice of type "03" or "04" edits only the last grid row. Column 3 is the
            ' price and column 4 the factor applied to it.
            If nameform = "FACTURA" And rLbx_2.Items.Count > 0 And (T_e = "03" Or T_e = "04") Then
                Dim precio_det, grav_det As Double
                precio_det = CDbl(rLbx_2.Items(rLbx_2.Items.Count - 1).SubItems(3).Text)
                grav_det = CDbl(rLbx_2.Items(rLbx_2.Items.Count - 1).SubItems(4).Text)
                Try
                    precio_det = CDbl(InputBox(av_302, "CysaRio", CStr(precio_det)))
                    ' A zero price is rejected. A non-numeric entry or Cancel makes CDbl throw and
                    ' ends in the Catch, which shows the same av_103 notice.
                    If precio_det = 0 Then
                        MsgBox(av_103, MsgBoxStyle.Information, "CysaRio")
                        recSet.Close()
                        datConnection.Close()
                        Exit Sub
                    Else
                        rLbx_2.Items(rLbx_2.Items.Count - 1).SubItems(3).Text = FormatNumber(precio_det, 2, TriState.UseDefault)
                        ' Column 5 is rebuilt as price times column 4. For example, price 1000
                        ' with a factor of 2 gives 2000, shown with two decimals in the current
                        ' number format.
                        rLbx_2.Items(rLbx_2.Items.Count - 1).SubItems(5).Text = FormatNumber(precio_det * grav_det, 2, TriState.UseDefault)
                        calcpaque()
                    End If
                Catch ex As Exception
                    MsgBox(av_103, MsgBoxStyle.Information, "CysaRio")
                End Try
            ElseIf nameform = "NUEVO_GASTO" And rrLbx_5.Items.Count > 0 And CB_39.Text <> "" Then
                fecha_ini_nom = CDate(rrLbx_5.Items(rrLbx_5.Items.Count - 1).SubItems(8).Text)
                Try
                    fecha_ini_nom = CDate(InputBox(aviso6, "CysaRio", Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")))
                    If Not IsDate(fecha_ini_nom) Then
                        MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                        recSet.Close()
                        datConnection.Close()
                        Exit Sub
                    Else
                        For i = 1 To rrLbx_5.Items.Count
                            rrLbx_5.Items(i - 1).SubItems(8).Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
                        Next
                        calcpaque()
                    End If
                Catch ex As Exception
                    MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                End Try
            End If
        ElseIf CInt(e.KeyData) = Keys.Alt + Keys.T And InStr(1, permisos, "11S", vbTextCompare) > 0 And consec_id > 0 Then
            camb_conse()
        ElseIf CInt(e.KeyData) = Keys.Alt + Keys.Space + Keys.ShiftKey + Keys.MButton Then
            cash_move()
        ElseIf CInt(e.KeyData) = Keys.Alt + Keys.I And Me.Button10.Visible = True Then
            ' The print routines and DIALOGO1 take the typed document number as a whole number.
            If TextBox52.Text <> "" And Not IsNumeric(TextBox52.Text) Then MsgBox(aviso17, MsgBoxStyle.Critical, "CysaRio") : Exit Sub
            ' For company CR024 a purchase opens BARCODE instead of the normal purchase print.
            If nameform = "COMPRA" And TextBox52.Text <> "" And codempresa = "CR024" Then
                BARCODE.Show()
            ElseIf nameform = "FACTURA" And TextBox52.Text <> "" Then
                mensajefin = ""
                ' With CB_31 at zero, an invoice prints directly unless nit_puertocom starts with
                ' "COM", which leads to imp_et2 instead. Any non-zero CB_31 goes through DIALOGO1
                ' with document type "1".
                If CDbl(CB_31.Text) = 0 And Mid(nit_puertocom, 1, 3) <> "COM" Then
                    If ing_solo_local = "S" Then
                        imp_local()
                    Else
                        imp()
                    End If
                ElseIf CDbl(CB_31.Text) = 0 And nameform = "FACTURA" Then
                    imp_et2()
                Else
                    mensajefin = ""
                    DIALOGO1.tip_doc = "1"
                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                    DIALOGO1.doc_a_imp = CInt(TextBox52.Text)
                    DIALOGO1.Show()
                End If
            ElseIf nameform = "NC" And TextBox52.Text <> "" And rLbx_2.Items.Count > 0 Then
                ' Column 7 of the first row is copied into CB_39 before DIALOGO1 opens. NC uses
                ' document type "3" and NDE uses "2".
                CB_39.Text = rLbx_2.Items(0).SubItems(7).Text
                mensajefin = ""
                DIALOGO1.tip_doc = "3"
                DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                DIALOGO1.doc_a_imp = CInt(TextBox52.Text)
                DIALOGO1.Show()
            ElseIf nameform = "NDE" And TextBox52.Text <> "" And rLbx_2.Items.Count > 0 Then
                CB_39.Text = rLbx_2.Items(0).SubItems(7).Text
                mensajefin = ""
                DIALOGO1.tip_doc = "2"
                DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                DIALOGO1.doc_a_imp = CInt(TextBox52.Text)
                DIALOGO1.Show()
            ElseIf (nameform = "COBRO" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Or nameform = "ND" Or nameform = "PAGO2" Or nameform = "COMPRA" Or nameform = "O_COMPRA" Or nameform = "ANTICIPO_CL") And TextBox52.Text <> "" Then
                imp()
            End If
        ElseIf CInt(e.KeyData) = Keys.Alt + Keys.L Then
            e.SuppressKeyPress = True
            limpiar()
        ElseIf CInt(e.KeyData) = Keys.Alt + Keys.Q Then
            Me.Close()
        ElseIf CInt(e.KeyData) = Keys.Alt + Keys.M And codempresa = "CR057" Then
            ' For company CR057 the PDF is produced before the mail is sent.
            Print_Pdf()
            enviar_Mail()
        End If
    End Sub

    ''' <summary>
    ''' Checks, through spProcedimiento114, that the document's consecutive state is consistent,
    ''' asks for confirmation, then calls spProcedimiento113 to give the document a new consecutive
    ''' number of the type selected in CB_39.
    ''' </summary>
    Private Sub camb_conse()
        On Error GoTo Error_Handler
        Dim fact_act, CONSE As Integer
        Dim ntcall, ntcall2 As String
        ntcall = ""
        ntcall2 = ""
        ' The caption is saved so both the normal path and Error_Handler can restore it after
        ' showing the busy text.
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        Sql.CommandText = "Exec spProcedimiento114 @camp1, @camp3"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa)
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (consec_id)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after executing because Sql is shared. Leaving them would
        ' make the next Add of "@camp1" a duplicate name.
        Sql.Parameters.Clear()
        ' The first row holds fact_act, the current type (ntcall) and CONSE in columns 0 to 2.
        ' With no row, both numbers stay 0 and ntcall stays empty.
        If recSet.HasRows Then
            recSet.Read()
            fact_act = recSet.Item(0)
            ntcall = recSet.Item(1)
            CONSE = recSet.Item(2)
        End If
        recSet.Close()
        datConnection.Close()

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' Differing values in columns 0 and 2 block the change (av_225). Choosing the type the
        ' document already has is refused with av_226.
        If fact_act <> CONSE Then
            MsgBox(av_225, MsgBoxStyle.Critical)
        ElseIf ntcall = CB_39.Text Then
            MsgBox(av_226, MsgBoxStyle.Critical)
        Else
            Estilo = vbYesNo
            Mensaje = "Desea cambiar el consecutivo " + TextBox52.Text + " de " + ntcall + " Por el " + ntcall2 + " de tipo " + CB_39.Text
            Título = "Cambiar T_C"
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then 'código a seguir si la contestación era sí
                conexionppal()
                ' Company, target type and consec_id are sent, and the first column of the
                ' returned row is shown as the new consecutive.
                Sql.CommandText = "Exec spProcedimiento113 @camp1, @camp2, @camp3"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = (CB_39.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (consec_id)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    ntcall2 = recSet.Item(0)
                End If
                recSet.Close()
                datConnection.Close()
                MsgBox("El nuevo consecutivo de esta venta es el " + ntcall2, MsgBoxStyle.Information)
            End If
        End If
        Exit Sub
' Any runtime error lands here. The shared command, reader and connection are reset so later
' queries from this form can reuse them, then the cursor and caption are restored.
Error_Handler:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " + Err.Description)
    End Sub
End Class
