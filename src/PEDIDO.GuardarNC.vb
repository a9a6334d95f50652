' Saves a credit note from this form into cr_table9 (header) and cr_table9det (one row per invoice
' line in rLbx_2), either as a new document or by rewriting an existing one. When hab_Pos_m_fe is
' "S", sav_NC first runs two stored-procedure checks, and after a new insert it calls
' fact_elect_nc to send the note through GeneraXmlData. All methods share the form-level Sql
' command, datConnection and recSet, so each query adds its parameters, executes, clears the
' parameters and closes the reader before the next one. consec and consec_id carry the new
' document number and header id between the steps. Option Compare Text makes the flag comparisons
' such as "N" and "SI" case-insensitive.
Option Compare Text
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Globalization
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Logging
Imports textboxAutoExplicativoVB.Class1
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the checks, validates the inputs, asks for confirmation and then writes the note. The
    ''' value of modific picks the path: "NO" inserts a new header and its lines. "SI" together with
    ''' modificando "S" updates the header and replaces its lines. "SI" with modificando empty only
    ''' sets a message.
    ''' </summary>
    Private Sub sav_NC()
        Dim myantipre As String
        Dim mypre As String
        Dim mypos As String
        ' "N" means "nothing to report". When hab_Pos_m_fe is not "S", none of these change and no
        ' check message is shown.
        myantipre = "N"
        mypre = "N"
        mypos = "N"
        ' Any runtime error from here on jumps to e22. That handler restores the cursor and
        ' caption and closes the reader and connection; nothing already written is undone.
        On Error GoTo e22
        ' One-based position of the chosen CB_51 item, stored later as RESPONSECODE. The third
        ' item gives "3", and no selection (-1) gives "0".
        response_code_nc = (CB_51.SelectedIndex + 1).ToString
        ' Keeps the form caption so it can be restored after the progress texts below.
        titulo = Me.Text
        If hab_Pos_m_fe = "S" Then
            Me.Cursor = Cursors.WaitCursor '-cursor en forma de reloj
            Me.Text = ".......Verificando Datos correctos para la facturación electrónica......"
            conexionppal()
            ' Only the first returned row is read: columns 0–2 become myantipre, mypre and mypos.
            Sql.CommandText = "EXEC [spProcedimiento131] @emp, @cod_doc, @lb12"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@cod_doc", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@lb12", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared after every execute because the same command object is reused
            ' with the same parameter names.
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                recSet.Read()
                myantipre = recSet.Item(0)
                mypre = recSet.Item(1)
                mypos = recSet.Item(2)
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default '-cursor en forma normal
            Me.Text = titulo
        End If
        ' mypre and mypos are only shown to the user; they do not stop the save. Only myantipre
        ' can block it.
        If mypre <> "N" Then
            MessageBox.Show(mypre)
        End If
        If mypos <> "N" Then
            MessageBox.Show(mypos)
        End If
        Me.Cursor = Cursors.WaitCursor '-cursor en forma de reloj
        Me.Text = ".......Verificando que las facturas existan......"
        'verificamos que las facturas a las que se hace nc existan
        conexionppal()
        ' Each invoice row is checked separately. myantipre keeps the first value other than "N",
        ' and any such value stops the save further down.
        For wq As Integer = 1 To rLbx_2.Items.Count

            ' c1 is the invoice from column 1. c2 comes from column 7 only when the list has more
            ' than seven columns.
            c1 = rLbx_2.Items.Item(wq - 1).SubItems(1).Text
            If rLbx_2.Columns.Count > 7 Then c2 = rLbx_2.Items.Item(wq - 1).SubItems(7).Text Else c2 = ""
            Sql.CommandText = "EXEC [spProcedimiento132] @emp, @c2, @lb12, @c1"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@c2", SqlDbType.VarChar).Value = c2
            Sql.Parameters.Add("@lb12", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@c1", SqlDbType.VarChar).Value = c1
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                recSet.Read()
                If myantipre = "N" Then myantipre = recSet.Item(0)
            End If
            recSet.Close()
        Next wq
        datConnection.Close()
        Me.Cursor = Cursors.Default '-cursor en forma normal
        Me.Text = titulo
        ' The checks run in order, and the first one that fails ends the save. With an empty list
        ' only av_105 is shown and nothing is written.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
        ElseIf validacionSQL(Trim(tB_10.Text), av_154) = True Then
            tB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(textbox52.Text, av_154) = True Then
            tExtBox52.Focus()
            Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        ElseIf CB_51.Text = "" And CB_51.Visible = True Then
            CB_51.Focus()
            MsgBox(aviso9 & " " & rLb_51.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        Else
            ' This is the last gate before any write: a check message is shown with tB_14's text
            ' appended, and the method returns.
            If myantipre <> "N" Then
                MsgBox(myantipre & tB_14.Text, MsgBoxStyle.Critical)
                Return
            End If
            conexionppal()
            ' A header already stored with DOC_COMP equal to TextBox52 turns the save into a
            ' modification (modific "SI").
            Sql.CommandText = "Select DOCUMENT,FORMA_PAGO,BANK from [cr_table9] Where DOC_COMP = @camp1 AND COMPANY = @emp"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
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
            ' Yes/No prompt with No as the default button. The wording depends on rChB_1.
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            If rChB_1.Checked = True Then
                Mensaje = aviso14 & aviso35
            Else
                Mensaje = aviso14 & aviso36
            End If
            Título = aviso13
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            ' Any answer but Yes skips every write and leaves the form as it is, because limpiar
            ' is also inside this block.
            If Respuesta = vbYes Then
                titulo = Me.Text
                Me.Cursor = Cursors.WaitCursor '-cursor en forma de reloj
                Me.Text = ".......RUN QUERY CONSEC......"
                ' The next document number is the highest DOC_COMP for the company plus one. With
                ' no rows IsNull gives 0, so the first note is 1; if the maximum is 41, consec
                ' becomes 42.
                Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table9] Where COMPANY = @emp"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec = recSet.Item(0) + 1
                recSet.Close()
                If modific = "NO" Then
                    Me.Text = ".......INSERTING DATA TABLA9......"
                    ' Numeric values are placed in the SQL text with InvariantCulture, so the
                    ' decimal separator is always a point whatever the regional settings. For
                    ' example, 1234.5 is written as 1234.5, not 1234,5. Text values go in as
                    ' parameters.
                    Sql.CommandText = "insert into [cr_table9] (DOC_COMP, COMPANY, [OBSERV], BANK, TOTAL_NC, IVA,FORMA_PAGO,CLIENTE, RESPONSECODE, USUARIO, PLATAFORMA_VERSION, DCTO, CustomizationID) values(" & consec & ", @emp, " &
                                                               "@camp1, @camp3, " & pagtotal.ToString(CultureInfo.InvariantCulture) & ", " & porc_iva.ToString(CultureInfo.InvariantCulture) & ", @forma, @cliente, @respcode, @usuario, @plataforma, " & val10_dcto.ToString(CultureInfo.InvariantCulture) & ", @custo)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(tB_10.Text)
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@forma", SqlDbType.VarChar).Value = NumForma_pago
                    Sql.Parameters.Add("@cliente", SqlDbType.VarChar).Value = CodCliente
                    Sql.Parameters.Add("@respcode", SqlDbType.VarChar).Value = response_code_nc
                    Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                    ' "W_" followed by the last eight characters of av_40: Mid starts at Len-7 and
                    ' takes 8. A 20-character value gives characters 13 to 20. If av_40 is shorter
                    ' than eight characters, Mid gets a start below 1 and raises an error, which
                    ' goes to e22.
                    Sql.Parameters.Add("@plataforma", SqlDbType.VarChar).Value = "W_" & Mid(av_40, (Len(av_40) - 7), 8)
                    Sql.Parameters.Add("@custo", SqlDbType.VarChar).Value = custo_ID
                    Sql.Connection = datConnection
                    ' The reader is closed right away so the same connection can run the next
                    ' command.
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    Me.Text = ".......CONSULTING CONSEC......"
                    ' The highest DOCUMENT for the company with this DOC_COMP and user, read right
                    ' after the insert, is taken as the new header's id. Every line inserted below
                    ' is linked to the header through this value.
                    Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table9] Where COMPANY = @emp AND DOC_COMP = @consec AND USUARIO = @usuario"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@consec", SqlDbType.Int).Value = CInt(consec)
                    Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()
                    consec_id = recSet.Item(0)
                    recSet.Close()

                    ' wq counts from 1, and it is stored as ORDENPTOS so the detail rows keep the
                    ' list order.
                    For wq As Integer = 1 To rLbx_2.Items.Count

                        c1 = rLbx_2.Items.Item(wq - 1).SubItems(1).Text
                        ' PTO is the company code followed by column 2, while c3 keeps column 2
                        ' alone for the lookup below. With company "01" and column "A5", c2 is
                        ' "01A5" and c3 is "A5".
                        c2 = codempresa & rLbx_2.Items.Item(wq - 1).SubItems(2).Text
                        c3 = rLbx_2.Items.Item(wq - 1).SubItems(2).Text
                        val1 = rLbx_2.Items.Item(wq - 1).SubItems(6).Text
                        val4 = rLbx_2.Items.Item(wq - 1).SubItems(4).Text
                        val5 = rLbx_2.Items.Item(wq - 1).SubItems(5).Text
                        ' Lists with seven or fewer columns have no TIP_CONS or IVA_PTO data, so
                        ' those lines get "" and 0.
                        If rLbx_2.Columns.Count > 7 Then
                            c4 = rLbx_2.Items.Item(wq - 1).SubItems(7).Text
                            val6 = rLbx_2.Items.Item(wq - 1).SubItems(8).Text
                        Else
                            c4 = ""
                            val6 = 0
                        End If
                        ' A zero in column 4 is replaced by the highest DOC_COMP of a non-annulled
                        ' cr_table16 header that has a cr_table16det line whose PTO equals c3. If
                        ' there is none, the value stays 0.
                        If val4 = 0 Then
                            'en este caso las facturas no se iban a pagar en el 141(AUNQ MENTIRA XQ CUANDO ES DVTA SE HACE COMO SI VOLVIERA QUE NO ES IGUAL QUE EN LA 65 y 133 aq le colocamos el estado al punto de E)
                            Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) " &
                                                "FROM cr_table16 A16, cr_table16det B16 " &
                                                "whEre A16.company = @emp AND A16.DOCUMENT = " &
                                                    "B16.DOCUMENT AND B16.PTO = @c3 AND B16.COMPANY = A16.COMPANY AND " &
                                                    "(A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@c3", SqlDbType.VarChar).Value = c3
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Read()
                            val4 = recSet.Item(0)
                            recSet.Close()
                        End If
                        Me.Text = ".......INSERTING DATA TABLA9DET......"
                        ' VR_2 and VR_3 come from the form-level rte_fte and rte_iva, so every
                        ' line of one note gets the same two values.
                        Sql.CommandText = "insert into [cr_table9det] (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS, ORDENPTOS, IVA_PTO) values(" & consec_id & ", @emp, @c1, @c2, " & val1.ToString(CultureInfo.InvariantCulture) & ", " & rte_fte.ToString(CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(CultureInfo.InvariantCulture) & "," & val4.ToString(CultureInfo.InvariantCulture) & ", " & val5.ToString(CultureInfo.InvariantCulture) & ", @c4, " & wq.ToString & ", " & val6.ToString(CultureInfo.InvariantCulture) & ")"
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@c1", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@c2", SqlDbType.VarChar).Value = c2
                        Sql.Parameters.Add("@c4", SqlDbType.VarChar).Value = c4
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next wq
                    mensajefin = aviso20 & consec.ToString
                    ' This runs before the connection is closed and before consec is increased, so
                    ' fact_elect_nc sends the number that was just inserted.
                    If hab_Pos_m_fe = "S" Then
                        fact_elect_nc()
                    End If
                    datConnection.Close()
                    ' The print dialog gets the new DOC_COMP, document type "3" and the
                    ' environment flags, and opens without blocking this form.
                    DIALOGO1.doc_a_imp = consec         'digo que documento imprimir

                    DIALOGO1.tip_doc = "3"
                    DIALOGO1.tipo_ambiente = tipo_ambiente
                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                    DIALOGO1.Show()
                    ' Moves consec past the saved number. The next save still recomputes it from
                    ' Max(DOC_COMP).
                    consec = consec + 1
                ElseIf modific = "SI" And modificando = "" Then
                    mensajefin = av_335
                ElseIf modific = "SI" And modificando = "S" Then
                    Me.Text = ".......UPDATING DATA TABLE9......"
                    ' Overwrites the header found by TextBox52 and records the modifying user,
                    ' version and server time. ESTADO_CUFE is set back to '1'.
                    Sql.CommandText = "Update [cr_table9] Set [OBSERV] = @camp1, TOTAL_NC = " & pagtotal.ToString(CultureInfo.InvariantCulture) & ", BANK = @banco , FORMA_PAGO = @forma, IVA = " & porc_iva.ToString(CultureInfo.InvariantCulture) & ", CLIENTE = @cliente, RESPONSECODE = @respcode, ESTADO_CUFE = '1', USER_MODIF = @usuario, P_VERS_MODIF = @plataforma, NOW_MODIFI = getdate(), DCTO = " & val10_dcto.ToString(CultureInfo.InvariantCulture) & ", CustomizationID = @custo WHERE DOC_COMP = @camp2 AND COMPANY = @emp"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(tB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@banco", SqlDbType.VarChar).Value = NumBanco
                    Sql.Parameters.Add("@forma", SqlDbType.VarChar).Value = NumForma_pago
                    Sql.Parameters.Add("@cliente", SqlDbType.VarChar).Value = CodCliente
                    Sql.Parameters.Add("@respcode", SqlDbType.VarChar).Value = response_code_nc
                    Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@plataforma", SqlDbType.VarChar).Value = "W_" & Mid(av_40, (Len(av_40) - 7), 8)
                    Sql.Parameters.Add("@custo", SqlDbType.VarChar).Value = custo_ID
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' consec_id is not assigned on this path, so it must already hold this
                    ' header's DOCUMENT. The old lines are deleted and then rebuilt from the list
                    ' below.
                    Sql.CommandText = "Delete from [cr_table9det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = @emp"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    For wq As Integer = 1 To rLbx_2.Items.Count
                        c1 = rLbx_2.Items.Item(wq - 1).SubItems(1).Text
                        c2 = codempresa & rLbx_2.Items.Item(wq - 1).SubItems(2).Text
                        c3 = rLbx_2.Items.Item(wq - 1).SubItems(2).Text
                        val1 = rLbx_2.Items.Item(wq - 1).SubItems(6).Text
                        val4 = rLbx_2.Items.Item(wq - 1).SubItems(4).Text
                        val5 = rLbx_2.Items.Item(wq - 1).SubItems(5).Text
                        If rLbx_2.Columns.Count > 7 Then
                            c4 = rLbx_2.Items.Item(wq - 1).SubItems(7).Text
                            val6 = rLbx_2.Items.Item(wq - 1).SubItems(8).Text
                        Else
                            c4 = ""
                            val6 = 0
                        End If
                        If val4 = 0 Then
                            'en este caso las facturas no se iban a pagar en el 141(AUNQ MENTIRA XQ CUANDO ES DVTA SE HACE COMO SI VOLVIERA QUE NO ES IGUAL QUE EN LA 65 y 133 aq le colocamos el estado al punto de E)
                            Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) " &
                                                "FROM cr_table16 A16, cr_table16det B16 " &
                                                "whEre A16.company = @emp AND A16.DOCUMENT = " &
                                                    "B16.DOCUMENT AND B16.PTO = @c3 AND B16.COMPANY = A16.COMPANY AND " &
                                                    "(A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@c3", SqlDbType.VarChar).Value = c3
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Read()
                            val4 = recSet.Item(0)
                            recSet.Close()
                        End If
                        ' A row with no invoice takes the invoice of the first row. If the first
                        ' row is "F10" and row 3 is blank, row 3 is stored with "F10".
                        If c1 = "" Then
                            c1 = rLbx_2.Items.Item(0).SubItems(1).Text
                        End If
                        Me.Text = ".......INSERTING DATA TABLA9DET......"
                        Sql.CommandText = "insert into [cr_table9det] (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS, ORDENPTOS, IVA_PTO) values(" & consec_id & ", @emp, @c1, @c2, " & val1.ToString(CultureInfo.InvariantCulture) & ", " & rte_fte.ToString(CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(CultureInfo.InvariantCulture) & "," & val4.ToString(CultureInfo.InvariantCulture) & ", " & val5.ToString(CultureInfo.InvariantCulture) & ", @c4, " & wq.ToString & ", " & val6.ToString(CultureInfo.InvariantCulture) & ")"
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@c1", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@c2", SqlDbType.VarChar).Value = c2
                        Sql.Parameters.Add("@c4", SqlDbType.VarChar).Value = c4
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next wq
                    datConnection.Close()
                    ' The closing message names the modified document from TextBox52.
                    mensajefin = aviso19 & textbox52.Text
                End If
                ' Only the modification paths show mensajefin here; a new insert ends with the
                ' print dialog instead.
                If modific = "SI" Then
                    MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                ' Clears the form after any confirmed path, including the one that writes nothing.
                limpiar()
            End If
        End If
        ' Some paths leave the connection open, for example modific "SI" with modificando empty,
        ' so it is closed here.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default '-cursor en forma normal
        Me.Text = titulo
        ' Without this exit, normal completion would fall through into the error handler.
        Exit Sub
