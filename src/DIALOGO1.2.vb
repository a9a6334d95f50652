' Option Compare Text makes every = and <> on strings in this form case-insensitive, so flags such
' as "S" or "s" and reply prefixes match in either case. The dialog finishes a sale held on
' PEDIDO: CBTf1 prints a ticket, CBTf2 prints a PDF for the document kind in tip_doc, and CBTf3
' only clears the order. With electronic documents on, a print button reads the document row from
' a stored procedure into the public fields. It then sends the document through GeneraXmlData when
' estado_cufe is "1", or for some other states asks for its status through solo_consulta_DIAN. The
' reply left in rpta_serv_DIAN and estado_cufe decides whether PEDIDO prints. Each database step
' calls conexionppal first and closes the module-level recSet and datConnection before the next
' step, because every step uses the one shared Sql command.
Option Compare Text

Public Class DIALOGO1
    Public doc_a_imp As Integer
    ''' <summary>
    ''' Only "S" (either case) turns on the electronic-document flow; any other value, including
    ''' Nothing, sends both print buttons straight to plain printing.
    ''' </summary>
    Public hab_Pos_m_fe As String
    ''' <summary>
    ''' Reply text from the electronic service; only its leading characters are tested. A reply
    ''' beginning "7200004" stops CBTf1 from printing, and one beginning "0" lets CBTf2 print. It is
    ''' not reset per click, so a path that makes no call tests the previous reply.
    ''' </summary>
    Public rpta_serv_DIAN As String
    ''' <summary>
    ''' Document kind code read by CBTf2_Click, solo_consulta_DIAN and crear_qr; the code handles
    ''' "1", "2", "3", "5", "6" and "7", and picks the procedure, column layout and send routine per
    ''' code.
    ''' </summary>
    Public tip_doc As String
    ''' <summary>
    ''' Scratch results of File.Exists checks on marker files; exists2 serves the payroll folder,
    ''' exists the invoice folder and the logo.
    ''' </summary>
    Public exists As Boolean
    Public exists2 As Boolean
    Public nit As String
    Public InvoiceNumber As String
    Public IsueDate As String
    Public IsueDate_QR As String
    Public username As String
    Public paswword_fe As String
    ''' <summary>
    ''' Document code read from the row and overwritten by the status query; on success it is
    ''' written back through the recording procedure.
    ''' </summary>
    Public cufe As String
    ''' <summary>
    ''' Status code from the document row or the status query. "1" triggers a send, "3" and "4"
    ''' trigger a status query in CBTf2, and "4" also prints without sending.
    ''' </summary>
    Public estado_cufe As String
    Public tipodoc As String
    ''' <summary>
    ''' Value passed to the recording procedure; it is only ever set to "4" here.
    ''' </summary>
    Public estado_fact_cysario As String
    Public doc_cliente As String
    Public ruta_fe As String
    ''' <summary>
    ''' Payload for the printed code, filled from Camp2 of the status query result and handed to
    ''' crear_qr when an electronic document is printed.
    ''' </summary>
    Public datos_QR As String
    Public base_valor As String
    Public iva_valor As String
    Public otros_imp As String
    Public total_valor As String
    Public name_of_xml As String
    Public Url_Dian As String
    ''' <summary>
    ''' When this equals "0", solo_consulta_DIAN makes no request and the debit and credit note
    ''' senders use the other endpoint. It is assigned only in CBTf2 for kinds 2, 3, 5, 6 and 7, so
    ''' CBTf1 sees whatever value the field already holds.
    ''' </summary>
    Public tipo_ambiente As String

    Public dirname As String
    Public startPath As String
    Public zipPath As String
    ''' <summary>
    ''' Button labels come from global text values; the image set here is the idle state that each
    ''' MouseLeave restores. A non-empty global message is shown once on open. In local-only mode
    ''' CBTf2 is hidden and focus goes to CBTf1, so only the ticket path is offered.
    ''' </summary>
    Private Sub DIALOGO1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = av_240
        CBTf1.Text = av_241
        CBTf2.Text = av_242
        CBTf3.Text = av_222

        CBTf2.BackgroundImage = My.Resources.Control10100
        CBTf1.BackgroundImage = My.Resources.Control10100
        CBTf3.BackgroundImage = My.Resources.Control10100
        If mensajefin <> "" Then
            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


        If ing_solo_local = "S" Then
            CBTf2.Visible = False
            CBTf1.Focus()

        End If


    End Sub
    ''' <summary>
    ''' KeyData includes modifier bits, so only a plain C press matches Keys.C and closes the
    ''' dialog; Shift+C or Ctrl+C does not.
    ''' </summary>
    Private Sub PEDIDO_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.M Then

        ElseIf e.KeyData = Keys.P And usuario = "usuario@correo.example" Then

        ElseIf e.KeyData = Keys.C Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Prints the ticket. With electronic documents on, it always reads the invoice row with the
    ''' kind-1 procedure whatever tip_doc holds. It then sends, checks or skips according to
    ''' estado_cufe, and finally prints or refuses based on estado_cufe and the reply prefix.
    ''' PEDIDO.limpiar and closing the form run on every path, including a refusal.
    ''' </summary>
    Private Sub CBTf1_Click(sender As Object, e As EventArgs) Handles CBTf1.Click
        If hab_Pos_m_fe = "S" Then

            conexionppal()

            ' The company code is inlined with single quotes doubled; the series prefix and the
            ' consecutive are bound as @camp2 and @camp1, both as VarChar.
            Sql.CommandText = "exec spProcedimiento128_WEB_21 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1"


            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = doc_a_imp
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text

            Sql.Connection = datConnection

            ' ExecuteReader needs the connection opened by conexionppal; the shared Sql is given
            ' that connection just before.
            recSet = Sql.ExecuteReader
            ' Parameters are cleared right after execution because Sql is shared and later
            ' commands add their own or none.
            Sql.Parameters.Clear()
            ' Columns are read by fixed position, so a change in the procedure's result layout
            ' shifts every field. With no row, the fields keep the values they already held.
            If recSet.HasRows Then
                recSet.Read()
                nit = recSet(5)
                ' Example: prefix "FE" and column 8 = 125 give InvoiceNumber "FE125".
                InvoiceNumber = PEDIDO.CB_39.Text & recSet(8).ToString
                ' Column 9 is a date and column 10 a time text. IsueDate is the date as
                ' yyyy-MM-dd, a "T", then the time unchanged; IsueDate_QR is yyyyMMdd followed by
                ' the time without colons, so a time "14:30:00" adds "143000".
                IsueDate = Format(recSet(9), "yyyy-MM-dd") & "T" & ((recSet(10)))
                IsueDate_QR = Format(recSet(9), "yyyyMMdd") & Replace(recSet(10), ":", "")
                username = recSet(6)
                doc_cliente = recSet(12)
                base_valor = recSet(22)
                iva_valor = recSet(23)
                ' Other taxes are fixed at "0" rather than read from the row.
                otros_imp = "0"
                total_valor = recSet(25)
                paswword_fe = recSet(33)
                ruta_fe = recSet(38)
                Url_Dian = recSet(40)
                cufe = recSet(43)
                estado_cufe = recSet(44)


                ' The file name is "face_f", then the NIT left-padded with zeros to 10 characters,
                ' then Hex of columns 3 and 8 combined. NIT "900123" pads to "0000900123"; PadLeft
                ' leaves a NIT of 10 or more characters unchanged.
                name_of_xml = "face_f" & nit.PadLeft(10, "0") & Hex((recSet(3) + recSet(8)).ToString)
            End If
            ' The reader is closed before the connection and before any other command runs, since
            ' a connection with an open reader cannot run a second command.
            recSet.Close()
            datConnection.Close()

            ' The three flags start as "N" so that, when the validation procedure returns no row,
            ' nothing is reported and the send goes ahead.
            Dim nom_ter As String = "N"
            Dim erores As String = "N"
            Dim erores_nrs As String = "N"


            ' Status "1" means send, after a validation procedure checks the document. Status "4"
            ' needs no call here and goes straight to printing below; any other status asks the
            ' service for the current state.
            If estado_cufe = "1" Then
                conexionppal()

                ' Every value here is inlined with quotes doubled; the third argument is the text
                ' of PEDIDO.Lb_12.
                Sql.CommandText = "EXEC [spProcedimiento131] '" & Replace(codempresa, "'", "''") & "', '" & Replace(PEDIDO.CB_39.Text, "'", "''") & "', '" & Replace(PEDIDO.Lb_12.Text, "'", "''") & "'"

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    recSet.Read()
                    nom_ter = recSet.Item(0)
                    erores = recSet.Item(1)
                    erores_nrs = recSet.Item(2)

                End If
                recSet.Close()
                datConnection.Close()
                ' The two error texts are only shown; they do not stop the send. Only an nom_ter
                ' other than "N" blocks fact_elect.
                If erores <> "N" Then
                    MessageBox.Show(erores)
                End If

                If erores_nrs <> "N" Then
                    MessageBox.Show(erores_nrs)
                End If
                If nom_ter <> "N" Then
                    MsgBox(nom_ter, MsgBoxStyle.Critical)
                Else
                    ' fact_elect overwrites rpta_serv_DIAN and, through solo_consulta_DIAN, may
                    ' overwrite estado_cufe; the print decision below reads both.
                    fact_elect()
                End If

            ElseIf estado_cufe = "4" Then

            Else
                solo_consulta_DIAN()

            End If
        Else
            ' Without electronic documents there is no database read; the ticket number is the
            ' prefix plus the consecutive, so "FE" and 125 give "FE125".
            InvoiceNumber = PEDIDO.CB_39.Text & doc_a_imp.ToString

        End If


        ' The print decision is tested in order. Status "4" or a reply beginning "7200002" prints.
        ' Replies beginning "7200001", "7200003", "7200004" or "7200005" only show a message. With
        ' electronic documents off the ticket prints normally. Any other reply is shown as an
        ' error and the ticket still prints.
        If hab_Pos_m_fe = "S" And estado_cufe = "4" Then

            crear_qr(datos_QR)
            PEDIDO.consec_dialo1 = doc_a_imp
            PEDIDO.imp()
        ElseIf hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200002" Then
            crear_qr(datos_QR)
            PEDIDO.consec_dialo1 = doc_a_imp
            PEDIDO.imp()
        ElseIf hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200001" Then
            MessageBox.Show("la factura no ha sido validada por la DIAN", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200003" Then
            MessageBox.Show("la factura está en estado EN PROCESO DE VALIDACIÓN", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200004" Then
            MessageBox.Show("la factura está en estado FALLIDA (Documento no cumple 1 o más validaciones de DIAN)", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200005" Then
            MessageBox.Show("la factura está en estado ERROR (El xml no es válido)", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf hab_Pos_m_fe <> "S" Then
            ' In local-only mode no code image is generated, and imp_local prints instead of imp.
            If ing_solo_local <> "S" Then
                crear_qr("nada")
            End If
            PEDIDO.consec_dialo1 = doc_a_imp
            If ing_solo_local = "S" Then
                PEDIDO.imp_local()
            Else
                PEDIDO.imp()
            End If
        Else
            ' Fallback for electronic documents whose reply matches none of the listed codes, such
            ' as one beginning "99". The reply is shown as an error and the ticket prints anyway.
            MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            crear_qr(datos_QR)
            PEDIDO.consec_dialo1 = doc_a_imp
            PEDIDO.imp()
        End If
        ' This runs on every path, including a refused print, so the order is cleared even when
        ' nothing was printed.
        PEDIDO.limpiar()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Prints the PDF for the kind in tip_doc. It reads the row with that kind's procedure and runs
    ''' the kind's validation and send routine when estado_cufe is "1". It asks for status when
    ''' estado_cufe is "3" or "4". It prints only when the status is "4" or the reply begins with
    ''' "0"; otherwise nothing prints, but the order is still cleared and the form closed.
    ''' </summary>
    Private Sub CBTf2_Click(sender As Object, e As EventArgs) Handles CBTf2.Click
        If hab_Pos_m_fe = "S" Then

            conexionppal()
            If tip_doc = "1" Then

                Sql.CommandText = "exec spProcedimiento128_WEB_21 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1"

            ElseIf tip_doc = "2" Then

                Sql.CommandText = "exec spProcedimiento168_21 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1"

            ElseIf tip_doc = "3" Then

                Sql.CommandText = "exec spProcedimiento133_WEB_21 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1"
            ElseIf tip_doc = "5" Then

                ' Kinds 5 and 7 read their row through the same procedure; kind 6 has its own.
                Sql.CommandText = "exec spProcedimiento182 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1"

            ElseIf tip_doc = "6" Then

                Sql.CommandText = "exec spProcedimiento191 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1"
            ElseIf tip_doc = "7" Then

                Sql.CommandText = "exec spProcedimiento182 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1"
            End If

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = doc_a_imp
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text

            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                ' Each kind reads its own column layout, so the same field comes from different
                ' positions per kind.
                If tip_doc = "1" Then
                    ''1 - FACTURA ELECTRONICA
                    nit = recSet(5)
                    InvoiceNumber = PEDIDO.CB_39.Text & recSet(8).ToString
                    IsueDate = Format(recSet(9), "yyyy-MM-dd") & "T" & ((recSet(10)))
                    IsueDate_QR = Format(recSet(9), "yyyyMMdd") & Replace(recSet(10), ":", "")
                    username = recSet(6)
                    doc_cliente = recSet(12)
                    base_valor = recSet(22)
                    iva_valor = recSet(23)
                    otros_imp = "0"
                    total_valor = recSet(25)
                    paswword_fe = recSet(33)
                    ruta_fe = recSet(38)
                    Url_Dian = recSet(40)
                    cufe = recSet(43)
                    estado_cufe = recSet(44)


                    name_of_xml = "face_f" & nit.PadLeft(10, "0") & Hex((recSet(3) + recSet(8)).ToString)

                ElseIf tip_doc = "2" Then
                    ' Debit and credit notes share a layout. InvoiceNumber is "N" plus column 3,
                    ' and the date and time come as text in columns 4 and 5 without reformatting.
                    ' tipo_ambiente is read from column 48.
                    nit = recSet(0)
                    InvoiceNumber = "N" & recSet(3).ToString
                    IsueDate = recSet(4) & "T" & recSet(5)
                    IsueDate_QR = recSet(4) & Replace(recSet(5), ":", "")
                    username = recSet(1)
                    doc_cliente = recSet(8)
                    base_valor = recSet(18)
                    iva_valor = recSet(19)
                    otros_imp = "0"
                    total_valor = recSet(21)
                    paswword_fe = recSet(29)
                    ruta_fe = recSet(34)
                    cufe = recSet(39)
                    estado_cufe = recSet(40)
                    Url_Dian = recSet(36)
                    tipo_ambiente = recSet(48)

                    ' Same scheme as the invoice name, but with prefix "face_c" and only column 3
                    ' in the hex part.
                    name_of_xml = "face_c" & nit.PadLeft(10, "0") & Hex((recSet(3)).ToString)


                ElseIf tip_doc = "3" Then
                    nit = recSet(0)
                    InvoiceNumber = "N" & recSet(3).ToString
                    IsueDate = recSet(4) & "T" & recSet(5)
                    IsueDate_QR = recSet(4) & Replace(recSet(5), ":", "")
                    username = recSet(1)
                    doc_cliente = recSet(8)
                    base_valor = recSet(18)
                    iva_valor = recSet(19)
                    otros_imp = "0"
                    total_valor = recSet(21)
                    paswword_fe = recSet(29)
                    ruta_fe = recSet(34)
                    cufe = recSet(39)
                    estado_cufe = recSet(40)
                    Url_Dian = recSet(36)
                    tipo_ambiente = recSet(48)

                    name_of_xml = "face_c" & nit.PadLeft(10, "0") & Hex((recSet(3)).ToString)
                ElseIf tip_doc = "5" Or tip_doc = "7" Then ''5-Nomina Electronica 7-Documento soporte
                    ' Payroll and support documents fill only the NIT, client document, path,
                    ' code, status and environment fields; amounts, dates and InvoiceNumber keep
                    ' their earlier values.
                    nit = recSet(8)
                    doc_cliente = recSet(9)
                    ruta_fe = recSet(2)
                    cufe = recSet(3)
                    estado_cufe = recSet(5)
                    tipo_ambiente = recSet(4)

                ElseIf tip_doc = "6" Then
                    nit = recSet(8)
                    doc_cliente = recSet(9)
                    ruta_fe = recSet(2)
                    cufe = recSet(3)
                    estado_cufe = recSet(5)
                    tipo_ambiente = recSet(4)

                ElseIf tip_doc = "7" Then
                    ''7 - DOC_SOP ELECTRONICO
                    nit = recSet(8)
                    doc_cliente = recSet(9)
                    ruta_fe = recSet(2)
                    cufe = recSet(3)
                    estado_cufe = recSet(5)
                    tipo_ambiente = recSet(4)
                End If
            End If
            recSet.Close()
            datConnection.Close()

            Dim nom_ter As String = "N"
            Dim erores As String = "N"
            Dim erores_nrs As String = "N"
            ''1 - FACTURA ELECTRONICA

            If estado_cufe = "1" And tip_doc = "1" Then
                ' Kind 1 repeats the invoice validation and send from CBTf1_Click.
                conexionppal()
                Sql.CommandText = "EXEC [spProcedimiento131] '" & Replace(codempresa, "'", "''") & "', '" & Replace(PEDIDO.CB_39.Text, "'", "''") & "', '" & Replace(PEDIDO.Lb_12.Text, "'", "''") & "'"

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    recSet.Read()
                    nom_ter = recSet.Item(0)
                    erores = recSet.Item(1)
                    erores_nrs = recSet.Item(2)

                End If
                recSet.Close()
                datConnection.Close()
                If erores <> "N" Then
                    MessageBox.Show(erores)
                End If

                If erores_nrs <> "N" Then
                    MessageBox.Show(erores_nrs)
                End If
                If nom_ter <> "N" Then
                    MsgBox(nom_ter, MsgBoxStyle.Critical)
                Else
                    fact_elect()
                End If
            ElseIf estado_cufe = "1" And tip_doc = "2" Then
                ''2 - NOTAS DEBITO
                fact_elect_nde()
            ElseIf estado_cufe = "1" And tip_doc = "3" Then
                ''3 - NOTAS CREDITO
                fact_elect_nc()
            ElseIf estado_cufe = "1" And tip_doc = "5" Then
                ''5 - NOMINA ELECTRONICA
                conexionppal()

                ' Payroll uses its own validation procedure, with the same three return flags and
                ' the same rule that only nom_ter blocks the send.
                Sql.CommandText = "EXEC [spProcedimiento186] '" & Replace(codempresa, "'", "''") & "', '" & Replace(PEDIDO.CB_39.Text, "'", "''") & "', '" & Replace(PEDIDO.Lb_12.Text, "'", "''") & "'"

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    recSet.Read()
                    nom_ter = recSet.Item(0)
                    erores = recSet.Item(1)
                    erores_nrs = recSet.Item(2)

                End If
                recSet.Close()
                datConnection.Close()
                If erores <> "N" Then
                    MessageBox.Show(erores)
                End If

                If erores_nrs <> "N" Then
                    MessageBox.Show(erores_nrs)
                End If
                If nom_ter <> "N" Then
                    MsgBox(nom_ter, MsgBoxStyle.Critical)
                Else
                    nomina_elect()
                End If

            ElseIf estado_cufe = "1" And tip_doc = "6" Then
                ''6 - AJUSTE NOMINA ELECTRONICA
                conexionppal()

                ' The payroll adjustment reuses the payroll validation procedure.
                Sql.CommandText = "EXEC [spProcedimiento186] '" & Replace(codempresa, "'", "''") & "', '" & Replace(PEDIDO.CB_39.Text, "'", "''") & "', '" & Replace(PEDIDO.Lb_12.Text, "'", "''") & "'"

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    recSet.Read()
                    nom_ter = recSet.Item(0)
                    erores = recSet.Item(1)
                    erores_nrs = recSet.Item(2)

                End If
                recSet.Close()
                datConnection.Close()
                If erores <> "N" Then
                    MessageBox.Show(erores)
                End If

                If erores_nrs <> "N" Then
                    MessageBox.Show(erores_nrs)
                End If
                If nom_ter <> "N" Then
                    MsgBox(nom_ter, MsgBoxStyle.Critical)
                Else
                    ajuste_nomina_elect()
                End If
            ElseIf estado_cufe = "1" And tip_doc = "7" Then
                ''7 - DOC_SOP ELECTRONICO
                conexionppal()

                ' Support documents use a third validation procedure before doc_sop_elect.
                Sql.CommandText = "EXEC [spProcedimiento210] '" & Replace(codempresa, "'", "''") & "', '" & Replace(PEDIDO.CB_39.Text, "'", "''") & "', '" & Replace(PEDIDO.Lb_12.Text, "'", "''") & "'"

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    recSet.Read()
                    nom_ter = recSet.Item(0)
                    erores = recSet.Item(1)
                    erores_nrs = recSet.Item(2)

                End If
                recSet.Close()
                datConnection.Close()
                If erores <> "N" Then
                    MessageBox.Show(erores)
                End If

                If erores_nrs <> "N" Then
                    MessageBox.Show(erores_nrs)
                End If
                If nom_ter <> "N" Then
                    MsgBox(nom_ter, MsgBoxStyle.Critical)
                Else
                    doc_sop_elect()
                End If


            ElseIf estado_cufe = "4" Or estado_cufe = "3" Then

                ' Status "3" or "4" only refreshes the state; the print test below then decides on
                ' the refreshed values.
                solo_consulta_DIAN()
            End If
        Else
            ' No database read here; the consecutive is appended to the prefix.
            InvoiceNumber = PEDIDO.CB_39.Text & doc_a_imp

        End If


        ' Print when the status is "4" or the reply begins with "0", passing the NIT to PEDIDO
        ' through nit_fe. The non-electronic branch does not set nit_fe.
        If hab_Pos_m_fe = "S" And estado_cufe = "4" Then
            crear_qr(datos_QR)
            PEDIDO.consec_dialo1 = doc_a_imp
            PEDIDO.nit_fe = nit
            PEDIDO.Print_Pdf()
        ElseIf hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            crear_qr(datos_QR)
            PEDIDO.consec_dialo1 = doc_a_imp
            PEDIDO.nit_fe = nit
            PEDIDO.Print_Pdf()
        ElseIf hab_Pos_m_fe <> "S" Then
            crear_qr("opa") ''paso opa cualquier cosa para que traiga los otros datos  con el || grande o pequeño
            PEDIDO.consec_dialo1 = doc_a_imp
            PEDIDO.Print_Pdf()
        End If

        PEDIDO.limpiar()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancels: the order is cleared and the dialog closes without printing.
    ''' </summary>
    Private Sub CBTf3_Click(sender As Object, e As EventArgs) Handles CBTf3.Click
        PEDIDO.limpiar()
        Me.Close()


    End Sub
    ''' <summary>
    ''' Asks the service for a document's current status and stores the reply, code, code payload
    ''' and status in the fields. The endpoint and operation code depend on tip_doc: kinds 1, 2 and
    ''' 3 use the invoice host and query call, and kinds 5, 6 and 7 use the payroll host and its own
    ''' query call. When tipo_ambiente is "0" no request is made, and the previous rpta_serv_DIAN
    ''' still goes through the status messages at the end.
    ''' </summary>
    Private Sub solo_consulta_DIAN()
        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim nro_factura As String = PEDIDO.CB_39.Text
        Dim numero_serv_propio = doc_a_imp
        Dim tipo_doc As String = tip_doc
        Dim nom_docu As String = ""
        Dim dominio_local As String = ""
        If tipo_ambiente <> "0" Then


            ' Default host for kinds 1, 2 and 3; the payroll kinds replace it below.
            dominio_local = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            Dim codigo_local As String = ""

            If tipo_doc = "1" Then
                codigo_local = "Fe0004_Z"
                nom_docu = "Factura"
            ElseIf tipo_doc = "2" Then
                codigo_local = "Fe0003_L"
                nom_docu = "Nota Débito"
            ElseIf tipo_doc = "3" Then
                codigo_local = "Fe0006_Z"
                nom_docu = "Nota Crédito"
            ElseIf tipo_doc = "5" Then ''Nómina Electrónica
                codigo_local = "Fe0010"
                dominio_local = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
                nom_docu = "Nómina Electrónica"
                ' If the marker file is missing, the payroll folder is created; CreateDirectory
                ' does nothing when the folder already exists.
                exists2 = System.IO.File.Exists("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                If Not exists2 Then
                    Dim fol As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Nom_elect/")
                    Dim archivo As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                    Dim foler_antiguo As String = "C:/CalvaTo/" & codempresa & "/Nom_elect"

                    My.Computer.FileSystem.CreateDirectory(foler_antiguo)

                End If

            ElseIf tipo_doc = "6" Then ''Ajuste Nómina Electrónica
                codigo_local = "Ne0011"
                dominio_local = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
                nom_docu = "Ajuste Nómina Electrónica"
                exists2 = System.IO.File.Exists("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                If Not exists2 Then
                    Dim fol As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Nom_elect/")
                    Dim archivo As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                    Dim foler_antiguo As String = "C:/CalvaTo/" & codempresa & "/Nom_elect"

                    My.Computer.FileSystem.CreateDirectory(foler_antiguo)

                End If
            ElseIf tipo_doc = "7" Then ''Documento Soporte Electrónico
                codigo_local = "Doc_Sop_2"
                dominio_local = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
                nom_docu = "Documento Soporte Electrónico"
                exists2 = System.IO.File.Exists("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                If Not exists2 Then
                    Dim fol As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Nom_elect/")
                    Dim archivo As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                    Dim foler_antiguo As String = "C:/CalvaTo/" & codempresa & "/Nom_elect"

                    My.Computer.FileSystem.CreateDirectory(foler_antiguo)

                End If
            End If

            ' The same check applies to the invoice folder for every kind.
            exists = System.IO.File.Exists("C:/CalvaTo/" & codempresa & "/Fac_elect/testCysaRio.txt")
            If Not exists Then
                Dim fol As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Fac_elect/")
                Dim archivo As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Fac_elect/testCysaRio.txt")
                Dim foler_antiguo As String = "C:/CalvaTo/" & codempresa & "/Fac_elect"

                My.Computer.FileSystem.CreateDirectory(foler_antiguo)

            End If

            If codigo_local = "Fe0004_Z" Then


                Dim Result_rsp3 As Object()
                ' Kinds 1, 2 and 3 use the same query call and differ only in codigo_local.
                Result_rsp3 = facturaelectronicaSW.consultar_factura_electronica_FE0004_L(codigo_local, Swb, dominio_local, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_PASSWORD")

                ' The result elements are Object, so Camp0 to Camp3 are resolved late-bound at run
                ' time. Each element overwrites the four fields, so with several results the last
                ' one wins; an empty array leaves the fields as they were.
                For i As Integer = 0 To Result_rsp3.Length - 1
                    rpta_serv_DIAN = Result_rsp3(i).Camp0.ToString
                    cufe = Result_rsp3(i).Camp1.ToString
                    datos_QR = Result_rsp3(i).Camp2.ToString
                    estado_cufe = Result_rsp3(i).Camp3.ToString

                Next
            ElseIf codigo_local = "Fe0003_L" Then
                Dim Result_rsp5 As Object()
                Result_rsp5 = facturaelectronicaSW.consultar_factura_electronica_FE0004_L(codigo_local, Swb, dominio_local, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_PASSWORD")

                For i As Integer = 0 To Result_rsp5.Length - 1
                    rpta_serv_DIAN = Result_rsp5(i).Camp0.ToString
                    cufe = Result_rsp5(i).Camp1.ToString
                    datos_QR = Result_rsp5(i).Camp2.ToString
                    estado_cufe = Result_rsp5(i).Camp3.ToString

                Next
            ElseIf codigo_local = "Fe0006_Z" Then
                Dim Result_rsp5 As Object()
                Result_rsp5 = facturaelectronicaSW.consultar_factura_electronica_FE0004_L(codigo_local, Swb, dominio_local, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_PASSWORD")

                For i As Integer = 0 To Result_rsp5.Length - 1
                    rpta_serv_DIAN = Result_rsp5(i).Camp0.ToString
                    cufe = Result_rsp5(i).Camp1.ToString
                    datos_QR = Result_rsp5(i).Camp2.ToString
                    estado_cufe = Result_rsp5(i).Camp3.ToString

                Next
            ElseIf codigo_local = "Fe0010" Or codigo_local = "Ne0011" Or codigo_local = "Doc_Sop_2" Then

                Dim Result_rsp5 As Object()
                ' Kinds 5, 6 and 7 use the payroll query call with the payroll host chosen above.
                Result_rsp5 = facturaelectronicaSW.consultar_nomina_electronica_FE0010(codigo_local, Swb, dominio_local, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_PASSWORD")

                For i As Integer = 0 To Result_rsp5.Length - 1
                    rpta_serv_DIAN = Result_rsp5(i).Camp0.ToString
                    cufe = Result_rsp5(i).Camp1.ToString
                    datos_QR = Result_rsp5(i).Camp2.ToString
                    estado_cufe = Result_rsp5(i).Camp3.ToString

                Next
            Else
                ' For a kind not listed, the reply is set to "0", which the check below treats as
                ' success.
                rpta_serv_DIAN = "0"
                datos_QR = "OPA"
            End If


        End If
        ' A reply starting with "0", "98" or "00" counts as success. It is announced as EXITOSA,
        ' and for types 1, 2 and 3 a procedure records the CUFE with estado_fact_cysario fixed
        ' to "4".
        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            estado_fact_cysario = "4"
            MessageBox.Show("la " & nom_docu & " está en estado EXITOSA", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            conexionppal()

            If tip_doc = "1" Then
                ''1 - FACTURA ELECTRONICA
                Sql.CommandText = "exec spProcedimiento130 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1, '" & Replace(cufe, "'", "''") & "', '" & estado_fact_cysario & "'"
            ElseIf tip_doc = "2" Then
                '2 - NOTAS DEBITO
                Sql.CommandText = "exec spProcedimiento155 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1, '" & Replace(cufe, "'", "''") & "', '" & estado_fact_cysario & "'"
            ElseIf tip_doc = "3" Then
                ''3 - NOTAS CREDITO
                Sql.CommandText = "exec spProcedimiento135 '" & Replace(codempresa, "'", "''") & "', @camp2, @camp1, '" & Replace(cufe, "'", "''") & "', '" & estado_fact_cysario & "'"

            ElseIf tip_doc = "5" Then
                ''5 - NOMINA ELECTRONICA

            End If


            ' Prefix and consecutive are bound as parameters; the reader is read once and closed,
            ' and its values are not used.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = doc_a_imp
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text

            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()

            recSet.Close()
            datConnection.Close()


        ElseIf Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            MessageBox.Show("la " & nom_docu & " está en estado RECIBIDA", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf Mid(rpta_serv_DIAN, 1, 2) = "66" Then
            MessageBox.Show("SET TRACKID RECHAZADO", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf Mid(rpta_serv_DIAN, 1, 2) = "99" Then
            MessageBox.Show("la " & nom_docu & " está en estado FALLIDA (Documento no cumple 1 o más validaciones de DIAN)", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

    End Sub
    ''' <summary>
    ''' Sends the electronic invoice through consultar_POS_MOBILE with operation "Fe0005_EXP" on the
    ''' invoice host and shows the raw reply. On a success prefix it follows with solo_consulta_DIAN
    ''' to confirm and record the document. A reply beginning "50" gets a retry message; any other
    ''' reply ends the routine after it was shown.
    ''' </summary>
    Private Sub fact_elect()
        On Error GoTo err_fun
        Me.Text = "POS Mobile Facturación Electrónica Generando xml..."

        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim nro_factura As String = PEDIDO.CB_39.Text
        Dim numero_serv_propio = doc_a_imp
        Dim local_fe As String
        local_fe = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"


        ' rpta_serv_DIAN is overwritten here, so the caller's print decision sees this reply
        ' unless solo_consulta_DIAN replaces it.
        rpta_serv_DIAN = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "nada", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Fe0005_EXP", local_fe, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' The success prefixes are "98", "00" or any leading "0", so a reply "00..." or "01..."
        ' triggers the confirmation query.
        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            solo_consulta_DIAN()

        ElseIf Mid(rpta_serv_DIAN, 1, 2) = "50" Then

            MessageBox.Show("Problemas del servidor de la DIAN, por favor intente de nuevo en 20 minutos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Exit Sub
        End If
        Exit Sub
err_fun:
        ' The handler also catches errors raised inside solo_consulta_DIAN, which has no handler
        ' of its own, so it releases the shared parameters, reader and connection that may still
        ' be open.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Sends a support document with operation "Doc_Sop_1" on the payroll host, passing "G" in the
    ''' fourth position where the other senders pass "nada". The reply goes into a local and is
    ''' shown, so rpta_serv_DIAN and estado_cufe keep their earlier values and no status query
    ''' follows.
    ''' </summary>
    Private Sub doc_sop_elect()
        On Error GoTo err_fun
        Me.Text = "POS Mobile Documento Soporte Electrónico Generando xml..."

        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim Result_rsp33 As String
        Dim nro_factura As String = PEDIDO.CB_39.Text
        Dim numero_serv_propio = doc_a_imp
        Dim local_fe As String
        local_fe = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"


        Result_rsp33 = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "G", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Doc_Sop_1", local_fe, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
        MsgBox(Result_rsp33)

        Exit Sub
err_fun:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Same flow as fact_elect for a payroll adjustment, with operation "Ne0003" on the payroll
    ''' host. A success prefix triggers solo_consulta_DIAN, which for kind 6 uses the payroll query.
    ''' </summary>
    Private Sub ajuste_nomina_elect()
        On Error GoTo err_funn
        Me.Text = "POS Mobile Nómina Electrónica Generando xml..."

        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim nro_factura As String = PEDIDO.CB_39.Text
        Dim numero_serv_propio = doc_a_imp
        Dim local_fe As String
        local_fe = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"


        rpta_serv_DIAN = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "nada", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Ne0003", local_fe, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)

        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            solo_consulta_DIAN()

        ElseIf Mid(rpta_serv_DIAN, 1, 2) = "50" Then

            MessageBox.Show("Problemas del servidor de la DIAN, por favor intente de nuevo en 20 minutos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Exit Sub
        End If
        Exit Sub
err_funn:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Same flow as fact_elect for payroll, with operation "Fe0009" on the payroll host.
    ''' </summary>
    Private Sub nomina_elect()
        On Error GoTo err_func
        Me.Text = "POS Mobile Nómina Electrónica Generando xml..."

        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim nro_factura As String = PEDIDO.CB_39.Text
        Dim numero_serv_propio = doc_a_imp
        Dim local_fe As String
        local_fe = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"


        rpta_serv_DIAN = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "nada", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Fe0009", local_fe, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)

        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            solo_consulta_DIAN()

        ElseIf Mid(rpta_serv_DIAN, 1, 2) = "50" Then

            MessageBox.Show("Problemas del servidor de la DIAN, por favor intente de nuevo en 20 minutos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Exit Sub
        End If
        Exit Sub
err_func:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Sends a debit note with operation "Fe0002". If tipo_ambiente is not "0", it uses the invoice
    ''' host and its service folder; if it is "0", it keeps the default endpoint with the host root
    ''' as base. Only a reply beginning "00" triggers the status query. There is no On Error
    ''' handler, so a failing call raises into CBTf2_Click.
    ''' </summary>
    Private Sub fact_elect_nde()
        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim nro_factura As String = PEDIDO.CB_39.Text
        Dim numero_serv_propio = doc_a_imp
        Dim local_fe As String

        local_fe = "http://servicio-fe.example/servicio/ServicioWeb_FE.asmx"


        If tipo_ambiente <> "0" Then
            local_fe = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            rpta_serv_DIAN = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "nada", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Fe0002", local_fe, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
        Else
            rpta_serv_DIAN = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "nada", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Fe0002", local_fe, "tomaURLdelSW", "http://203.0.113.10/")

        End If
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If Mid(rpta_serv_DIAN, 1, 2) = "00" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            solo_consulta_DIAN()
        End If

    End Sub
    ''' <summary>
    ''' Same as fact_elect_nde for a credit note, with operation "Fe0001".
    ''' </summary>
    Private Sub fact_elect_nc()
        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim nro_factura As String = PEDIDO.CB_39.Text
        Dim numero_serv_propio = doc_a_imp
        Dim local_fe As String

        local_fe = "http://servicio-fe.example/servicio/ServicioWeb_FE.asmx"


        If tipo_ambiente <> "0" Then
            local_fe = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            rpta_serv_DIAN = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "nada", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Fe0001", local_fe, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
        Else
            rpta_serv_DIAN = facturaelectronicaSW.consultar_POS_MOBILE(codempresa, nro_factura, numero_serv_propio, "nada", "nada", "nada", "crea_firma_y _manda",
                "SERVICE_PASSWORD", Swb, "Fe0001", local_fe, "tomaURLdelSW", "http://203.0.113.10/")

        End If
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If Mid(rpta_serv_DIAN, 1, 2) = "00" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            solo_consulta_DIAN()
        End If

    End Sub
    ''' <summary>
    ''' Generates the code image through GeneraXmlData.pdf417 from dato and writes it as LOGO2.png
    ''' in the company folder under rutahelp. Callers pass datos_QR for electronic documents and a
    ''' placeholder word otherwise.
    ''' </summary>
    Private Sub crear_qr(dato As String)

        Dim facturaelectronicaSW As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim text As String

        If hab_Pos_m_fe = "S" And tip_doc = "1" Then

        ElseIf hab_Pos_m_fe = "S" And tip_doc = "3" Then

            text = "NumNC: " & InvoiceNumber & vbNewLine &
                "FecNC: " & IsueDate_QR & vbNewLine &
                "NitFac: " & nit & vbNewLine &
                "DocAdq: " & doc_cliente & vbNewLine &
                "ValNC: " & base_valor & vbNewLine &
                "ValIva:" & iva_valor & vbNewLine &
                "ValOtroIm: " & otros_imp & vbNewLine &
                "ValFaclm: " & total_valor & vbNewLine &
                "Cufe:" & vbNewLine & cufe

        Else
            text = "NumFac: " & InvoiceNumber & vbNewLine &
        "www.tienda-pos.example"
        End If

        ' If LOGO.png is absent from the company folder, the folder is created; CreateDirectory
        ' has no effect when it already exists.
        exists = System.IO.File.Exists("C:/CalvaTo/" & codempresa & "/LOGO.png")
        If Not exists Then

            Dim foler_antiguo As String = "C:/CalvaTo/" & codempresa

            My.Computer.FileSystem.CreateDirectory(foler_antiguo)

        End If
        facturaelectronicaSW.pdf417(dato, rutahelp & codempresa & "\", "LOGO2.png", "2", 200, 200, 1)

    End Sub

    ''' <summary>
    ''' Hover, press and leave swap among three images, and leave restores the idle image also set
    ''' in Load; CBTf2 and CBTf3 below repeat the same three handlers.
    ''' </summary>
    Private Sub CBTf1_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf1.MouseMove
        CBTf1.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf1_MouseLeave(sender As Object, e As EventArgs) Handles CBTf1.MouseLeave
        CBTf1.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf1_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf1.MouseDown
        CBTf1.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf2_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf2.MouseMove
        CBTf2.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf2_MouseLeave(sender As Object, e As EventArgs) Handles CBTf2.MouseLeave
        CBTf2.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf2_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf2.MouseDown
        CBTf2.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf3_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf3.MouseMove
        CBTf3.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf3_MouseLeave(sender As Object, e As EventArgs) Handles CBTf3.MouseLeave
        CBTf3.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf3_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf3.MouseDown
        CBTf3.BackgroundImage = My.Resources.Control4
    End Sub
End Class
