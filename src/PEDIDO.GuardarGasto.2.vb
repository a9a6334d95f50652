' Saves an expense, payroll or support document from the PEDIDO form. sav_Gasto_Optimizado
' validates the form and, for support or payroll documents, first runs a check procedure whose
' messages are shown to the user. After the user confirms, it either creates a new document
' through spProcedimiento187, with the detail rows packed into CampFinal, or updates an existing
' cr_table16 header and rebuilds its cr_table16det3 rows. It shares class-level state with the
' rest of the form: Sql, recSet and datConnection, which conexionppal must open before any command
' runs, plus consec, consec_id, modific and CampFinal. Option Compare Text makes every string
' comparison here case-insensitive, so a flag of "s" matches "S".
Option Compare Text
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports ThoughtWorks.QRCode.Codec.Util
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Drawing.Imaging
Imports ClosedXML.Excel
Imports System.Data.OleDb
Imports System.Runtime.CompilerServices

Imports CalvaTo.PEDIDO.VariablesEstadoCuenta

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form
#Region " PDF XML "


    ''' <summary>
    ''' Runs the whole save in order: optional electronic check, field validation, lookup of an
    ''' existing document, user confirmation, then insert or update, electronic submission,
    ''' printing, and finally clearing the form. Every validation failure shows a message and leaves
    ''' through Exit Sub before anything is written.
    ''' </summary>
    Private Sub sav_Gasto_Optimizado()
        ' Any runtime error jumps to error_rutina, which restores the cursor and caption and
        ' releases the shared command, reader and connection.
        On Error GoTo error_rutina

        Dim jel As String
        Dim jel2 As String
        Dim val_fact As String

        ' jel and jel2 start as "N", so no message appears when no check procedure runs or it
        ' returns no rows.
        jel = "N"
        jel2 = "N"
        ' The caption is saved in titulo so it can be restored after the progress captions set
        ' below.
        titulo = ""
        titulo = Me.Text
        ' hab_Pos_m_fe selects the payroll path later on. For example, CB_39 "X" with hpm2 "E"
        ' gives "S", while an empty CB_39 or hpm2 "D" gives "N".
        If CB_39.Text = "" Or hpm2 = "D" Then
            hab_Pos_m_fe = "N"
        Else
            hab_Pos_m_fe = "S"
        End If


        ' hpm2 "D" is checked first, so a support document never takes the payroll check even when
        ' CB_39 has text. Both branches pass the same two bound values to different procedures.
        If hpm2 = "D" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para Documento Soporte electrónico......"
            conexionppal()
            Sql.CommandText = "EXEC [spProcedimiento210] '" & codempresa & "', @camp18, @camp19"
            Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared right after execution because the same Sql command object is
            ' reused for every later statement.
            Sql.Parameters.Clear()
            ' Only the first row is read. Column 0 goes to val_fact, and columns 1 and 2 are
            ' messages in which "N" means there is nothing to report.
            If recSet.HasRows Then
                recSet.Read()
                val_fact = recSet.Item(0)
                jel = recSet.Item(1)
                jel2 = recSet.Item(2)
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        ElseIf hab_Pos_m_fe = "S" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la Nómina electrónica......"
            conexionppal()
            Sql.CommandText = "EXEC [spProcedimiento186] '" & codempresa & "', @camp18, @camp19"
            Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                val_fact = recSet.Item(0)
                jel = recSet.Item(1)
                jel2 = recSet.Item(2)
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If

        ' The check messages are informational only, and the save continues after they are shown.
        If jel <> "N" Then
            MessageBox.Show(jel)
        End If

        If jel2 <> "N" Then
            MessageBox.Show(jel2)
        End If


        ' Non-payroll documents need at least one row in rLbx_2, and hpm2 "E" needs at least one
        ' row in rrLbx_5.
        If rLbx_2.Items.Count < 1 And (CB_39.Text = "" Or hpm2 = "D") Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If rrLbx_5.Items.Count < 1 And hpm2 = "E" Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' duplicado is set outside this routine, and a value of "SI" blocks the save.
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' Required-field checks apply only to controls that are visible. The message is built as
        ' aviso9, the field's label and aviso10.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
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
        ' With hpm2 "E", a slary_campf of zero stops the save, reusing TB_14's label in the
        ' message.
        If slary_campf = 0 And hpm2 = "E" Then
            MsgBox(av_392 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        If TB_40.Text = "" And TB_40.Visible = True Then
            MsgBox(aviso9 & " " & rLb_40.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_40.Focus()
            Exit Sub
        End If
        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If

        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 & " " & rLb_15.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If


        ' When validacionSQL returns True for a text field, the routine focuses that field and
        ' stops.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(TB_40.Text, av_154) = True Then
            TB_40.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_5.Text, av_154) = True Then
            TB_5.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, av_154) = True Then
            CB_31.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        ' A payment date earlier than 1 January 2015 is rejected.
        If fecha_pago < #1/1/2015# Then
            MsgBox(av_188, MsgBoxStyle.Exclamation, "POS Mobile")
            TB_40.Focus()
            Exit Sub
        End If
        If fecha_pago < #1/1/2015# Then
            MsgBox(av_188, MsgBoxStyle.Exclamation, "POS Mobile")
            TB_40.Focus()
            Exit Sub
        End If

        ' For hpm2 "D", the currency and trm_valor must agree. A non-COP currency such as "USD"
        ' with trm_valor 0 shows av_463, and COP with trm_valor 25 shows av_462.
        If CB_53.Text <> "COP" And hpm2 = "D" And trm_valor = 0 Then
            MsgBox(av_463, MsgBoxStyle.Critical)
            Exit Sub
        ElseIf CB_53.Text = "COP" And hpm2 = "D" And trm_valor > 0 Then
            MsgBox(av_462, MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' Looks for an existing document whose DOC_COMP equals TextBox52 within the same TIP_CONS
        ' series and type G or E. If found, its DOCUMENT key goes to consec_id and modific becomes
        ' "SI".
        conexionppal()
        Sql.CommandText = ("Select DOCUMENT from [cr_table16] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "' AND IsNull(TIP_CONS, '') = @camp18 AND (TIPO = 'G' OR TIPO = 'E')")
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
        Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            consec_id = recSet.Item(0)
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        ' When Lb_34 is hidden, rte_iva is forced to 0 so it is not saved.
        If Lb_34.Visible = False Then
            rte_iva = 0
        End If

        ' Only the reader is closed here, and the connection stays open for the commands that
        ' follow the confirmation.
        recSet.Close()
        ' The default button is the second one, No, so pressing Enter does not save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            ' When the first character of ParametrosAndroid is "0", the supplier, invoice and
            ' payment-term values are all sent as "0" instead of the form fields.
            If Mid(ParametrosAndroid, 1, 1) = "0" Then
                NitPV = "0"
                FraPV = "0"
                DiasPagoPV = "0"
            Else
                NitPV = Lb_12.Text
                FraPV = TB_40.Text
                DiasPagoPV = CB_31.Text
            End If

            titulo = ""
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"

            ' The next DOC_COMP in the series is the current maximum plus one for a new document;
            ' for example, a maximum of 57 gives 58, and an empty series gives 1. A modification
            ' keeps the maximum unchanged.
            Sql.CommandText = ("Select IsNull(Max(DOC_COMP),0) as total from [cr_table16] Where COMPANY = '" & codempresa & "' AND IsNull(TIP_CONS, '') = @camp18 AND (TIPO = 'G' OR TIPO = 'E')")
            Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            If modific = "SI" Then
                consec = recSet.Item(0)
            Else
                consec = recSet.Item(0) + 1
            End If
            recSet.Close()
            ' A blank currency defaults to "COP".
            If CB_53.Text = "" Then
                moneda_exp = "COP"
            Else
                moneda_exp = CB_53.Text
            End If

            ' A new document is written by one stored-procedure call that receives the header
            ' values and all the detail rows.
            If modific = "NO" Then
                ' Blank amounts become 0 before assignment, since assigning "" to a numeric
                ' variable would raise an error.
                If TB_1.Text = "" Then
                    val3 = 0
                Else
                    val3 = TB_1.Text
                End If

                If TB_5.Text = "" Then
                    val1 = 0
                Else
                    val1 = TB_5.Text
                End If
                If hab_Pos_m_fe = "S" Then
                    Dim NumItems As Integer = rrLbx_5.Items.Count
                    ' Each payroll row adds nine fields joined by "¬" and ends with "(i+1)~",
                    ' while the first row is also prefixed with "1~". With two rows, the result
                    ' reads "1~row1…¬2~row2…¬3~". After the loop, fecha_ini_nom and fecha_fin_nom
                    ' hold the last row's dates, which the procedure call uses.
                    For i As Integer = 1 To NumItems
                        c1 = "NOMIN" & rrLbx_5.Items(i - 1).SubItems(1).Text
                        val4 = rrLbx_5.Items(i - 1).SubItems(7).Text
                        c2 = rrLbx_5.Items(i - 1).SubItems(3).Text
                        val1 = rrLbx_5.Items(i - 1).SubItems(4).Text
                        val2 = rrLbx_5.Items(i - 1).SubItems(5).Text
                        val3 = rrLbx_5.Items(i - 1).SubItems(6).Text
                        fecha_ini_nom = rrLbx_5.Items(i - 1).SubItems(8).Text
                        fecha_fin_nom = rrLbx_5.Items(i - 1).SubItems(9).Text
                        ' Row dates are packed as text in "yyyyMMdd HH:mm" form, for example
                        ' "20240105 08:00".
                        c3 = Format(fecha_ini_nom, "yyyyMMdd HH:mm").ToString
                        c4 = Format(fecha_fin_nom, "yyyyMMdd HH:mm").ToString
                        If i = 1 Then
                            Me.CampFinal = i.ToString + "~" + c1.ToString + "¬" + val4.ToString + "¬" + c2.ToString + "¬" + val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + c3.ToString + "¬" + c4.ToString + "¬" + (i + 1).ToString + "~"
                        Else
                            Me.CampFinal = CampFinal + c1.ToString + "¬" + val4.ToString + "¬" + c2.ToString + "¬" + val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + c3.ToString + "¬" + c4.ToString + "¬" + (i + 1).ToString + "~"
                        End If

                    Next
                    ' "¤¤" followed by the row count closes the packed string, for example
                    ' "…¬3~¤¤2".
                    If CampFinal <> "" Then
                        Me.CampFinal = CampFinal + "¤¤" + rrLbx_5.Items.Count.ToString
                    End If
                    ' Payroll documents are stored with type 'E', and the general branch below
                    ' uses 'G'. Company, user, rates, totals and dates are written into the
                    ' command text, while the remaining values are bound.
                    Sql.CommandText = "exec [spProcedimiento187] '" & codempresa & "',0, '0',@camp24,@camp5,@camp6,@camp1," & pagtotal.ToString & ",@camp2, " & porc_iva.ToString & ", '" & usuario & "', @camp25," & rte_fte.ToString & ", " & rte_iva.ToString & ", '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp17, @camp18, 'E', @camp20, @camp21, @camp22, @camp23, '" & Format(fecha_ini_nom, "yyyy/MM/dd") & "', '" & Format(fecha_fin_nom, "yyyy/MM/dd") & "'"
                Else
                    ' General rows carry three fields: the company code joined to the account in
                    ' column 1, the amount in column 3 and the note in column 4. Row 1 therefore
                    ' reads "1~<c1>¬<val4>¬<c2>¬2~".
                    Dim NumItems As Integer = rLbx_2.Items.Count
                    For i As Integer = 1 To NumItems
                        c1 = codempresa & rLbx_2.Items(i - 1).SubItems(1).Text
                        val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                        c2 = rLbx_2.Items(i - 1).SubItems(4).Text
                        If i = 1 Then
                            Me.CampFinal = i.ToString + "~" + c1.ToString + "¬" + val4.ToString + "¬" + c2.ToString + "¬" + (i + 1).ToString + "~"
                        Else
                            Me.CampFinal = CampFinal + c1.ToString + "¬" + val4.ToString + "¬" + c2.ToString + "¬" + (i + 1).ToString + "~"
                        End If

                    Next
                    If CampFinal <> "" Then
                        Me.CampFinal = CampFinal + "¤¤" + rLbx_2.Items.Count.ToString
                    End If
                    Sql.CommandText = "exec [spProcedimiento187] '" & codempresa & "',0, '0',@camp24,@camp5,@camp6,@camp1," & pagtotal.ToString & ",@camp2, " & porc_iva.ToString & ", '" & usuario & "', @camp25," & rte_fte.ToString & ", " & rte_iva.ToString & ", '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp17, @camp18, 'G', @camp20, @camp21, @camp22, @camp23, '" & Format(fecha_ini_nom, "yyyy/MM/dd") & "', '" & Format(fecha_fin_nom, "yyyy/MM/dd") & "'"
                End If

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_5.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = DiasPagoPV
                ' @camp17 is "W_" followed by the last eight characters of av_40.
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = ("W_" & Mid(av_40, Len(av_40) - 7, 8))
                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = trm_valor.ToString
                Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = moneda_exp
                Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = slary_campf.ToString
                Sql.Parameters.Add("@camp23", SqlDbType.VarChar).Value = 15.ToString
                Sql.Parameters.Add("@camp24", SqlDbType.VarChar).Value = NitPV
                Sql.Parameters.Add("@camp25", SqlDbType.VarChar).Value = CampFinal

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                ' The procedure's result set is not read; the reader is closed at once so the
                ' connection can run the next query.
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"

                ' After the insert, the highest DOCUMENT in the series is taken as the new
                ' document's key and kept in consec_id.
                Sql.CommandText = ("Select IsNull(Max(DOCUMENT),0) from [cr_table16] Where COMPANY = '" & codempresa & "' AND IsNull(TIP_CONS, '') = @camp18 AND (TIPO = 'G' OR TIPO = 'E')")
                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet.Item(0)
                recSet.Close()
                mensajefin = aviso20 & consec.ToString
                ' Electronic submission follows the same priority as the check above: payroll when
                ' hab_Pos_m_fe is "S", otherwise a support document when hpm2 is "D".
                If hab_Pos_m_fe = "S" Then
                    nomina_elect()
                ElseIf hpm2 = "D" Then
                    doc_sop_elect()
                End If
                Me.Text = (titulo)
                ' With pregunta_imp "P_I", printing is handed to DIALOGO1 with the document number
                ' and type "5". Otherwise the user is asked and imp runs on Yes.
                If pregunta_imp = "P_I" Then
                    datConnection.Close()
                    DIALOGO1.doc_a_imp = consec
                    DIALOGO1.tipo_ambiente = tipo_ambiente
                    DIALOGO1.tip_doc = "5"
                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                    DIALOGO1.Show()
                Else
                    datConnection.Close()
                    Mensaje = aviso27
                    Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                    Título = "PRINT"
                    Respuesta = MsgBox(Mensaje, Estilo, Título)
                    If Respuesta = MsgBoxResult.Yes Then
                        imp()

                    End If
                End If

            Else
                ' Changing an existing document requires "33S" somewhere in permisos. Without it,
                ' only the av_100 message is shown and nothing is written.
                If InStr(1, permisos, "33S", vbTextCompare) = 0 Then
                    mensajefin = av_100
                Else
                    ' If modificando is empty, the av_335 message is shown and nothing is written.
                    ' Only "S" proceeds to the update.
                    If modific = "SI" And modificando = "" Then
                        mensajefin = av_335
                    ElseIf modific = "SI" And modificando = "S" Then
                        ' A blank TB_5 is set to 0 on the form itself.
                        If TB_5.Text = "" Then
                            TB_5.Text = 0
                        End If
                        Me.Text = ".......UPDATING DATA TABLE16......"


                        ' Rewrites the header identified by consec_id and company. VALOR1 and
                        ' VALOR2 are reset to 0, and the modifying user plus the server time from
                        ' getdate() are recorded.
                        Sql.CommandText = "Update [cr_table16] Set  VALOR1 = 0, VALOR2 = 0, PROVEEDOR = @camp24, BANK = @camp5, FORMA_PAGO = @camp6, " _
                                       & "[OBSERV] = @camp1, VAL_1 = " & porc_iva.ToString & ", VAL_2 = " & rte_fte.ToString & ", VAL_3 = " & rte_iva.ToString & ", VAL_TOTAL = " & pagtotal.ToString & ", FECHA_M = '" & Format(fecha_pago, "yyyy/MM/dd") & "', FACTURA = @camp2, [USER MODIFIC] = '" & usuario & "',[NOW MODIFI]= getdate(), P_VERS_MODIF = @camp17, TRM = @camp20, MONEDA = @camp21" _
                                       & " WHERE DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"

                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_5.Text
                        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = DiasPagoPV
                        Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = ("W_" & Mid(av_40, Len(av_40) - 7, 8))
                        Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = trm_valor.ToString
                        Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = moneda_exp
                        Sql.Parameters.Add("@camp24", SqlDbType.VarChar).Value = NitPV
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                        ' All existing detail rows of the document are deleted and then
                        ' re-inserted from the current list, so the stored detail matches what is
                        ' on screen.
                        Sql.CommandText = "Delete from [cr_table16det3] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        recSet.Close()

                        If hab_Pos_m_fe = "S" Then
                            Dim NumItems As Integer = rrLbx_5.Items.Count
                            ' Each payroll row becomes one detail record that holds amount,
                            ' quantity, unit value, percentage and the start and end times as
                            ' text.
                            For i As Integer = 1 To NumItems
                                c1 = "NOMIN" & rrLbx_5.Items(i - 1).SubItems(1).Text
                                val4 = rrLbx_5.Items(i - 1).SubItems(7).Text
                                c2 = rrLbx_5.Items(i - 1).SubItems(3).Text
                                val1 = rrLbx_5.Items(i - 1).SubItems(4).Text
                                val2 = rrLbx_5.Items(i - 1).SubItems(5).Text
                                val3 = rrLbx_5.Items(i - 1).SubItems(6).Text
                                fecha_ini_nom = rrLbx_5.Items(i - 1).SubItems(8).Text
                                fecha_fin_nom = rrLbx_5.Items(i - 1).SubItems(9).Text
                                c3 = Format(fecha_ini_nom, "yyyyMMdd HH:mm").ToString
                                c4 = Format(fecha_fin_nom, "yyyyMMdd HH:mm").ToString
                                Me.Text = ".......INSERTING DATA TABLA16DET......"
                                Sql.CommandText = "insert into [cr_table16det3] (DOCUMENT,COMPANY,FACTURA,CUENTA,VR_1, OBSERV, CANTIDAD, VR_UND, PORCENT, FECHA_HORA_INI, FECHA_HORA_FIN) values(" & consec_id & ", '" & codempresa & "', @camp2, @camp7, @camp9, @camp8, @camp10, @camp11, @camp12, @camp13, @camp14)"
                                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                                ' AddWithValue takes its SQL type from the runtime value of val4,
                                ' val2, val3 and val1, not from a declared type.
                                Sql.Parameters.AddWithValue("@camp9", val4)
                                Sql.Parameters.AddWithValue("@camp10", val2)
                                Sql.Parameters.AddWithValue("@camp11", val3)
                                Sql.Parameters.AddWithValue("@camp12", val1)
                                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = c3
                                Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = c4
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                Sql.Parameters.Clear()
                                recSet.Close()
                            Next
                        Else
                            Dim NumItems As Integer = rLbx_2.Items.Count
                            ' General rows store only the invoice, the account with the company
                            ' prefix, the amount and the note.
                            For i As Integer = 1 To NumItems
                                c1 = codempresa & rLbx_2.Items(i - 1).SubItems(1).Text
                                val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                                c2 = rLbx_2.Items(i - 1).SubItems(4).Text
                                Me.Text = ".......INSERTING DATA TABLA16DET......"
                                Sql.CommandText = "insert into [cr_table16det3] (DOCUMENT,COMPANY,FACTURA,CUENTA,VR_1,OBSERV) values(" & consec_id & ", '" & codempresa & "', @camp2, @camp7, @camp9, @camp8)"
                                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                                Sql.Parameters.AddWithValue("@camp9", val4)
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                Sql.Parameters.Clear()
                                recSet.Close()
                            Next
                        End If

                        Sql.Parameters.Clear()
                        recSet.Close()
                        datConnection.Close()
                        ' The success message shows the document number typed in TextBox52.
                        mensajefin = aviso19 & TextBox52.Text
                    End If
                End If
            End If
            ' Every path through the confirmed save ends here with the chosen message, after which
            ' limpiar clears the form.
            Respuesta = MsgBox(mensajefin)
            limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = (titulo)
        End If
        ' Closes the connection if it is still open, for example when the user answered No after
        ' the existence query opened it.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()

        End If
        Exit Sub

' The cleanup mirrors the normal exit: cursor and caption restored, parameters cleared, reader and
' connection closed, then the error text shown.
error_rutina:
        Me.Cursor = Cursors.Default
        Me.Text = (titulo)
        Sql.Parameters.Clear()
        If recSet.IsClosed Then
        Else
            recSet.Close()
        End If
        If datConnection.State = System.Data.ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

#End Region

End Class
