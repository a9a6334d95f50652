' Saves an electronic debit note together with its detail lines, and provides helpers for offline
' synchronisation, loading bank and period fields, and screening text for forbidden keywords.
' sav_NDE checks the invoicing status and each listed invoice through stored procedures, validates
' the inputs, and asks for confirmation. It then either inserts a new header with a computed
' consecutive or updates an existing one, replacing its detail rows. The form-level Sql command,
' recSet reader and datConnection are shared by every step, so each query clears its parameters
' and closes its reader before the next one reuses them. Option Compare Text makes the string
' equality tests here case-insensitive.
Option Compare Text
Imports generaxml_data.facturaDIAN
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.IO.StringReader
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Forwards the 24 string fields, Swb, a client code, the service address and its namespace to
    ''' GeneraXmlData.sincroniza_off_line, and returns that call's integer result through the
    ''' function name.
    ''' </summary>
    Private Function sic_off_line(ByVal camp2_ofl As String, ByVal camp3_ofl As String, ByVal camp4_ofl As String, ByVal camp5_ofl As String, ByVal camp6_ofl As String,
                    ByVal camp7_ofl As String, ByVal camp8_ofl As String, ByVal camp9_ofl As String, ByVal camp10_ofl As String, ByVal camp11_ofl As String,
                   ByVal camp12_ofl As String, ByVal camp13_ofl As String, ByVal camp14_ofl As String, ByVal camp15_ofl As String, ByVal camp16_ofl As String,
                   ByVal camp17_ofl As String, ByVal camp18_ofl As String, ByVal camp19_ofl As String, ByVal camp20_ofl As String, ByVal camp21_ofl As String,
                   ByVal camp22_ofl As String, ByVal camp23_ofl As String, ByVal camp24_ofl As String, ByVal camp25_ofl As String) As Integer
        Dim objperfil As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim base_datos As String = CB_39.Text
        Dim mensaje As String
        Dim conse As String = consec
        Dim direc_url_servidor_ws As String = "http://sync-service.example/service/ServicioRes.asmx"
        sic_off_line = objperfil.sincroniza_off_line(camp2_ofl, camp3_ofl, camp4_ofl, camp5_ofl, camp6_ofl, camp7_ofl, camp8_ofl,
                                                     camp9_ofl, camp10_ofl, camp11_ofl, camp12_ofl, camp13_ofl, camp14_ofl,
                                                     camp15_ofl, camp16_ofl, camp17_ofl, camp18_ofl, camp19_ofl, camp20_ofl,
                                                     camp21_ofl, camp22_ofl, camp23_ofl, camp24_ofl, camp25_ofl, Swb, "YOUR_CLIENT_CODE", direc_url_servidor_ws, "http://sync-service.example/")
    End Function
    ''' <summary>
    ''' Loads the bank list only when the payment label reads BANCO in any letter case, and shows
    ''' any non-empty error text that cargar_bancos returns. It then stamps today's date into TB_4
    ''' and fecha_pago and writes the current period into TB_2.
    ''' </summary>
    Private Sub combPagoPrestamo()
        If rLb_30.Text = "BANCO" Then
            Dim mensaje As String
            mensaje = cargar_bancos(codempresa, usuario)
            If mensaje <> "" Then
                MessageBox.Show(mensaje, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        fecha_pago = Date.Now
        Dim peri As String
        ' The month is not zero-padded, so month 3 yields a suffix of _3, not _03.
        peri = Year(Date.Today).ToString + "_" + Month(Date.Today).ToString
        TB_2.Text = peri

    End Sub
    ''' <summary>
    ''' Does the same bank loading and period setup as combPagoPrestamo, but leaves the payment date
    ''' fields untouched.
    ''' </summary>
    Private Sub combPrestamo()
        If rLb_30.Text = "BANCO" Then
            Dim mensaje As String
            mensaje = cargar_bancos(codempresa, usuario)
            If mensaje <> "" Then
                MessageBox.Show(mensaje, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        Dim peri As String
        peri = Year(Date.Today).ToString + "_" + Month(Date.Today).ToString
        TB_2.Text = peri

    End Sub
    ''' <summary>
    ''' Upper-cases name and returns True after showing mensaje if the text contains any of the
    ''' keyword fields or any of the characters &gt; &lt; &amp; ' !. Otherwise it returns False
    ''' without a message. Callers treat True as "stop and refocus the field".
    ''' </summary>
    Public Function validacionSQL(ByVal name As String, ByVal mensaje As String)
        If InStr(1, UCase(name), delete) > 0 _
        Or InStr(1, UCase(name), insert) > 0 _
        Or InStr(1, UCase(name), update_1) > 0 _
        Or InStr(1, UCase(name), back) > 0 _
        Or InStr(1, UCase(name), select_1) > 0 _
        Or InStr(1, UCase(name), drop_1) > 0 _
        Or (InStr(1, UCase(name), ">") > 0) _
        Or (InStr(1, UCase(name), "<") > 0) _
        Or (InStr(1, UCase(name), "&") > 0) _
        Or (InStr(1, UCase(name), "'") > 0) _
        Or (InStr(1, UCase(name), "!") > 0) _
        Or InStr(1, UCase(name), truncate_1) > 0 _
        Or InStr(1, UCase(name), replace_1) > 0 Then
            MessageBox.Show(mensaje)
            validacionSQL = True
        Else
            validacionSQL = False
        End If
    End Function
    ''' <summary>
    ''' Runs the whole save for a debit note: status checks, validation, confirmation, then an
    ''' insert or an update of header and detail rows, then electronic invoicing and printing.
    ''' </summary>
    Private Sub sav_NDE()
        Dim facturado As String = "N"
        Dim msj As String = "N"
        Dim msjrecep As String = "N"
        ' Any runtime error jumps to sale, which restores the cursor and title, clears parameters,
        ' closes the reader and connection, and shows the error text.
        On Error GoTo sale
        ' The response code is the combo index plus one, so the first entry gives 1 and no
        ' selection gives 0.
        response_code_nc = CB_51.SelectedIndex + 1
        ' The title is saved so it can be restored after the progress messages written into
        ' Me.Text.
        titulo = Me.Text
        ' Only with electronic invoicing enabled does spProcedimiento131 run. Its first row gives
        ' a blocking status, a message and a reception message, where "N" means nothing to report.
        If hab_Pos_m_fe = "S" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la facturación electrónica......"
            conexionppal()
            Sql.CommandText =
            "EXEC [spProcedimiento131] @camp1, @camp2, @camp3"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' With no rows returned, all three values keep their "N" defaults.
            If recSet.HasRows Then
                recSet.Read()
                facturado = recSet(0)
                msj = recSet(1)
                msjrecep = recSet(2)
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' These two messages are informational only; the save goes on, and only facturado can stop
        ' it later.
        If msj <> "N" Then
            MessageBox.Show(msj)
        End If
        If msjrecep <> "N" Then
            MessageBox.Show(msjrecep)
        End If
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Verificando que las facturas existan......"
        conexionppal()
        ' p is the row count plus one, so the loop runs once per list row and not at all for an
        ' empty list.
        Dim p As Integer = rLbx_2.Items.Count + 1
        For i = 1 To p - 1 Step 1
            ' Each row's subitems 1 and 7 are checked by spProcedimiento132 for the company and
            ' Lb_12.
            c1 = Me.rLbx_2.Items(i - 1).SubItems(1).Text
            c2 = Me.rLbx_2.Items(i - 1).SubItems(7).Text
            Sql.CommandText =
            "EXEC [spProcedimiento132] @camp1, @camp2, @camp3, @camp4"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                ' facturado keeps the first blocking result returned.
                If facturado = "N" Then facturado = recSet(0)
            End If
            recSet.Close()
        Next
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' An empty list is rejected here, after the verification loop has run zero times.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The three free-text fields are screened in order; the first hit focuses that field and
        ' aborts the save.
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
        ' CB_51 is required only while it is visible.
        If CB_51.Text = "" And CB_51.Visible = True Then
            CB_51.Focus()
            MsgBox(aviso9 + " " + rLb_51.Text + " " + aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A status other than "N", from either stored procedure, blocks the save and shows that
        ' status followed by TB_14.
        If facturado <> "N" Then
            MsgBox(facturado + TB_14.Text, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' If a header already exists with the number in TextBox52, modific becomes "SI" and later
        ' steps modify the note instead of creating one.
        conexionppal()
        Sql.CommandText =
            "Select DOCUMENT,FORMA_PAGO,BANK from [cr_table34] Where DOC_COMP = @camp1" &
            " AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()
        ' vbDefaultButton2 makes No the default, so pressing Enter does not save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14 + aviso36
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUNNING QUERY CONSEC......"
            ' The consecutive is the company's highest DOC_COMP plus one. For example, a maximum
            ' of 57 gives 58, and a company with no notes gets IsNull 0, so 1. This runs in every
            ' branch, so consec is always refreshed here.
            Sql.CommandText =
                "Select IsNull(Max(DOC_COMP),0) as total from [cr_table34] Where COMPANY = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()
            ' New note: insert the header, read back its DOCUMENT key, then insert one detail row
            ' per list row.
            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA NOTA DÉBITO ELECTRÓNICA......"
                ' PLATAFORMA_VERSION is "W_" plus the last eight characters of av_40. For a
                ' 20-character value, Mid starts at 13 and takes characters 13 to 20. RTE_ICA is
                ' written as 0.
                Sql.CommandText =
                "insert into [cr_table34] (DOC_COMP, COMPANY, [OBSERV]," &
                " BANK, TOTAL_ND, IVA,FORMA_PAGO,CLIENTE, [USER], PLATAFORMA_VERSION," &
                " RESPONSECODE, RTE_ICA, CustomizationID) values(" _
                & consec & ", @camp2, @camp1, @camp3, " _
                & pagtotal.ToString & ", " & porc_iva.ToString & ", @camp4, @camp5, @camp6, '" & "W_" & Mid(av_40, Len(av_40) - 7, 8) & "', @camp7, '" & 0.ToString & "', @camp8)"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = NumForma_pago
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CodCliente
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = response_code_nc
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = custo_ID
                Sql.Connection = datConnection
                ' ExecuteReader also runs the non-query statements; the reader is closed at once
                ' so the shared command and connection can take the next statement.
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Me.Text = ".......CONSULTING CONSEC......"
                ' The company's highest DOCUMENT is read back as the key of the header just
                ' inserted, and every detail row below is written under it.
                Sql.CommandText =
                    "Select IsNull(Max(DOCUMENT),0) from [cr_table34] Where COMPANY = @camp1"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()
                ' Per row: subitem 1 becomes FACTURA, and subitem 2 prefixed with the company code
                ' becomes PTO. Subitems 6, 4 and 5 become VR_1, VR_4 and VR_5. Subitem 7 becomes
                ' TIP_CONS only when the list has more than seven columns.
                Dim n As Integer = rLbx_2.Items.Count
                For i = 1 To n Step 1
                    c1 = Me.rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = codempresa & Me.rLbx_2.Items(i - 1).SubItems(2).Text
                    c3 = Me.rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = Me.rLbx_2.Items(i - 1).SubItems(6).Text
                    val4 = Me.rLbx_2.Items(i - 1).SubItems(4).Text
                    val5 = Me.rLbx_2.Items(i - 1).SubItems(5).Text
                    If rLbx_2.Columns.Count > 7 Then
                        c4 = Me.rLbx_2.Items(i - 1).SubItems(7).Text
                    Else
                        c4 = ""
                    End If

                    ' A zero VR_4 is replaced by the highest DOC_COMP of non-annulled notes having
                    ' a detail whose PTO equals the raw subitem 2; the value stays 0 if none
                    ' match.
                    If val4 = 0 Then
                        Sql.CommandText =
                        "SELECT ISNULL(MAX(A34.DOC_COMP),0) FROM cr_table34 A34, cr_table34det B34 " &
                        "whEre A34.COMPANY = @camp1 AND A34.DOCUMENT = B34.DOCUMENT AND B34.PTO = @camp2 " &
                        "AND B34.COMPANY = A34.COMPANY AND (A34.ANNUL IS NULL OR A34.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        val4 = recSet(0)
                        recSet.Close()
                    End If
                    Me.Text = ".......INSERTING DATA DETALLE EN NOTA DÉBITO ELECTRÓNICA......"

                    ' Values go in with the invariant culture so the decimal separator is always a
                    ' point. Under a comma culture 1234.5 would become 1234,5 and split into two
                    ' SQL values. rte_fte and rte_iva are the same for every row.
                    Sql.CommandText =
                        "insert into [cr_table34det] (DOCUMENT, COMPANY, FACTURA, PTO," &
                        " VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS) values(" _
                        & consec_id & ", @camp1, @camp2, @camp3, " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_fte.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c4
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                ' This message is only shown when modific is "SI", so for a new note it is not
                ' displayed here.
                mensajefin = aviso20 + consec.ToString
                ' Electronic invoicing runs while the connection is still open, and only when it
                ' is enabled.
                If hab_Pos_m_fe = "S" Then
                    fact_elect_nde()
                End If
                datConnection.Close()
                ' The print dialog receives the saved consecutive, document type "2" and the
                ' environment, and opens without blocking the form.
                DIALOGO1.doc_a_imp = consec
                DIALOGO1.tip_doc = "2"
                DIALOGO1.tipo_ambiente = tipo_ambiente
                DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                DIALOGO1.Show()

                ' consec is advanced only after the dialog has its value; the next save recomputes
                ' it from the table anyway.
                consec = consec + 1
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA Nota Débito Electrónica......"
                Sql.CommandText =
                 "Update [cr_table34] Set [OBSERV] = @camp1, TOTAL_ND = " & pagtotal.ToString & ", BANK = @camp3 , FORMA_PAGO = @camp4, IVA = " & porc_iva.ToString & ", CLIENTE = @camp5, RESPONSECODE = @camp6, CustomizationID = @camp7 WHERE DOC_COMP = @camp2 AND COMPANY = @camp8"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = NumForma_pago
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CodCliente
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = response_code_nc
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = custo_ID
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                ' DOCUMENT is compared against consec_id as quoted text.
                Sql.CommandText =
                    "Delete from [cr_table34det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = @camp1"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Dim d As Integer = rLbx_2.Items.Count
                For i = 1 To d Step 1
                    c1 = Me.rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = codempresa & Me.rLbx_2.Items(i - 1).SubItems(2).Text
                    c3 = Me.rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = Me.rLbx_2.Items(i - 1).SubItems(6).Text
                    val4 = Me.rLbx_2.Items(i - 1).SubItems(4).Text
                    val5 = Me.rLbx_2.Items(i - 1).SubItems(5).Text
                    If rLbx_2.Columns.Count > 7 Then
                        c4 = Me.rLbx_2.Items(i - 1).SubItems(7).Text
                    Else
                        c4 = ""
                    End If
                    If val4 = 0 Then
                        Sql.CommandText =
                        "SELECT ISNULL(MAX(A34.DOC_COMP),0) FROM cr_table34 A34, cr_table34det B34 " &
                        "WHERE A34.COMPANY = @camp1 AND A34.DOCUMENT = B34.DOCUMENT AND B34.PTO = @camp2 " &
                        "AND B34.COMPANY = A34.COMPANY AND (A34.ANNUL IS NULL OR A34.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        val4 = recSet(0)
                        recSet.Close()
                    End If
                    ' A row with an empty invoice number takes the first row's invoice number.
                    If c1 = "" Then
                        c1 = Me.rLbx_2.Items(0).SubItems(1).Text
                    End If
                    Me.Text = ".......INSERTING DATA DETALLES De La Nota Débito Electrónica......"
                    Sql.CommandText =
                        "insert into [cr_table34det] (DOCUMENT, COMPANY, FACTURA, PTO," &
                        " VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS) values(" _
                        & consec_id & ", @camp1, @camp2, @camp3, " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_fte.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c4
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                datConnection.Close()
                mensajefin = aviso19 + TextBox52.Text
            End If
            ' The closing message box appears only in the two modify cases.
            If modific = "SI" Then
                MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The form is cleared after any confirmed save path, including the av_335 case where
            ' nothing was written.
            limpiar()
        End If
        ' This closes the connection left open by the existence check when the user answers No, or
        ' by the av_335 branch.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
' Error exit: undoes the UI and data-access state the normal path would have reset, so the shared
' command, reader and connection are reusable on the next save.
sale:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub
End Class
