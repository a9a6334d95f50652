' Maps keyboard shortcuts on the multi-purpose document form to its actions. Option Compare Text
' makes every string comparison here case-insensitive, including each nameform check. The KeyDown
' handler reads the form mode held in nameform and calls that mode's save, print, void, help or
' clear routine, so the mode must be set, and Button4, Button3 and Button10 shown or hidden,
' before keys are pressed. Two keys overwrite a date column on every grid row and then recompute
' through calcpaque. camb_conse runs two stored procedures in turn over the shared datConnection,
' Sql and recSet objects to move a sale to a different document-type sequence.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because this handles the form's own KeyDown, keys typed into child controls reach it only
    ''' when the form's KeyPreview is on.
    ''' </summary>
    Private Sub PEDIDO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Alt+A saves the current document. Each branch tests one nameform value, suppresses the
        ' key so no control receives it, calls that mode's save routine and exits, so at most one
        ' save runs per keystroke.
        If e.KeyData = (Keys.Alt Or Keys.A) And Button4.Visible = True Then
            If nameform = "FACTURA" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                ' When ing_solo_local is "S" the local-only save path is used instead of the
                ' optimized one; the same flag picks imp_local over imp when printing an invoice.
                If ing_solo_local = "S" Then
                    sav_fact_local()
                Else
                    sav_fact_optimizado()
                End If
                Exit Sub
            End If
            If nameform = "PEDIDO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Ped_Optimizado()
                Exit Sub
            End If
            If nameform = "COBRO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Cobro()
                Exit Sub
            End If
            If nameform = "ANTICIPO_CL" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Anticipo_Cl()
                Exit Sub
            End If
            If nameform = "PAGO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Pago()
                Exit Sub
            End If
            If nameform = "PAGO2" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Pago2()
                Exit Sub
            End If
            If nameform = "NC" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_NC()
                Exit Sub
            End If
            If nameform = "ND" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_ND()
                Exit Sub
            End If
            If nameform = "NDE" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_NDE()
                Exit Sub
            End If
            If nameform = "ASIGNNOV" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savAsigNov()
                Exit Sub
            End If
            If nameform = "GESTION" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savGestion()
                Exit Sub
            End If
            If nameform = "GASTO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savGasto()
                Exit Sub
            End If
            If nameform = "TRASLADO_C_B" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savTrasCajaBanco()
                Exit Sub
            End If
            If nameform = "COMPRA" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Compra_Optimizado()
                Exit Sub
            End If
            If nameform = "NUEVO_GASTO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Gasto_Optimizado()
                Exit Sub
            End If
            If nameform = "AJUSTE_ANE" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Ajuste_nom_elec_Optimizado()
                Exit Sub
            End If
            If nameform = "O_COMPRA" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_O_Compra()
                Exit Sub
            End If
            If nameform = "TRASLADO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Trasl()
                Exit Sub
            End If
            If nameform = "AJUSTE" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                sav_Ajuste()
                Exit Sub
            End If
            ' The cross-entry and loan branches rely only on the outer Button4 test, and the two
            ' loan branches leave the key unsuppressed.
            If nameform = "CRUCE_CL" Then
                e.SuppressKeyPress = True
                sav_cruce_cl()
                Exit Sub
            End If
            If nameform = "CRUCE_PV" Then
                e.SuppressKeyPress = True
                sav_cruce_pv()
                Exit Sub
            End If
            If nameform = "PRESTAMO" Then
                sav_Prestamo()
                Exit Sub
            End If
            If nameform = "PAGOPRESTAMO" Then
                sav_PagoPrestamo()
                Exit Sub
            End If
        ElseIf e.KeyData = (Keys.Alt Or Keys.X) And Button3.Visible = True Then
            ' Alt+X voids the document, only while Button3 is visible.
            anular()
            Exit Sub
        ElseIf e.KeyData = Keys.F1 Then
            ayuda()
            Exit Sub
        ElseIf e.KeyData = Keys.Escape Then
            ' Escape closes the CHANGE_PRICES form, not this one; Alt+Q closes this form.
            CHANGE_PRICES.Close()
            Exit Sub
        ElseIf e.KeyData = Keys.F3 And usuario = "soporte@pos-vendor.example" And CB_39.Text = "SETP" Then
            TextBox52.Text = ""
            Exit Sub
        ElseIf e.KeyData = Keys.F9 Then
            ' F9 in NUEVO_GASTO mode asks for one end date, seeded from column 9 of the last row.
            ' It writes that date to column 9 of every row as yyyy-MM-dd HH:mm, so with three rows
            ' all three show the typed value, then calcpaque recomputes. An entry that cannot be
            ' used as a date shows aviso6 and nothing changes.
            If nameform = "NUEVO_GASTO" And rrLbx_5.Items.Count > 0 And CB_39.Text <> "" Then
                fecha_fin_nom = CDate(rrLbx_5.Items.Item(rrLbx_5.Items.Count - 1).SubItems(9).Text)
                Try
                    fecha_fin_nom = InputBox(aviso6, "CysaRio", Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"), -1, -1)
                    If IsDate(fecha_fin_nom) = 0 Then
                        MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                        recSet.Close() : datConnection.Close()
                        Exit Sub
                    End If
                    Dim refil As Integer
                    ' refil runs from 1 to Count, so refil - 1 covers indexes 0 to Count - 1.
                    For refil = 1 To rrLbx_5.Items.Count
                        rrLbx_5.Items.Item(refil - 1).SubItems(9).Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
                    Next
                    calcpaque()
                Catch gg As Exception
                    MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                End Try
            End If
            Exit Sub
        ElseIf e.KeyData = Keys.F8 Then
            ' F8 on an invoice of type 03 or 04 edits the last grid line. Column 4 gets the typed
            ' value and column 5 becomes it times column 3, so 1500 with 2 in column 3 gives
            ' 3,000.00. A zero entry stops with av_103, and non-numeric input fails conversion and
            ' shows the same message.
            If nameform = "FACTURA" And rLbx_2.Items.Count > 0 And (T_e = "03" Or T_e = "04") Then
                Dim VRHOCOMPE As Double = CDbl(rLbx_2.Items.Item(rLbx_2.Items.Count - 1).SubItems(4).Text)
                Dim VRHOCOMP As Double = CDbl(rLbx_2.Items.Item(rLbx_2.Items.Count - 1).SubItems(3).Text)
                Try
                    VRHOCOMPE = InputBox(av_302, "CysaRio", VRHOCOMPE, -1, -1)
                    If VRHOCOMPE = 0 Then
                        MsgBox(av_103, MsgBoxStyle.Information, "CysaRio")
                        recSet.Close() : datConnection.Close()
                        Exit Sub
                    End If
                    rLbx_2.Items.Item(rLbx_2.Items.Count - 1).SubItems(4).Text = FormatNumber(CDbl(VRHOCOMPE), 2)
                    rLbx_2.Items.Item(rLbx_2.Items.Count - 1).SubItems(5).Text = FormatNumber(CDbl(VRHOCOMPE * VRHOCOMP), 2)
                    calcpaque()
                Catch gh As Exception
                    MsgBox(av_103, MsgBoxStyle.Information, "CysaRio")
                End Try
            ElseIf nameform = "NUEVO_GASTO" And rrLbx_5.Items.Count > 0 And CB_39.Text <> "" Then
                fecha_ini_nom = CDate(rrLbx_5.Items.Item(rrLbx_5.Items.Count - 1).SubItems(8).Text)
                Try
                    fecha_ini_nom = InputBox(aviso6, "CysaRio", Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"), -1, -1)
                    If IsDate(fecha_ini_nom) = 0 Then
                        MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                        recSet.Close() : datConnection.Close()
                        Exit Sub
                    End If
                    Dim refil As Integer
                    For refil = 1 To rrLbx_5.Items.Count
                        rrLbx_5.Items.Item(refil - 1).SubItems(8).Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
                    Next
                    calcpaque()
                Catch gg As Exception
                    MsgBox(aviso6, MsgBoxStyle.Information, "CysaRio")
                End Try
            End If
        ElseIf e.KeyData = (Keys.Alt Or Keys.T) And InStr(1, permisos, "11S", CompareMethod.Text) > 0 And CDbl(consec_id) > 0 Then
            camb_conse()

        ElseIf e.KeyData = (Keys.Alt Or Keys.MButton Or Keys.Space Or Keys.ShiftKey) Then
            cash_move()

        ElseIf e.KeyData = (Keys.Alt Or Keys.I) And Button10.Visible = True Then
            ' The print routines and DIALOGO1 take the typed document number as a whole number.
            If TextBox52.Text <> "" And Not IsNumeric(TextBox52.Text) Then MsgBox(aviso17, MsgBoxStyle.Critical, "CysaRio") : Exit Sub
            ' For one company code, printing a purchase opens BARCODE instead of a document print.
            If nameform = "COMPRA" And TextBox52.Text <> "" And codempresa = "CR024" Then
                BARCODE.Show() : Exit Sub
            End If
            If nameform = "FACTURA" And TextBox52.Text <> "" Then
                mensajefin = ""
                ' An invoice prints directly when CB_31 is zero and nit_puertocom does not start
                ' with COM. A zero CB_31 with a COM prefix goes to imp_et2, and any nonzero CB_31
                ' goes through DIALOGO1 with type 1. CDbl throws if CB_31 is empty or not numeric.
                If CDbl(CB_31.Text) = 0 And Mid(nit_puertocom, 1, 3) <> "COM" Then
                    If ing_solo_local = "S" Then
                        imp_local() : Exit Sub
                    Else
                        imp() : Exit Sub
                    End If
                Else
                    If CDbl(CB_31.Text) = 0 And nameform = "FACTURA" Then
                        imp_et2()
                        Exit Sub
                    Else
                        mensajefin = ""
                        ' DIALOGO1 receives the document type code, the hab_Pos_m_fe flag and the
                        ' number, then is shown modeless, so this handler returns without waiting
                        ' for it.
                        DIALOGO1.tip_doc = "1" : DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe : DIALOGO1.doc_a_imp = CInt(TextBox52.Text) : DIALOGO1.Show()
                        Exit Sub
                    End If
                End If
            ElseIf nameform = "NC" And TextBox52.Text <> "" And rLbx_2.Items.Count > 0 Then
                ' A credit note copies the first row's column 7 into CB_39 before handing off with
                ' type 3; NDE does the same with type 2.
                CB_39.Text = rLbx_2.Items.Item(0).SubItems(7).Text
                mensajefin = ""
                DIALOGO1.tip_doc = "3" : DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe : DIALOGO1.doc_a_imp = CInt(TextBox52.Text) : DIALOGO1.Show()
                Exit Sub
            ElseIf nameform = "NDE" And TextBox52.Text <> "" And rLbx_2.Items.Count > 0 Then
                CB_39.Text = rLbx_2.Items.Item(0).SubItems(7).Text
                mensajefin = ""
                DIALOGO1.tip_doc = "2" : DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe : DIALOGO1.doc_a_imp = CInt(TextBox52.Text) : DIALOGO1.Show()
                Exit Sub
            ElseIf (nameform = "COBRO" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Or nameform = "ND" Or nameform = "PAGO2" Or nameform = "COMPRA" Or nameform = "O_COMPRA" Or nameform = "ANTICIPO_CL") And TextBox52.Text <> "" Then
                imp() : Exit Sub
            End If
        ElseIf e.KeyData = (Keys.Alt Or Keys.L) Then
            ' Alt+L clears the form through limpiar.
            e.SuppressKeyPress = True
            limpiar()
        ElseIf e.KeyData = (Keys.Alt Or Keys.Q) Then
            Me.Close()
        ElseIf e.KeyData = (Keys.Alt Or Keys.M) And codempresa = "CR057" Then
            ' For one company code, Alt+M makes the PDF first and then sends the mail.
            Print_Pdf() : enviar_Mail()
        End If
    End Sub
    Private Sub camb_conse()
        ' Any runtime error jumps to hayerror, which clears the parameters, closes the reader and
        ' connection if still open, restores the cursor and title, and shows Err.Description.
        On Error GoTo hayerror
        Dim dr As Integer
        Dim valor, valor2, origen, destino, f_con1, consec1 As String
        origen = "" : destino = ""
        valor = ""
        valor2 = "" : f_con1 = ""
        ' The title is saved and replaced with a busy text while the query runs; the normal path
        ' and the error path both restore it.
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        ' spProcedimiento114 takes the company code and the sale id and returns three columns,
        ' read into dr, origen and consec1. With no rows they keep their initial values.
        Sql.CommandText = "Exec spProcedimiento114 @camp1, @camp3"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = consec_id
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader
        ' Parameters are cleared right after executing because Sql is shared; re-adding the same
        ' names on the next call would otherwise clash.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            dr = recSet(0) : origen = recSet(1) : consec1 = recSet(2)
        End If
        recSet.Close() : datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' The change stops with a message unless dr matches consec1 and the sale's current type
        ' origen differs from the target type in CB_39.
        If dr <> consec1 Then MsgBox(av_225, MsgBoxStyle.Critical) : Exit Sub
        If origen = CB_39.Text Then
            MsgBox(av_226, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The default button is No, so pressing Enter cancels the change.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = "Desea cambiar el consecutivo " & TextBox52.Text & " de " & origen & " Por el " & destino & " de tipo " & CB_39.Text
        Título = "Cambiar T_C"
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta <> vbYes Then Exit Sub

        '///actualiza el nuevo consecutivo en la tabla ventas
        conexionppal()
        ' spProcedimiento113 moves the sale to the target type for this company, and its first
        ' returned column is the new number shown to the user.
        Sql.CommandText = "Exec spProcedimiento113 @camp1, @camp2, @camp3"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = consec_id
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            destino = recSet(0)
        End If
        recSet.Close() : datConnection.Close()
        MsgBox("El nuevo consecutivo de esta venta es el " & destino, MsgBoxStyle.Information)
        Exit Sub
hayerror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub
End Class
