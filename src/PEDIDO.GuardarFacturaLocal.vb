' Saves the order on screen as a sales document in the local SQL Server database, then prints it
' or opens a print dialog for it. One procedure checks the form, opens the shared connection
' datConnection3, and decides between inserting and updating by looking up the document number in
' TextBox52. It then checks the licence date, packs every row of rLbx_2 into one delimited string,
' and writes the header row with that string. The command Sql3 is reused for every query, so its
' parameters are cleared after each execution, and each exit taken after the connection opens
' closes it again. Option Compare Text makes the plain string comparisons in the file ignore case.
Option Compare Text

Imports System.IO.Ports
Imports System.Net.NetworkInformation
Imports System.Data
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Math
Imports wgherramientas
Imports System.Data.Common
Imports CrystalDecisions.Shared
Imports generaxml_data.Facturacion_electronica
Imports System.ComponentModel
Imports System.Security.Permissions
Imports Microsoft.SqlServer
Imports System.Net.Mail
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Xml.Serialization
Imports CalvaTo.NotasCreditoCls
Imports CalvaTo.ApiDian
Imports System.Drawing.Printing
Imports TheArtOfDev.HtmlRenderer.WinForms

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form


    Private Sub sav_fact_local()
        ' This runs before On Error is set, so a failure inside it does not reach the error1
        ' handler.
        calcpaque()
        On Error GoTo error1
        ' The caption is saved because the status texts below overwrite it, and every exit path
        ' restores it.
        titulo = Me.Text
        ' Only type "03" runs the duplicate lookup, and the duplicado/ImeiDup check further down
        ' reads the values it leaves behind.
        If T_e = "03" Then
            verduplicado()
        End If


        ' Val returns 0 for empty or non-numeric text. So when CB_31 is blank or 0, a visible
        ' CB_30 must be filled.
        If Val(CB_31.Text) <= 0 And CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            CB_30.Focus()

            Exit Sub
        End If

        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' A total of 0 or 1 is refused before anything is written.
        If pagtotal = 0 Or pagtotal = 1 Then
            MsgBox(av_206, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        If duplicado = "SI" And ImeiDup <> "" Then

            MsgBox(av_106 & "  |  Imei: " & ImeiDup & " |", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' Each required-field check applies only while its control is visible, so hidden fields
        ' may stay empty. The first field that fails gets focus, and the save stops.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            CB_31.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_1.Focus()
            Exit Sub
        End If
        If TB_6.Text = "" And TB_6.Visible = True Then
            MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_6.Focus()
            Exit Sub
        End If


        If TB_7.Text = "" And TB_7.Visible = True Then
            MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_7.Focus()
            Exit Sub
        End If


        If TB_36.Text = "" And TB_36.Visible = True Then
            MsgBox(aviso9 & " " & rLb_36.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_36.Focus()
            Exit Sub
        End If
        If TB_37.Text = "" And TB_37.Visible = True Then
            MsgBox(aviso9 & " " & rLb_37.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_37.Focus()
            Exit Sub
        End If
        ' When an existing document is loaded, its type can't be changed. The combo is reset to
        ' the loaded type and the save stops, so the user has to save again.
        If CB_39.Text <> tip_cons_llamado And TextBox52.Text <> "" Then
            MsgBox(av_237, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            CB_39.Text = tip_cons_llamado
            Exit Sub
        End If

        ' A True result from validacionSQL rejects the text. All free-text fields are checked
        ' before any connection is opened.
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


        ' malo_m marks a refused modification further down and decides which icon the final
        ' message uses.
        malo_m = ""

        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"

        ' Queries run against the master catalog of the server in ruta_local, using the shared
        ' local credentials.
        datConnection3.ConnectionString = "data source = " & ruta_local _
       & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection3.Open()
        ' A row with the same number, company and type means an edit (modific "SI"). IsNull lets a
        ' NULL type match an empty combo, and an empty TextBox52 always means a new insert.
        If TextBox52.Text <> "" Then
            Sql3.CommandText = "Select DOCUMENT from [cr_table7] Where DOC_COMP = @camp1 AND COMPANY = @camp3 AND IsNull([TIP_CONS],'') = @camp2"
            Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa

            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            ' Parameters are cleared right after each execution so that the next command on Sql3
            ' doesn't add duplicate names.
            Sql3.Parameters.Clear()

            If recSet3.HasRows = True Then
                Me.Cursor = Cursors.Default
                Me.Text = titulo


                modific = "SI"
                MsgBox(aviso15, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CysaRio")

            Else
                modific = "NO"
            End If


            ' The reader must be closed before the next command runs on the same connection.
            recSet3.Close()
        Else
            modific = "NO"
        End If

        Me.Cursor = Cursors.Default
        Me.Text = titulo

        ' Pressing Enter answers No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Mensaje = aviso14 : Título = aviso13
        ' Any answer other than Yes skips every write and falls through to the connection close at
        ' the end.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' IsNull makes the first document of a type get 1. For example, a stored consLocal of
            ' 41 gives consec 42. The INSERT works the number out again on the server, and the
            ' stored number then replaces this one for display and printing.
            Sql3.CommandText = "select IsNull(Max(consLocal),0) from [Consecutivos] where Company = @camp2 AND T_C = @camp1"
            Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = CB_39.Text
            Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            Call recSet3.Read()
            consec = recSet3.Item(0) + 1
            Sql3.Parameters.Clear()
            recSet3.Close()
            ' The licence is checked against the document's date after the number is read but
            ' before anything is written, so an expired licence saves nothing.
            fecha_pago = Lb_3.Text
            bloquear_local(fecha_pago)
            Dim val10 As Date
            ' A result below 1 from the licence check takes the lock path. That path marks the
            ' company as blocked, closes the open forms and exits without saving.
            If diasvigencia < 1 Then

                Dim llaveactualizacion4 As String

                bloquedo_x_fecha = "S"
                llaveactualizacion4 = "ENCRYPTION_KEY_PLACEHOLDER"
                Dim DESPOS4 As New Simple3Des(llaveactualizacion4)

                Dim Act_plan As String
                Dim Act_plan_r5 As String


                Act_plan = "BLOQUEADO"

                ' The marker and the user name are encrypted with the same instance, so the user
                ' name can be compared with the stored Mail value in the WHERE clause.
                Act_plan_r5 = DESPOS4.EncryptData(Act_plan)
                Dim encod_1111 As String
                encod_1111 = DESPOS4.EncryptData(usuario)

                Sql3.CommandText = "UPDATE Company SET ActualUltFecha = @camp1 WHERE Company = @camp2 and Mail = @camp3"
                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Act_plan_r5
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = encod_1111
                Sql3.Connection = datConnection3

                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()

                recSet3.Close()

                MsgBox(av_76, MsgBoxStyle.Critical)
                datConnection3.Close()
                REPORTES.Close()
                CLIENTE.Close()

                Me.Text = ".......DISCONNECTED FROM SERVER..."

                Me.Cursor = Cursors.WaitCursor
                ' The loop counts down because each Close shrinks OpenForms, which keeps the lower
                ' indices valid. Index 0 is never visited, forms named AB and inicio are skipped,
                ' and INICIO and this form are closed afterwards.
                For i As Integer = Application.OpenForms().Count - 1 To 1 Step -1

                    With Application.OpenForms().Item(i)


                        If .Name <> "AB" And .Name <> "inicio" Then
                            Me.Text = ".......CLOSING SOFTWARE......" & .Text
                            .Close()

                        End If

                    End With


                Next
                Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"


                ClearMemory()

                Me.Cursor = Cursors.Default
                INICIO.Close()
                Me.Close()


                Exit Sub
            End If

            ' The number of columns picks the layout. The wide layout reads tax, date and other
            ' values from fixed subitems. The narrow layout sets val3 to 0 and reads column 6 as a
            ' lot when TB_17 is visible, or as val6 when it is not.
            Dim ii As Integer
            For ii = 1 To rLbx_2.Items.Count
                c1 = rLbx_2.Items(ii - 1).SubItems(1).Text
                If rLbx_2.Columns.Count > 8 Then
                    val1 = rLbx_2.Items(ii - 1).SubItems(3).Text
                    val2 = rLbx_2.Items(ii - 1).SubItems(5).Text
                    val3 = rLbx_2.Items(ii - 1).SubItems(7).Text
                    val4 = rLbx_2.Items(ii - 1).SubItems(6).Text
                    val5 = rLbx_2.Items(ii - 1).SubItems(8).Text
                    val10 = rLbx_2.Items(ii - 1).SubItems(4).Text
                    val6 = rLbx_2.Items(ii - 1).SubItems(10).Text

                    ' Only when the second character of ParametrosAndroid is "1" is there an extra
                    ' column for val7; otherwise 0 is written.
                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                        val7 = rLbx_2.Items(ii - 1).SubItems(11).Text
                    Else
                        val7 = 0
                    End If

                Else

                    val3 = 0 'Iva 1
                    val4 = rLbx_2.Items(ii - 1).SubItems(3).Text
                    val5 = rLbx_2.Items(ii - 1).SubItems(4).Text 'VrUnita
                    If TB_17.Visible = True Then
                        c2 = rLbx_2.Items(ii - 1).SubItems(6).Text 'lote
                        val6 = 0
                    Else
                        c2 = ""
                        val6 = rLbx_2.Items(ii - 1).SubItems(6).Text
                    End If
                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                        val7 = rLbx_2.Items(ii - 1).SubItems(7).Text
                    Else
                        val7 = 0
                    End If


                    ' The narrow layout has no date column, so a fixed date is formatted into the
                    ' record instead.
                    val10 = "2016-01-01"
                End If


                ' Each record is codempresa+code followed by ¬-separated fields and ends with the
                ' next index and "~"; only the first record gets a leading "1~". With two items
                ' the string is "1~<rec1>¬2~<rec2>¬3~¤¤2", and the dates appear as yyyyMMdd, for
                ' example 20160101.
                If ii = 1 Then
                    ' *[Campos_separados_por un campo más¬]
                    CampFinal = ii.ToString + "~" + codempresa + c1 + "¬" + val5.ToString + "¬" + _
                         val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + _
                         val6.ToString + "¬" + 0.ToString + "¬" + val4.ToString + "¬_¬" + Trim(c2) + "¬" + _
                         Format(val10, "yyyyMMdd") + "¬" + val7.ToString + "¬" + (ii + 1).ToString + "~"
                Else
                    CampFinal = CampFinal + codempresa + c1 + "¬" + val5.ToString + "¬" + _
                      val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + _
                        val6.ToString + "¬" + 0.ToString + "¬" + val4.ToString + "¬_¬" + Trim(c2) + "¬" + _
                        Format(val10, "yyyyMMdd") + "¬" + val7.ToString + "¬" + (ii + 1).ToString + "~"
                End If

            Next
            ' The "¤¤" trailer is followed by the item count, which lets a reader of CadenaFra
            ' check how many records it holds.
            CampFinal = CampFinal + "¤¤" + rLbx_2.Items.Count.ToString


            camp_Final_w = CampFinal


            ' The length limit is checked before any write. If the string is longer than 7999
            ' characters, everything is cleaned up and nothing is saved.
            If Len(CampFinal) > 7999 Then
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                Sql3.Parameters.Clear()
                If datConnection3.State = ConnectionState.Open Then datConnection3.Close()

                MessageBox.Show(av_256, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Stop)

                Exit Sub

            End If


            ' There are three outcomes: insert a new document, refuse an edit when permisos lacks
            ' "11S", or update the existing row.
            If modific = "NO" Then

                fecha_pago = Lb_3.Text

                Me.Text = ".......INSERTING DATA invoice......"
                ' The number is worked out on the server inside one batch: the INSERT takes
                ' Max(consLocal)+1, the SELECT returns the highest DOC_COMP for the company and
                ' type, and the UPDATE advances the counter. For example, a stored consLocal of 41
                ' inserts 42, returns 42 and leaves the counter at 42.
                Sql3.CommandText = "INSERT INTO cr_table7 (DOC_COMP, Company, TOTAL_FACT, OBSERV, IMP, VENDEDOR, FORMA_PAGO, " &
                                    "CAMPO1, CAMPO2, VALT1, VALT2, VALT3, VALT4, VALT5, TIP_CONS, [CLIENTE],[FECHA_FRA], DCTO, P_VERS, RTE_ICA, CadenaFra) VALUES ((Select IsNull(Max(consLocal),0)+1 as total from [Consecutivos] Where COMPANY = @camp2 AND T_C = @camp12), @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp111, @camp112, @camp113, @camp12, @camp13,@camp14,@camp16,@camp17, @camp18, @camp19) select IsNull(Max(DOC_COMP),0) from [cr_table7] where COMPANY = @camp2 AND TIP_CONS = @camp12 " &
                                   "Update Consecutivos set consLocal = consLocal+1 where Company = @camp2 AND T_C = @camp12"

                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = pagtotal.ToString
                Sql3.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql3.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                ' The seller code is the first two characters of the user name.
                Sql3.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql3.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CB_31.Text
                Sql3.Parameters.Add("@camp8", SqlDbType.VarChar).Value = CB_30.Text
                Sql3.Parameters.Add("@camp9", SqlDbType.VarChar).Value = ""
                Sql3.Parameters.Add("@camp10", SqlDbType.VarChar).Value = porc_iva.ToString
                Sql3.Parameters.Add("@camp11", SqlDbType.VarChar).Value = val2.ToString
                Sql3.Parameters.Add("@camp111", SqlDbType.VarChar).Value = vr_recibido.ToString
                Sql3.Parameters.Add("@camp112", SqlDbType.VarChar).Value = rte_fte.ToString
                Sql3.Parameters.Add("@camp113", SqlDbType.VarChar).Value = rte_iva.ToString
                Sql3.Parameters.Add("@camp12", SqlDbType.VarChar).Value = CB_39.Text
                Sql3.Parameters.Add("@camp13", SqlDbType.VarChar).Value = Lb_12.Text
                Sql3.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                Sql3.Parameters.Add("@camp16", SqlDbType.VarChar).Value = val10_dcto.ToString
                ' This takes the last eight characters of av_40: Mid starts at Len-7, so for a
                ' 20-character value it reads characters 13 to 20. A value shorter than eight
                ' characters makes Mid raise an error, which lands in error1.
                Sql3.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" + Mid(av_40, Len(av_40) - 7, 8)
                Sql3.Parameters.Add("@camp18", SqlDbType.VarChar).Value = rte_ica.ToString
                Sql3.Parameters.Add("@camp19", SqlDbType.VarChar).Value = CampFinal

                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                Call recSet3.Read()
                ' The number returned by the SELECT in the batch replaces the value read earlier,
                ' so the message and printing use the stored number.
                consec_id = recSet3.Item(0)
                Sql3.Parameters.Clear()

                recSet3.Close()
                consec = consec_id
                mensajefin = aviso20 + consec.ToString

                Me.Text = titulo

                ' With "P_I", the dialog gets the stored number and handles printing. In that case
                ' datConnection is closed here, while datConnection3 is closed by the check at the
                ' end of the procedure.
                If pregunta_imp = "P_I" Then
                    datConnection.Close()
                    DIALOGO1.doc_a_imp = consec
                    DIALOGO1.tipo_ambiente = tipo_ambiente
                    DIALOGO1.tip_doc = "1"
                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                    DIALOGO1.Show()
                Else
                    MsgBox("PREPARE LA IMPRESORA")
                    ' With a zero payment value, tipo_ico "P" or "A" prints through imp_local, and
                    ' a port name starting with "COM" calls imp_et2 twice. Every other case uses
                    ' imp_local, which is given the number through consec_dialo1.
                    If Val(CB_31.Text) = 0 And (tipo_ico = "P" Or tipo_ico = "A") Then  ' DIRECTO A IMPRESORA
                        'impresión local
                        consec_dialo1 = consec
                        imp_local()
                        datConnection3.Close()
                    Else
                        If Val(CB_31.Text) = 0 And Mid(nit_puertocom, 1, 3) = "COM" Then
                            datConnection3.Close()
                            imp_et2()
                            imp_et2()

                        Else
                            consec_dialo1 = consec
                            imp_local()
                            datConnection3.Close()
                        End If


                    End If

                End If
                ' After printing, consec holds the number the next document should get.
                consec = consec + 1

            ElseIf InStr(1, permisos, "11S", CompareMethod.Text) = 0 Then
                malo_m = "S"
                mensajefin = av_100
            ElseIf modific = "SI" Then 'modificando factura

                fecha_pago = Lb_3.Text
                Me.Text = ".......UPDATING DATA TABLE7......"

                ' The update keeps DOC_COMP, IMP, VENDEDOR and VALT3, and doesn't touch the
                ' counter in Consecutivos. It stamps the modification time on the server, and the
                ' seller code goes into USER_MODIFIC.
                Sql3.CommandText = "UPDATE cr_table7 Set [TOTAL_FACT] = @camp3, [VALT1] = @camp10, " &
                                        "[VALT2] = @camp11, [NOW_MODIFI] = GETDATE(), [USER_MODIFIC] = @camp6," &
                                    " FORMA_PAGO = @camp7, [OBSERV] = @camp4, CAMPO1 = @camp8, VALT4 = @camp112, VALT5 = @camp113, [CLIENTE] = @camp13, " &
                                   "[FECHA_FRA] = @camp14, DCTO = @camp16, RTE_ICA = @camp18, P_VERS_MODIF = @camp17, CadenaFra = @camp19 " &
                                   "WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 and [TIP_CONS] = @camp12"

                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = pagtotal.ToString
                Sql3.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql3.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                Sql3.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql3.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CB_31.Text
                Sql3.Parameters.Add("@camp8", SqlDbType.VarChar).Value = CB_30.Text
                Sql3.Parameters.Add("@camp9", SqlDbType.VarChar).Value = ""
                Sql3.Parameters.Add("@camp10", SqlDbType.VarChar).Value = porc_iva.ToString
                Sql3.Parameters.Add("@camp11", SqlDbType.VarChar).Value = val2.ToString
                Sql3.Parameters.Add("@camp111", SqlDbType.VarChar).Value = vr_recibido.ToString
                Sql3.Parameters.Add("@camp112", SqlDbType.VarChar).Value = rte_fte.ToString
                Sql3.Parameters.Add("@camp113", SqlDbType.VarChar).Value = rte_iva.ToString
                Sql3.Parameters.Add("@camp12", SqlDbType.VarChar).Value = CB_39.Text
                Sql3.Parameters.Add("@camp13", SqlDbType.VarChar).Value = Lb_12.Text
                Sql3.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                Sql3.Parameters.Add("@camp16", SqlDbType.VarChar).Value = val10_dcto.ToString
                Sql3.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" + Mid(av_40, Len(av_40) - 7, 8)
                Sql3.Parameters.Add("@camp18", SqlDbType.VarChar).Value = rte_ica.ToString
                Sql3.Parameters.Add("@camp19", SqlDbType.VarChar).Value = CampFinal

                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader

                Sql3.Parameters.Clear()
                Call recSet3.Read()

                recSet3.Close()
                datConnection3.Close()

                Me.Text = titulo
            End If


            ' Without the dialog, mensajefin is always shown, with a stop icon when an edit was
            ' refused. With the dialog, a message appears only when an existing document's edit
            ' was refused.
            If pregunta_imp <> "P_I" Then

                If malo_m = "S" Then
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Else

                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Else
                If malo_m = "S" And hab_Pos_m_fe = "S" And TextBox52.Text <> "" Then
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ElseIf malo_m = "S" And TextBox52.Text <> "" Then


                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Stop)

                End If
            End If

            ' The form is cleared after every attempt that got past the confirmation, including a
            ' refused edit.
            Me.limpiar()


            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' This final close catches the paths that still leave the connection open, such as a No
        ' answer, the dialog path and the refused edit.
        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If

        Exit Sub
' The handler restores the cursor and caption, clears leftover parameters, closes the reader if it
' is still open (IsClosed = 0 means False), closes the connection and shows the error text. Any
' statements in the batch that already ran stay in effect.
error1:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql3.Parameters.Clear()

        If recSet3.IsClosed = 0 Then
            recSet3.Close()
        End If
        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If

        MsgBox("error " & Err.Description)
    End Sub
End Class