e22:
        Me.Cursor = Cursors.Default '-cursor en forma normal
        Me.Text = titulo
        Sql.Parameters.Clear()
        ' The reader may still be open if the error happened between ExecuteReader and Close.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Sends a document through GeneraXmlData with request code "Fe0002" and shows the service's
    ''' reply. It uses the same document type and current consec as fact_elect_nc, but it has no
    ''' error handler of its own and does not change the caption.
    ''' </summary>
    Private Sub fact_elect_nde()
        Dim cc As New generaxml_data.facturaDIAN.GeneraXmlData  '(esta linea usar siempre)
        Dim cod_doc As String = CB_39.Text ' "01"
        ' consec is converted to text as the document number to send.
        Dim num_doc As String = consec  ' "1000120"
        Dim nada As String = "nada"
        Dim response As String
        Dim url_WS_FE As String = "http://203.0.113.10/servicio/ServicioWeb_FE.asmx"
        ' A tipo_ambiente of "0" keeps the first service address and its base address. Any other
        ' value switches both to the second pair.
        If tipo_ambiente <> "0" Then ' habilita facturacion electronica en funcion de los valores de la tabla 20
            url_WS_FE = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            response = cc.consultar_POS_MOBILE(codempresa,
                           cod_doc, num_doc, nada, nada, nada, "crea_firma_y _manda", "YOUR_FE_SERVICE_KEY",
                            Swb, "Fe0002", url_WS_FE, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
            MsgBox(response)
        Else
            response = cc.consultar_POS_MOBILE(codempresa,
                                 cod_doc, num_doc, nada, nada, nada, "crea_firma_y _manda", "YOUR_FE_SERVICE_KEY",
                                 Swb, "Fe0002", url_WS_FE, "tomaURLdelSW", "http://203.0.113.10/")
            MsgBox(response)
        End If
    End Sub
    ''' <summary>
    ''' Sends the note just saved, identified by company, CB_39 and consec, through GeneraXmlData
    ''' with request code "Fe0001" and shows the reply. Errors are caught here in e77 instead of
    ''' reaching sav_NC's handler, so sav_NC goes on and still opens the print dialog.
    ''' </summary>
    Private Sub fact_elect_nc()
        On Error GoTo e77
        Me.Text = "POS Mobile Facturación Electrónica Generando xml de la Nota Crédito..."
        Dim cc As New generaxml_data.facturaDIAN.GeneraXmlData  '(esta linea usar siempre)
        Dim cod_doc As String = CB_39.Text ' "01"
        Dim num_doc As String = consec  ' "1000120"
        Dim nada As String = "nada"
        Dim response As String
        Dim url_WS_FE As String = "http://203.0.113.10/servicio/ServicioWeb_FE.asmx"
        ' The choice of service address works the same way as in fact_elect_nde.
        If tipo_ambiente <> "0" Then ' habilita facturacion electronica en funcion de los valores de la tabla 20
            url_WS_FE = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            response = cc.consultar_POS_MOBILE(codempresa,
                           cod_doc, num_doc, nada, nada, nada, "crea_firma_y _manda", "YOUR_FE_SERVICE_KEY",
                            Swb, "Fe0001", url_WS_FE, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
            MsgBox(response)
        Else
            response = cc.consultar_POS_MOBILE(codempresa,
                                 cod_doc, num_doc, nada, nada, nada, "crea_firma_y _manda", "YOUR_FE_SERVICE_KEY",
                                 Swb, "Fe0001", url_WS_FE, "tomaURLdelSW", "http://203.0.113.10/")
            MsgBox(response)
        End If
        ' Stops normal completion from running the cleanup in e77.
        Exit Sub
e77:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
