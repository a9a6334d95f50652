' Saves a credit note from the form. It first checks whether the company is ready for electronic
' invoicing and whether each listed invoice exists. It then validates the inputs and, once the
' user confirms, either inserts a cr_table9 header with one cr_table9det row per list item or
' updates an existing header and rewrites its detail rows. The steps share form state: consec,
' consec_id, modific, the reused Sql command, the recSet reader and datConnection, and parameters
' are cleared after each execution so the same names can be added again. Option Compare Text makes
' every string = and <> here case-insensitive, so "n" counts as "N".
Option Compare Text

Imports System.Net.NetworkInformation
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports ThoughtWorks.QRCode.Codec

Partial Public Class PEDIDO
Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole save. Any runtime error jumps to manejaerror, which restores the cursor and
    ''' caption, clears parameters and closes the reader and connection before showing the error
    ''' text.
    ''' </summary>
    Private Sub sav_NC()
        ' "N" means nothing to report. Any other value is message text that is shown to the user,
        ' and for e_fe it also blocks the save.
        Dim e_fe As String = "N"
        Dim nfe As String = "N"
        Dim e_fe_2 As String = "N"

        On Error GoTo manejaerror

        ' Converts the zero-based combo index to a one-based code, so the first entry becomes 1
        ' and no selection (index -1) becomes 0.
        response_code_nc = CB_51.SelectedIndex + 1

        ' Keeps the caption so it can be restored after the status texts written to Me.Text.
        titulo = Me.Text

        If hab_Pos_m_fe = "S" Then

            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la facturación electrónica......"

            conexionppal()

            ' Only the first row is read. Its three columns fill e_fe, nfe and e_fe_2; with no row
            ' the three keep "N".
            Sql.CommandText = "EXEC [spProcedimiento131] '" & codempresa & "', @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            ' Clearing right after execution lets the next statement add @camp1 and the others
            ' again without a duplicate-name clash.
            Sql.Parameters.Clear()

            If recSet.HasRows Then
                recSet.Read()
                e_fe = recSet(0)
                nfe = recSet(1)
                e_fe_2 = recSet(2)

            End If
            recSet.Close()
            datConnection.Close()

            Me.Cursor = Cursors.Default
            Me.Text = titulo

        End If

        ' These two messages are informational only; execution continues past them.
        If nfe <> "N" Then
            MessageBox.Show(nfe)
        End If

        If e_fe_2 <> "N" Then
            MessageBox.Show(e_fe_2)
        End If

        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Verificando que las facturas existan......"

        conexionppal()

        ' An invoice row sets e_fe only while it is still "N", so the first value other than "N"
        ' is kept and decides the block at the e_fe check below. Rows with no result leave the previous value.
        For i As Integer = 1 To rLbx_2.Items.Count
            ' Columns 1 and 7 of each list row are the lookup keys sent to the procedure.
            c1 = rLbx_2.Items(i - 1).SubItems(1).Text
            c2 = rLbx_2.Items(i - 1).SubItems(7).Text

            Sql.CommandText = "EXEC [spProcedimiento132] '" & codempresa & "', @camp1, @camp2, @camp3"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c2
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c1
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            Sql.Parameters.Clear()

            If recSet.HasRows Then
                recSet.Read()
                If e_fe = "N" Then e_fe = recSet(0)
            End If
            recSet.Close()
        Next i

        datConnection.Close()

        Me.Cursor = Cursors.Default
        Me.Text = titulo

        ' An empty list is rejected here, after the lookup loop above has run zero times.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' A True result from validacionSQL stops the save and puts focus back on the field that
        ' was checked.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If


        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If


        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If

        ' The combo is only required while it is visible.
        If CB_51.Text = "" And CB_51.Visible = True Then
            CB_51.Focus()
            MsgBox(aviso9 & " " & rLb_51.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' A message from the readiness or invoice checks aborts the save before anything is
        ' written, with TB_14 appended to the text.
        If e_fe <> "N" Then
            MsgBox(e_fe & TB_14.Text, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' This connection stays open through the confirmed branch. The two writing branches close
        ' it themselves, and the check after the branch closes it otherwise, for example when the
        ' user answers No.
        conexionppal()

        ' Whether a header already has DOC_COMP equal to TextBox52 decides the branch below:
        ' modific "SI" means an existing note, "NO" means a new one.
        Sql.CommandText = _
        "Select DOCUMENT,FORMA_PAGO,BANK from [cr_table9] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CysaRio")

        Else
            modific = "NO"
        End If

        recSet.Close()

        ' Making the second button the default means pressing Enter answers No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2

        If rChB_1.Checked = True Then
            Mensaje = aviso14 & aviso35
        Else
            Mensaje = aviso14 & aviso36
        End If

        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = vbYes Then

            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"

            ' The next note number is the highest DOC_COMP plus one. An empty table gives IsNull 0
            ' and so number 1; a maximum of 57 gives 58.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table9] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            recSet.Read()

            consec = recSet(0) + 1

            recSet.Close()

            If modific = "NO" Then


                Me.Text = ".......INSERTING DATA TABLA9......"
                ' Header amounts are formatted with the invariant culture, so 1234.5 is written as
                ' 1234.5 and not 1234,5 under a comma-decimal locale. PLATAFORMA_VERSION is "W_"
                ' plus the last 8 characters of av_40: for a 20-character av_40, Mid starts at 13.
                ' If av_40 is shorter than 8 characters, Mid raises an error, which goes to
                ' manejaerror.
                Sql.CommandText = "insert into [cr_table9] (DOC_COMP, COMPANY, [OBSERV], BANK, TOTAL_NC, IVA," &
                                  "FORMA_PAGO,CLIENTE, RESPONSECODE, USUARIO, PLATAFORMA_VERSION, DCTO, CustomizationID) " &
                                  "values(" & consec & ", '" & codempresa & "', @camp1, @camp3, " & pagtotal.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & porc_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) &
                                  ", @camp4, @camp5, '" & response_code_nc & "', '" &
                                  usuario & "', '" & "W_" & Mid(av_40, Len(av_40) - 7, 8) & "', " & val10_dcto.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp6)"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                ' If(x, "") stores an empty string when the variable is Nothing.
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = If(NumForma_pago, "")
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = If(CodCliente, "")
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = If(custo_ID, "")
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Sql.Parameters.Clear()
                recSet.Close()


                Me.Text = ".......CONSULTING CONSEC......"

                ' The highest DOCUMENT for the company is read after the insert and used as the
                ' key that ties each detail row to the header.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table9] Where COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                recSet.Read()

                consec_id = recSet(0)
                recSet.Close()

                ' One detail row per list item. The loop counter i is stored as ORDENPTOS, so rows
                ' keep their list order starting at 1.
                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    ' c2 is the item code with the company code in front, while c3 keeps the bare
                    ' code for the lookup below.
                    c2 = codempresa & rLbx_2.Items(i - 1).SubItems(2).Text
                    c3 = rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = rLbx_2.Items(i - 1).SubItems(6).Text
                    val4 = rLbx_2.Items(i - 1).SubItems(4).Text
                    val5 = rLbx_2.Items(i - 1).SubItems(5).Text

                    ' Lists with more than seven columns supply TIP_CONS and IVA_PTO from columns
                    ' 7 and 8. Otherwise they default to empty and 0.
                    If rLbx_2.Columns.Count > 7 Then
                        c4 = rLbx_2.Items(i - 1).SubItems(7).Text
                        val6 = rLbx_2.Items(i - 1).SubItems(8).Text
                    Else
                        c4 = ""
                        val6 = 0
                    End If


                    ' A zero in column 4 is replaced by the highest DOC_COMP of a non-annulled
                    ' cr_table16 document whose detail has PTO equal to c3, or by 0 when none
                    ' exists.
                    If val4 = 0 Then
                        Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = '" & codempresa & "' AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp1 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader

                        Sql.Parameters.Clear()

                        recSet.Read()
                        val4 = CDbl(recSet(0))
                        recSet.Close()
                    End If


                    Me.Text = ".......INSERTING DATA TABLA9DET......"
                    ' rte_fte and rte_iva are the same for every row of the note. Only the row's
                    ' own values, codes and position change.
                    Sql.CommandText = "insert into [cr_table9det] (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS, ORDENPTOS, IVA_PTO) " &
                                  "values(" & consec_id & ", '" & codempresa & "', @camp1, @camp2, " & val1.ToString & ", " & rte_fte.ToString &
                                  ", " & rte_iva.ToString & "," & val4.ToString & ", " & val5.ToString & ", @camp3, " & i.ToString & ", " & val6.ToString & ")"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c4
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader

                    Sql.Parameters.Clear()

                    recSet.Close()

                Next

                mensajefin = aviso20 & consec.ToString

                ' Electronic sending happens after all detail rows are written and uses consec,
                ' which still holds the number just saved.
                If hab_Pos_m_fe = "S" Then
                    fact_elect_nc()
                End If

                datConnection.Close()


                ' The print dialog receives the saved number before consec is incremented; tip_doc
                ' "3" is passed with it.
                DIALOGO1.doc_a_imp = consec
                DIALOGO1.tip_doc = "3"
                DIALOGO1.tipo_ambiente = tipo_ambiente
                DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                DIALOGO1.Show()

                consec += 1

            ElseIf modific = "SI" And modificando = "" Then  'si es una modificacion a un pedi enviado

                ' An existing note found while modificando is empty writes nothing and only sets
                ' the message shown below.
                mensajefin = av_335

            ElseIf modific = "SI" And modificando = "S" Then

                ' Overwrites the header found by DOC_COMP equal to TextBox52. It sets ESTADO_CUFE
                ' back to '1' and records the modifying user, version and server time.
                Me.Text = ".......UPDATING DATA TABLE9......"

                Sql.CommandText = "Update [cr_table9] Set [OBSERV] = @camp1, TOTAL_NC = " & pagtotal.ToString & ", BANK = @camp3" &
                                " , FORMA_PAGO = @camp4, IVA = " & porc_iva.ToString & ", CLIENTE = @camp5, RESPONSECODE = '" & response_code_nc &
                                "', ESTADO_CUFE = '1', USER_MODIF = '" & usuario & "', P_VERS_MODIF = '" & "W_" & Mid(av_40, Len(av_40) - 7, 8) & "', NOW_MODIFI = getdate(), " & "DCTO = " & val10_dcto.ToString & ", CustomizationID = @camp6" &
                                 " WHERE DOC_COMP = @camp2 AND COMPANY = '" & codempresa & "'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = If(NumBanco, "")
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = If(NumForma_pago, "")
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = If(CodCliente, "")
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = If(custo_ID, "")
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Sql.Parameters.Clear()

                recSet.Close()

                ' Removes every detail row of the document in consec_id. The loop below then
                ' rebuilds the rows from the current list.
                Sql.CommandText = "Delete from [cr_table9det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                recSet.Close()


                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = codempresa & rLbx_2.Items(i - 1).SubItems(2).Text
                    c3 = rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = rLbx_2.Items(i - 1).SubItems(6).Text
                    val4 = rLbx_2.Items(i - 1).SubItems(4).Text
                    val5 = rLbx_2.Items(i - 1).SubItems(5).Text

                    If rLbx_2.Columns.Count > 7 Then
                        c4 = rLbx_2.Items(i - 1).SubItems(7).Text
                        val6 = rLbx_2.Items(i - 1).SubItems(8).Text
                    Else
                        c4 = ""
                        val6 = 0
                    End If

                    If val4 = 0 Then
                        Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = '" & codempresa & "' AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp1 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader

                        Sql.Parameters.Clear()

                        recSet.Read()
                        val4 = CDbl(recSet(0))
                        recSet.Close()
                    End If

                    ' A row with an empty invoice takes the invoice of the first list row.
                    If c1 = "" Then
                        c1 = Me.rLbx_2.Items(0).SubItems(1).Text
                    End If

                    Me.Text = ".......INSERTING DATA TABLA9DET......"
                    Sql.CommandText = "insert into [cr_table9det] (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS, ORDENPTOS, IVA_PTO) " &
                                  "values(" & consec_id & ", '" & codempresa & "', @camp1, @camp2, " & val1.ToString & ", " & rte_fte.ToString &
                                  ", " & rte_iva.ToString & "," & val4.ToString & ", " & val5.ToString & ", @camp3, " & i.ToString & ", " & val6.ToString & ")"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c4
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader

                    Sql.Parameters.Clear()

                    recSet.Close()

                Next

                datConnection.Close()


                mensajefin = aviso19 & TextBox52.Text

            End If
            ' The closing message is shown only on the two existing-note paths. A new note ends
            ' with the print dialog instead.
            If modific = "SI" Then
                MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Clears the form only after a confirmed save attempt. Answering No leaves the entered
            ' data in place.
            limpiar()

        End If

        ' Closes the connection on paths that left it open, such as a No answer or the branch that
        ' writes nothing.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        Me.Cursor = Cursors.Default

        Me.Text = titulo

        Exit Sub

' Error exit for the whole save. It resets UI state and shared database objects so the next call
' starts with a fresh command and connection.
manejaerror:
        Me.Cursor = Cursors.Default

        Me.Text = titulo

        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)


        Exit Sub

    End Sub
    ''' <summary>
    ''' Sends the current document number to the electronic-invoicing service through
    ''' GeneraXmlData.consultar_POS_MOBILE and shows the reply. The arguments match fact_elect_nc
    ''' except for the operation code "Fe0002", and this method has no error handler.
    ''' </summary>
    Private Sub fact_elect_nde()

        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim respuesta As String


        Dim tipo_doc As String = CB_39.Text
        ' consec is turned into a string implicitly for the service call.
        Dim num_doc As String = consec
        Dim documentSend As String = ""
        Dim url As String = ""
        documentSend = "http://203.0.113.10/servicio/ServicioWeb_FE.asmx"

        ' A tipo_ambiente of "0" keeps the first service address; any other value switches to the
        ' second service and its base address. The call is otherwise identical.
        If tipo_ambiente <> "0" Then
            documentSend = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            url = "http://203.0.113.10/webService_21/"
            respuesta = xml.consultar_POS_MOBILE(codempresa, tipo_doc, num_doc, "nada", "nada", "nada", "crea_firma_y _manda", "<SERVICE_KEY>", Swb, "Fe0002", documentSend, "tomaURLdelSW", url)
            MsgBox(respuesta)
        Else
            url = "http://203.0.113.10/"
            respuesta = xml.consultar_POS_MOBILE(codempresa, tipo_doc, num_doc, "nada", "nada", "nada", "crea_firma_y _manda", "<SERVICE_KEY>", Swb, "Fe0002", documentSend, "tomaURLdelSW", url)
            MsgBox(respuesta)
        End If


        'FIN FACTURA ELECTRONICA
    End Sub
    ''' <summary>
    ''' Called by sav_NC after a new note's detail rows are saved. It passes company, the document
    ''' type from CB_39 and the number in consec with operation code "Fe0001", then shows the reply.
    ''' On error, its handler closes the shared reader and connection and returns normally, so
    ''' sav_NC goes on to open the print dialog.
    ''' </summary>
    Private Sub fact_elect_nc()

        On Error GoTo manejaerror

        Dim respuesta As String


        ' The caption is not restored here; sav_NC sets it back at the end of the save.
        Me.Text = "POS Mobile Facturación Electrónica Generando xml de la Nota Crédito..."

        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData


        Dim tipo_doc As String = CB_39.Text
        Dim num_doc As String = consec
        Dim documentSend As String = ""
        Dim url As String = ""
        documentSend = "http://203.0.113.10/servicio/ServicioWeb_FE.asmx"

        If tipo_ambiente <> "0" Then
            documentSend = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            url = "http://203.0.113.10/webService_21/"
            respuesta = xml.consultar_POS_MOBILE(codempresa, tipo_doc, num_doc, "nada", "nada", "nada", "crea_firma_y _manda", "<SERVICE_KEY>", Swb, "Fe0001", documentSend, "tomaURLdelSW", url)
            MsgBox(respuesta)
        Else
            url = "http://203.0.113.10/"
            respuesta = xml.consultar_POS_MOBILE(codempresa, tipo_doc, num_doc, "nada", "nada", "nada", "crea_firma_y _manda", "<SERVICE_KEY>", Swb, "Fe0001", documentSend, "tomaURLdelSW", url)
            MsgBox(respuesta)
        End If

        Exit Sub
manejaerror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        Exit Sub

        'FIN FACTURA ELECTRONICA
    End Sub

End Class
