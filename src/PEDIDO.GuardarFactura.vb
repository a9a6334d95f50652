' Saves a sales invoice from this form: it checks the form fields, can ask the server for
' electronic-invoicing checks first, and after a Yes answer either inserts a new invoice or
' updates an existing one and rewrites its detail rows. For a new invoice, every list row is
' packed into one delimited string and sent with the header values to a single stored procedure,
' which returns the new document id. That insert is followed by the electronic step and by
' printing. One Sql command, recSet reader and datConnection are shared by every step, so each
' command clears its parameters right after executing. Any runtime error goes to the errores
' handler, which sets error_al_grabar so that the next save call takes a recovery branch instead
' of inserting. Option Compare Text makes every string "=" and "<>" in this file ignore case, so a
' flag of "s" matches "S".
Option Compare Text

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Globalization
Imports System.Data.Common
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.Json
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports textboxAutoExplicativoVB

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checks run in a fixed order, and the first one that fails shows its message and leaves
    ''' before anything is written. A single Yes confirmation separates validation from the writes.
    ''' Shared fields read here (pagtotal, saldo_anticipo, duplicado, deuda_pend and others) must
    ''' already be filled by the form's other code.
    ''' </summary>
    Private Sub sav_fact_optimizado()
        Dim buscoer As String
        Dim buscoval As String
        Dim buscoerror As String

        calcpaque()

        ' "N" means "no message" for all three flags. They keep it when electronic invoicing is
        ' off or the procedure returns no row, so the comparisons with "N" further down let the
        ' save go on.
        buscoer = "N"
        buscoval = "N"
        buscoerror = "N"

        ' From here on any runtime error jumps to errores, including a bad date conversion, a
        ' database error or a short av_40 in the Mid call used for the insert and the update.
        On Error GoTo errores
        ' The caption is saved because it is replaced by status text during each server step and
        ' restored from titulo afterwards.
        titulo = Me.Text

        If hab_Pos_m_fe = "S" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la facturación electrónica......"
            '............control sqlserver.....
            conexionppal()

            ' fecha_pago comes from the label text and is formatted as a date below, so Lb_3 must
            ' hold text that converts to a date.
            fecha_pago = Lb_3.Text


            ' The procedure's first row holds three text columns. Column 0 is a blocking message,
            ' shown only at the end of the form checks. Columns 1 and 2 are shown at once but do
            ' not stop the save.
            Sql.CommandText = "EXEC [spProcedimiento131_N] @camp1, @camp2, @camp3, @camp4"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyyMMdd")
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared right after each execute because the same command object is
            ' reused with the same @campN names. Leftovers would make the next Add fail or bind
            ' stale values.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                buscoer = recSet(0)
                buscoval = recSet(1)
                buscoerror = recSet(2)
            End If
            recSet.Close()
            datConnection.Close()

            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If


        If buscoval <> "N" Then
            MessageBox.Show(buscoval)
        End If

        If buscoerror <> "N" Then
            MessageBox.Show(buscoerror)
        End If

        ' Only advisory. Example: pagtotal 100, val_tot_anticipo 20, saldo_anticipo 30, so 30 <=
        ' 80 and the first message shows 30.00. With saldo_anticipo 0 the second message shows 100
        ' - 20 - 0 = 80.00. With saldo_anticipo 90 nothing is shown here, and the check further
        ' down blocks the save.
        If TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo And saldo_anticipo > 0 Then
            Call MessageBox.Show(av_251 & FormatNumber(saldo_anticipo, 2).ToString(), "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo Then
                Call MessageBox.Show(av_252 & FormatNumber(pagtotal - val_tot_anticipo - saldo_anticipo, 2).ToString(), "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If


        ' verduplicado runs only for this T_e value. Its results reach this method through
        ' duplicado and ImeiDup, checked further down.
        If T_e = "03" Then
            verduplicado()
        End If

        ' Val of the text decides the branch. A positive number runs vercartera, and only for a
        ' new invoice (TextBox52 empty). Zero or non-numeric text instead requires CB_30 when it
        ' is visible.
        If Val(CB_31.Text) > 0 Then
            If TextBox52.Text = "" Then
                vercartera()
            Else

            End If
        ElseIf CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        ' An invoice needs at least one row in rLbx_2.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If CB_50.Visible = True And saldo_anticipo > 0 And CB_50.Text = "" Then
            Call MessageBox.Show(av_249, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CB_50.Focus()
            Exit Sub
        End If

        If TB_49.Visible = True And saldo_anticipo > pagtotal - val_tot_anticipo Then
            Call MessageBox.Show(av_250 & FormatNumber(pagtotal - val_tot_anticipo, 2).ToString(), "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TB_49.Focus()
            Exit Sub
        End If

        ' A total of 0 or 1 is rejected.
        If pagtotal = 0 Or pagtotal = 1 Then
            MsgBox(av_206, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" And ImeiDup <> "" Then
            MsgBox(av_106 & "  |  Imei: " & ImeiDup & " |", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Required-field checks follow one pattern: a visible, empty control stops the save with
        ' aviso9, its caption label and aviso10. Hidden controls are never required.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If
        If TB_6.Text = "" And TB_6.Visible = True Then
            MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_6.Focus()
            Exit Sub
        End If
        If TB_7.Text = "" And TB_7.Visible = True Then
            MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_7.Focus()
            Exit Sub
        End If
        If TB_36.Text = "" And TB_36.Visible = True Then
            MsgBox(aviso9 & " " & rLb_36.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_36.Focus()
            Exit Sub
        End If
        If TB_37.Text = "" And TB_37.Visible = True Then
            MsgBox(aviso9 & " " & rLb_37.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_37.Focus()
            Exit Sub
        End If
        ' This check is inverted: it fails when TB_52 has text but vend_pedido is still empty.
        If TB_52.Text <> "" And vend_pedido = "" And TB_52.Visible = True Then
            MsgBox(aviso9 & " " & rLb_52.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_52.Focus()
            Exit Sub
        End If

        ' CB_53, TB_54 and TB_55 are required only when tip_tributo_exportador is "5", "6", "7" or
        ' "8". For any other value they may stay empty.
        If CB_53.Text = "" And CB_53.Visible = True And (tip_tributo_exportador = "5" Or tip_tributo_exportador = "6" Or tip_tributo_exportador = "7" Or tip_tributo_exportador = "8") Then
            MsgBox(av_324, MsgBoxStyle.Critical)
            CB_53.Focus()
            Exit Sub
        End If

        If TB_54.Text = "" And TB_54.Visible = True And (tip_tributo_exportador = "5" Or tip_tributo_exportador = "6" Or tip_tributo_exportador = "7" Or tip_tributo_exportador = "8") Then
            MsgBox(av_325, MsgBoxStyle.Critical)
            TB_54.Focus()
            Exit Sub

        End If
        If TB_55.Text = "" And TB_55.Visible = True And (tip_tributo_exportador = "5" Or tip_tributo_exportador = "6" Or tip_tributo_exportador = "7" Or tip_tributo_exportador = "8") Then
            MsgBox(av_326, MsgBoxStyle.Critical)
            TB_55.Focus()
            Exit Sub
        End If
        ' When editing an existing document, CB_39 is put back to tip_cons_llamado and the save
        ' stops. The user has to press save again with the restored value.
        If CB_39.Text <> tip_cons_llamado And TextBox52.Text <> "" Then
            MsgBox(av_237, MsgBoxStyle.Critical)
            CB_39.Text = tip_cons_llamado
            Exit Sub
        End If

        ' A positive value_bank2 needs a second account in CB_59, and that account may not be the
        ' same as CB_30.
        If value_bank2 > 0 And CB_59.Text = "" Then
            MsgBox(av_454, MsgBoxStyle.Critical)
            CB_59.Focus()
            Exit Sub
        End If

        If CB_30.Text = CB_59.Text And value_bank2 > 0 Then
            MsgBox(av_455, MsgBoxStyle.Critical)
            CB_59.Focus()
            Exit Sub
        End If

        If CB_39.Text = "" Then
            MsgBox(av_237, MsgBoxStyle.Critical)
            CB_39.Focus()
            Exit Sub
        End If


        ' Credit limit check, only for a positive CB_31 on a new invoice, and cupo_asig 0 turns it
        ' off. Example: cupo_asig 1000, deuda_pend 800, valtotal 300 gives 1100 > 1000, so the
        ' save is blocked.
        If cupo_asig > 0 And deuda_pend + valtotal > cupo_asig And Val(CB_31.Text) > 0 And TextBox52.Text = "" Then
            MsgBox(av_85 & " " & av_86 & FormatNumber(deuda_pend, 0) & " " & av_87 & FormatNumber(cupo_asig, 0), MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The blocking message from the server pre-check is applied only after every form check
        ' has passed.
        If buscoer <> "N" Then
            MsgBox(buscoer, MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' validacionSQL returning True rejects the text. The four fields are checked in turn, and
        ' focus goes to the first one rejected.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, av_154) = True Then
            CB_31.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_39.Text, av_154) = True Then
            CB_39.Focus()
            Exit Sub
        End If
        ' vr_ctlinv is the first two characters of usuario, or vend_pedido when TB_52 has text. It
        ' is sent as @camp6 on insert and as @camp17 on update.
        Dim vr_ctlinv As String
        vr_ctlinv = ""
        If TB_52.Text = "" Then
            vr_ctlinv = Mid(usuario, 1, 2)
        Else
            vr_ctlinv = vend_pedido
        End If

        ' malo_m "S" marks the final message as an error, and empty marks it as information.
        malo_m = ""

        'comprobacion si ya esta facturado
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"
        '............control sqlserver.....
        conexionppal()
        ' A typed document number is looked up for this company and CB_39. IsNull lets a NULL
        ' TIP_CONS match an empty CB_39. If nothing is found, modific stays "NO" and a new invoice
        ' is inserted, even though a number was typed.
        If TextBox52.Text <> "" Then

            Sql.CommandText = "Select DOCUMENT from [cr_table7] Where DOC_COMP = @camp1 AND COMPANY = @camp3 AND IsNull([TIP_CONS],'') = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                modific = "SI"
                MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
            Else
                modific = "NO"
            End If
            recSet.Close()
        Else
            modific = "NO"
        End If


        ' The connection is left open here, because the consecutive query below uses it.
        Me.Cursor = Cursors.Default
        Me.Text = titulo


        ' Any answer other than Yes skips all writes.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        ' vbDefaultButton2 makes No the default button, so pressing Enter does not start the
        ' writes.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' spProcedimiento112 returns the last consecutive for the company and CB_39. The
            ' returned value -100 sends the code into the shutdown branch below instead of saving.
            Sql.CommandText = "Exec spProcedimiento112 @camp4, @camp5"
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            ' In the shutdown branch, this form, REPORTES and CLIENTE close, and then every other
            ' open form except index 0 and those named "AB" or "inicio". ClearMemory runs last.
            If recSet(0) = -100 Then
                MsgBox(av_76, MsgBoxStyle.Critical)
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
                System.Diagnostics.Process.Start("http://www.vendorsite.example")
                Close()
                Call REPORTES.Close()
                Call CLIENTE.Close()
                Me.Text = ".......DISCONNECTED FROM SERVER..."
                recSet = Nothing
                Me.Cursor = Cursors.WaitCursor
                Dim i As Integer
                Dim forma As Form
                ' The loop counts down because closing a form removes it from OpenForms, and
                ' counting up would skip forms. It stops at 1, so index 0 stays open.
                For i = Application.OpenForms.Count - 1 To 1 Step -1
                    forma = Application.OpenForms.Item(i)
                    If forma.Name <> "AB" Then
                        If forma.Name <> "inicio" Then
                            Me.Text = ".......CLOSING SOFTWARE......" & forma.Text
                            forma.Close()
                        End If
                    End If
                Next
                Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"
                ClearMemory()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' The next number is the returned value plus one. For example 41 gives 42, which
            ' appears in the aviso20 success message and is passed to printing.
            consec = recSet(0) + 1
            Sql.Parameters.Clear()
            recSet.Close()


            Dim pto As Integer
            Dim NumReg As Integer
            Dim ev As Date

            If modific = "NO" Then

                ' error_al_grabar "S" is left by the errores handler of an earlier call. This call
                ' then only runs spProcedimiento183 with the total and the line count, shows its
                ' message and resets the flag, and limpiar clears the form only when the result is
                ' "3". Nothing is inserted, so the user must save again.
                If error_al_grabar = "S" Then

                    ' Numbers inlined in the SQL text use invariant culture, so the decimal
                    ' separator is always a point whatever the machine's locale.
                    Sql.CommandText = "exec [spProcedimiento183] @camp1, @camp2, " & valtotal.ToString(CultureInfo.InvariantCulture) & "," & rLbx_2.Items.Count.ToString & ", @camp3, @camp4, '2'"

                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()
                    Dim resp_grabar As String
                    resp_grabar = recSet(0)
                    mensajefin = recSet(1)

                    recSet.Close()
                    datConnection.Close()
                    error_al_grabar = "N"
                    Me.Cursor = Cursors.Default
                    Me.Text = titulo
                    Call MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If resp_grabar = "3" Then

                        limpiar()
                    End If
                    Exit Sub
                End If


                fecha_pago = Lb_3.Text

                Me.Text = ".......INSERTING DATA invoice......"
                NumReg = rLbx_2.Items.Count
                ' Column layout depends on the list. With more than 8 columns, subitems 3, 5, 7,
                ' 6, 8, 4 and 10 are read. With fewer, subitems 3, 4 and 6 are read, val3 is 0,
                ' and the date is fixed.
                For pto = 1 To NumReg
                    c1 = rLbx_2.Items.Item(pto - 1).SubItems(1).Text

                    If rLbx_2.Columns.Count > 8 Then
                        val1 = rLbx_2.Items.Item(pto - 1).SubItems(3).Text
                        val2 = rLbx_2.Items.Item(pto - 1).SubItems(5).Text
                        val3 = rLbx_2.Items.Item(pto - 1).SubItems(7).Text
                        val4 = rLbx_2.Items.Item(pto - 1).SubItems(6).Text
                        val5 = rLbx_2.Items.Item(pto - 1).SubItems(8).Text
                        ev = rLbx_2.Items.Item(pto - 1).SubItems(4).Text
                        val6 = rLbx_2.Items.Item(pto - 1).SubItems(10).Text
                        ' The second character of ParametrosAndroid being "1" turns on reading
                        ' val7 from its own column. Otherwise val7 is 0.
                        If Mid(ParametrosAndroid, 2, 1) = "1" Then
                            val7 = rLbx_2.Items.Item(pto - 1).SubItems(11).Text
                        Else
                            val7 = 0
                        End If
                    Else

                        val3 = 0
                        val4 = rLbx_2.Items.Item(pto - 1).SubItems(3).Text
                        val5 = rLbx_2.Items.Item(pto - 1).SubItems(4).Text
                        ' With TB_17 visible, subitem 6 goes to c2 and val6 is 0. Otherwise
                        ' subitem 6 is val6 and c2 is empty.
                        If TB_17.Visible = True Then
                            c2 = rLbx_2.Items.Item(pto - 1).SubItems(6).Text
                            val6 = 0
                        Else
                            c2 = ""
                            val6 = rLbx_2.Items.Item(pto - 1).SubItems(6).Text
                        End If
                        If Mid(ParametrosAndroid, 2, 1) = "1" Then
                            val7 = rLbx_2.Items.Item(pto - 1).SubItems(7).Text
                        Else
                            val7 = 0
                        End If
                        ev = "2016-01-01"
                    End If
                    ' Each record is codempresa & c1 followed by "¬"-separated fields: val5, val1,
                    ' val2, val3, val6, 0, val4, "_", trimmed c2, date yyyyMMdd, val7. It ends
                    ' with the next index and "~". Two rows give "1~A¬…¬2~B¬…¬3~" and then "¤¤2"
                    ' from the line after the loop.
                    If pto = 1 Then
                        CampFinal = pto.ToString & "~" & codempresa & c1 & "¬" & val5.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & val6.ToString & "¬" & 0.ToString & "¬" & val4.ToString & "¬_¬" & Trim(c2) & "¬" & Format(ev, "yyyyMMdd") & "¬" & val7.ToString & "¬" & (pto + 1).ToString & "~"
                    Else
                        CampFinal = CampFinal & codempresa & c1 & "¬" & val5.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & val6.ToString & "¬" & 0.ToString & "¬" & val4.ToString & "¬_¬" & Trim(c2) & "¬" & Format(ev, "yyyyMMdd") & "¬" & val7.ToString & "¬" & (pto + 1).ToString & "~"
                    End If

                Next
                CampFinal = CampFinal & "¤¤" & rLbx_2.Items.Count.ToString

                ' A packed string over 7999 characters stops the save before any write. The
                ' connection is closed and av_256 is shown.
                If Len(CampFinal) > 7999 Then
                    Me.Cursor = Cursors.Default
                    Me.Text = titulo
                    Sql.Parameters.Clear()
                    If datConnection.State = ConnectionState.Open Then
                        datConnection.Close()
                    End If
                    Call MessageBox.Show(av_256, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If


                ' One call writes the whole invoice from the header parameters plus CampFinal in
                ' @camp30, and returns the new document id in column 0. All values are passed as
                ' VarChar text.
                Sql.CommandText = "Exec spProcedimiento52_windows_2 @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp111, @camp112, @camp113, @camp12, @camp13, @camp14, @camp16, @camp17, @camp18, @camp21, @camp22, @camp23, @camp24, @camp25, @camp26, @camp27, @camp28, @camp29, @camp30"


                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = pagtotal.ToString
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = vr_ctlinv
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = CB_30.Text
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = porc_iva.ToString
                ' @camp11 receives val2 as left by the last row of the loop above.
                Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = val2.ToString
                Sql.Parameters.Add("@camp111", SqlDbType.VarChar).Value = vr_recibido.ToString
                Sql.Parameters.Add("@camp112", SqlDbType.VarChar).Value = rte_fte.ToString
                Sql.Parameters.Add("@camp113", SqlDbType.VarChar).Value = rte_iva.ToString
                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = Lb_12.Text
                ' The header date is sent as yyyy/MM/dd, while the dates inside CampFinal use
                ' yyyyMMdd.
                Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = val10_dcto.ToString
                ' "W_" plus the last eight characters of av_40. With an av_40 shorter than eight
                ' characters, Mid gets a start below 1 and raises an error, which goes to errores.
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = rte_ica.ToString
                Sql.Parameters.Add("@camp28", SqlDbType.VarChar).Value = CB_59.Text
                Sql.Parameters.Add("@camp29", SqlDbType.VarChar).Value = value_bank2.ToString

                ' Both branches reduce to the same test: "1" when TB_49 is visible and
                ' saldo_anticipo <= pagtotal - val_tot_anticipo, and "N" otherwise.
                Dim tiene_anticipo As String
                tiene_anticipo = "N"
                If TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo And saldo_anticipo > 0 Then
                    tiene_anticipo = "1"
                Else
                    If TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo Then
                        tiene_anticipo = "1"
                    End If
                End If

                Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = tiene_anticipo
                Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = CB_50.Text
                Sql.Parameters.Add("@camp23", SqlDbType.VarChar).Value = saldo_anticipo.ToString
                Sql.Parameters.Add("@camp24", SqlDbType.VarChar).Value = usuario

                ' An empty CB_53 sends "COP" as the currency.
                If CB_53.Text = "" Then
                    moneda_exp = "COP"
                Else
                    moneda_exp = CB_53.Text
                End If

                Sql.Parameters.Add("@camp25", SqlDbType.VarChar).Value = moneda_exp

                Sql.Parameters.Add("@camp26", SqlDbType.VarChar).Value = trm_valor.ToString
                Sql.Parameters.Add("@camp27", SqlDbType.VarChar).Value = flete_valor.ToString
                Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = CampFinal

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Read()
                consec_id = recSet(0)
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & consec.ToString
                ' The electronic invoice step runs only after the insert has returned and before
                ' printing.
                If hab_Pos_m_fe = "S" Then
                    fact_elect()
                End If
                Me.Text = titulo

                ' With "P_I", printing is handed to DIALOGO1 with consec and tip_doc "1", shown
                ' without waiting. Otherwise the user is prompted first. A CB_31 of zero with
                ' tipo_ico "P" or "A" prints through imp. A CB_31 of zero with nit_puertocom
                ' starting "COM" calls imp_et2 twice. Everything else prints through imp.
                If pregunta_imp = "P_I" Then
                    datConnection.Close()
                    DIALOGO1.doc_a_imp = consec
                    DIALOGO1.tipo_ambiente = tipo_ambiente
                    DIALOGO1.tip_doc = "1"
                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                    Call DIALOGO1.Show()
                Else
                    MsgBox("PREPARE LA IMPRESORA")
                    If Val(CB_31.Text) = 0 And (tipo_ico = "P" Or tipo_ico = "A") Then
                        consec_dialo1 = consec
                        Call imp()
                        datConnection.Close()
                    Else
                        If Val(CB_31.Text) = 0 And Mid(nit_puertocom, 1, 3) = "COM" Then
                            datConnection.Close()
                            Call imp_et2()
                            Call imp_et2()
                        Else
                            consec_dialo1 = consec
                            Call imp()
                            datConnection.Close()
                        End If
                    End If
                End If
                ' consec is advanced after printing, so it no longer equals the saved document
                ' number.
                consec = consec + 1
            Else
                ' Edit path, tried in order: a missing "11S" in permisos blocks the edit,
                ' electronic invoices block it, and modificando "" only sets av_335 as the
                ' message. The update runs only when modificando is "S".
                If InStr(1, permisos, "11S", vbTextCompare) = 0 Then
                    malo_m = "S"
                    mensajefin = av_100
                ElseIf hab_Pos_m_fe = "S" Then
                    malo_m = "S"
                    mensajefin = "Las facturas electrónicas no se pueden modificar"
                ElseIf modific = "SI" And modificando = "" Then
                    mensajefin = av_335
                ElseIf modific = "SI" And modificando = "S" Then

                    Me.fecha_pago = Lb_3.Text

                    Me.Text = ".......UPDATING DATA TABLE7......"
                    ' The procedure returns "S" when the header update is accepted. Any other text
                    ' is treated as the error message and shown through malo_m "S".
                    Sql.CommandText = "exec [spProcedimiento122_W] @camp2, @camp6, " & pagtotal.ToString(CultureInfo.InvariantCulture) & ", " & porc_iva.ToString(CultureInfo.InvariantCulture) & "," & val2.ToString(CultureInfo.InvariantCulture) & ", @camp7, @camp4, @camp1, @camp3, " & rte_fte.ToString(CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(CultureInfo.InvariantCulture) & ", @camp8, '" & Format(fecha_pago, "yyyy/MM/dd") & "', " & val10_dcto.ToString(CultureInfo.InvariantCulture) & ", @camp14, 'venta', @camp17, @camp18"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_30.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_31.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = fecha_pago
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Lb_12.Text
                    Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = vr_ctlinv
                    Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()

                    Dim ingreso_mod As String = recSet(0).ToString
                    recSet.Close()
                    If ingreso_mod = "S" Then
                        malo_m = ""
                        ' Detail rows are deleted by consec_id and then inserted again one by one,
                        ' each as a separate command. An error part way jumps to errores with only
                        ' some rows written.
                        Sql.CommandText = "Delete from [cr_table7det] where DOCUMENT = @camp1 AND COMPANY = @camp2"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id.ToString
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                        NumReg = rLbx_2.Items.Count

                        For pto = 1 To NumReg
                            c1 = rLbx_2.Items.Item(pto - 1).SubItems(1).Text

                            If rLbx_2.Columns.Count > 8 Then

                                ORDEN = rLbx_2.Items.Item(pto - 1).SubItems(0).Text
                                val1 = rLbx_2.Items.Item(pto - 1).SubItems(3).Text
                                val2 = rLbx_2.Items.Item(pto - 1).SubItems(5).Text
                                val3 = rLbx_2.Items.Item(pto - 1).SubItems(7).Text
                                val4 = rLbx_2.Items.Item(pto - 1).SubItems(6).Text
                                val5 = rLbx_2.Items.Item(pto - 1).SubItems(8).Text
                                ' fecha_pago is overwritten for each row, so after the loop it
                                ' holds the last row's date, or the fixed date for the short
                                ' layout.
                                fecha_pago = rLbx_2.Items.Item(pto - 1).SubItems(4).Text
                                val6 = rLbx_2.Items.Item(pto - 1).SubItems(10).Text
                                If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                    val7 = rLbx_2.Items.Item(pto - 1).SubItems(11).Text
                                Else
                                    val7 = 0
                                End If
                            Else


                                val3 = 0
                                val4 = rLbx_2.Items.Item(pto - 1).SubItems(3).Text
                                val5 = rLbx_2.Items.Item(pto - 1).SubItems(4).Text
                                If TB_17.Visible = True Then
                                    c2 = rLbx_2.Items.Item(pto - 1).SubItems(6).Text
                                    val6 = 0
                                Else
                                    val6 = rLbx_2.Items.Item(pto - 1).SubItems(6).Text
                                End If
                                If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                    val7 = rLbx_2.Items.Item(pto - 1).SubItems(7).Text
                                Else
                                    val7 = 0
                                End If
                                fecha_pago = "2016-01-01"
                            End If
                            Me.Text = ".......INSERTING DATA TABLA7DET......"

                            ' ORDENPTOS takes the loop index, so the saved order follows the list.
                            ' VALOR6 is always 0 and DATO1 is always an empty string.
                            Sql.CommandText = "insert into [cr_table7det] (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, ORDENPTOS, [IVA_PTO]) values(@camp1, @camp2, @camp3, @camp4, " & Convert.ToString(val5, CultureInfo.InvariantCulture) & ", " & Convert.ToString(val1, CultureInfo.InvariantCulture) & ", " & Convert.ToString(val2, CultureInfo.InvariantCulture) & ", " & Convert.ToString(val3, CultureInfo.InvariantCulture) & ", " & Convert.ToString(val6, CultureInfo.InvariantCulture) & ", " & 0 & ", " & Convert.ToString(val4, CultureInfo.InvariantCulture) & ", ''," & "@camp5, '" & Format(fecha_pago, "yyyy/MM/dd") & "', " & pto.ToString & ", " & Convert.ToString(val7, CultureInfo.InvariantCulture) & ")"
                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id.ToString
                            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
                            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & c1
                            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "" & c2
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()
                        Next
                        mensajefin = aviso19 & TextBox52.Text
                    Else
                        malo_m = "S"
                        mensajefin = ingreso_mod
                    End If
                    datConnection.Close()
                    Me.Text = titulo
                End If
            End If
            ' Without "P_I", mensajefin is always shown, with an error icon when malo_m is "S".
            ' With "P_I", only edits (TextBox52 set) show a message. For example, malo_m "" with
            ' modificando "" shows av_335 with an error icon.
            If pregunta_imp <> "P_I" Then
                If malo_m = "S" Then
                    Call MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Call MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else
                If malo_m = "S" And hab_Pos_m_fe = "S" And TextBox52.Text <> "" Then
                    Call MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    If malo_m = "S" And TextBox52.Text <> "" Then
                        Call MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        If modificando = "" And TextBox52.Text <> "" Then
                            Call MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            If malo_m = "" And TextBox52.Text <> "" Then
                                Call MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If

                    End If
                End If
            End If
            ' Every path that got past the Yes answer reaches here, error messages included, so
            ' the form is always cleared afterwards.
            limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        Else

        End If

        ' Closes the connection opened for the lookup when the answer was No, or when a branch
        ' above left it open.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        Exit Sub
' The handler restores the cursor and caption, clears parameters, closes the reader and
' connection, and shows the error text. Setting error_al_grabar "S" diverts the next save call
' into the spProcedimiento183 branch.
errores:

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)
        error_al_grabar = "S"
    End Sub

End Class
