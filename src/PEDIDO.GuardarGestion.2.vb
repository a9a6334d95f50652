' Handles several save-and-notify steps of the order form: it records a cash-to-bank transfer
' through a stored procedure, registers a management document in cr_table10, emails two generated
' files to the client, scans the detail list for repeated rows, and loads a client's limit and
' pending balance. Each database routine opens the shared connection with conexionppal, reuses the
' shared Sql command and recSet reader, and clears the parameters right after executing so the
' next query starts empty. Results travel through form-level variables such as consec, duplicado,
' cupo_asig and deuda_pend rather than through return values. Option Compare Text makes every
' string comparison with = case-insensitive, including the nameform checks and the row keys
' compared in verduplicado.
Option Compare Text
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.NetworkCredential
Imports System.Net.Mime.MediaTypeNames
Imports System.Net.ServicePointManager
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports ClosedXML.Excel
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the amount and both account selections, then records a cash/bank transfer through
    ''' spProcedimiento99TEMP and reports the two document numbers that the procedure's return value
    ''' implies.
    ''' </summary>
    Private Sub savTrasCajaBanco()
        On Error GoTo erro

        ' val1 is a form-level amount set elsewhere, so a zero value blocks the save even when
        ' TB_5 has text.
        If TB_5.Text = "" Or val1 = 0 Then
            MsgBox(Module1.aviso9 + " " + rLb_5.Text + " " + Module1.aviso10, MsgBoxStyle.Critical)
            TB_5.Focus()
            Exit Sub
        End If

        ' Each account combo is required only while it is visible, so a hidden combo may stay
        ' empty and is then sent as codempresa alone.
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(Module1.aviso9 + " " + rLb_30.Text + " " + Module1.aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        If CB_39.Text = "" And CB_39.Visible = True Then
            MsgBox(Module1.aviso9 + " " + rLb_39.Text + " " + Module1.aviso10, MsgBoxStyle.Critical)
            CB_39.Focus()
            Exit Sub
        End If

        ' A True result from validacionSQL rejects the text, so the save stops and focus returns
        ' to the box that failed.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(TB_5.Text, av_154) = True Then
            TB_5.Focus()
            Exit Sub
        End If

        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        ' FormatNumber with zero decimals rounds the amount and adds group separators for the
        ' current culture, for example 1234.6 becomes "1,235" under en-US; this formatted text,
        ' not a raw number, is what goes to @camp6.
        val5 = FormatNumber(TB_5.Text, 0)
        TB_5.Text = val5

        conexionppal()
        fecha_pago = Lb_3.Text

        ' Wrapping EXEC in DECLARE and SELECT returns the procedure's integer return value as a
        ' one-row result set, so ExecuteReader can read it; vbTab only separates the tokens.
        Sql.CommandText = "DECLARE" + vbTab + "@return_value int EXEC @return_value = [dbo].[spProcedimiento99TEMP] @camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@camp8 SELECT  'Return Value' = @return_value"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
        ' Both account codes are sent prefixed with the company code, so the procedure receives
        ' company-qualified accounts.
        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa + CB_30.Text
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa + CB_39.Text
        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_5.Text
        Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Trim(TB_10.Text)
        Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")

        Sql.Connection = datConnection

        recSet = Sql.ExecuteReader()
        ' The parameters have already been sent, and clearing them here keeps the next use of the
        ' shared command from adding the same names again.
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            ' The message shows the return value minus one and the value itself, for example a
            ' return of 58 is reported as "57 Y 58".
            MsgBox("TRASLADO DE CAJA Y BANCOS GRABADO CORRECTAMENTE: " + (recSet(0) - 1).ToString() + " Y " + recSet(0).ToString(), MsgBoxStyle.Information, "POS Mobile")
        Else
            MsgBox("TRASLADO DE CAJA Y BANCOS NO SE GRABO", MsgBoxStyle.Critical, "CalvaTo")
        End If
        limpiar()
        ' Closing the connection also ends the open reader.
        datConnection.Close()
        Exit Sub
' Any runtime error jumps here; the handler releases the shared command, reader and connection
' before showing Err.Description.
erro:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Validates the invoice and observation fields, checks whether the document in TextBox52
    ''' already exists for the company, asks for confirmation, and inserts a new row numbered one
    ''' past the current maximum only when it does not.
    ''' </summary>
    Private Sub savGestion()
        On Error GoTo erro

        If TB_1.Text = "" Then
            MsgBox(Module1.aviso9 + " " + rLb_1.Text + " " + Module1.aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If

        If TB_10.Text = "" Then
            MsgBox(Module1.aviso9 + " " + rLb_10.Text + " " + Module1.aviso10, MsgBoxStyle.Critical)
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If

        conexionppal()

        ' Looking up the document number decides modific, which later chooses between inserting
        ' and only reporting.
        Sql.CommandText = "Select DOCUMENT from [cr_table10] Where DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            modific = "SI"
            ' An existing document only raises a warning; the flow still continues to the
            ' confirmation prompt.
            MsgBox(Module1.aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If

        recSet.Close()

        Mensaje = Module1.aviso14
        ' DefaultButton2 makes No the default, so pressing Enter does not confirm the save.
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        Título = Module1.aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = MsgBoxResult.Yes Then

            ' IsNull turns an empty table into 0, so a company's first document becomes 1; a
            ' maximum of 41 gives consec 42. This runs even when modific is "SI".
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table10] Where COMPANY = @camp2"
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            If modific = "NO" Then

                ' consec is inserted as literal text in the statement, while the other values go
                ' through parameters.
                Sql.CommandText = "insert into cr_table10 (DOC_COMP, COMPANY, FACTURA, OBSERV ) values(" + consec.ToString + ", @camp2, @camp3, @camp4)"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Connection = datConnection
                ' The insert is run through ExecuteReader, and the reader it returns is closed at
                ' once.
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = Module1.aviso20 + consec.ToString
                ' consec is advanced past the saved number, so after saving 42 the shared variable
                ' holds 43.
                consec = consec + 1

            ElseIf modific = "SI" Then

                ' For an existing document nothing is written, and only aviso32 is shown.
                mensajefin = Module1.aviso32

            End If

            MsgBox(mensajefin, MsgBoxStyle.Information, "CalvaTo")
            limpiar()

        End If

        ' Reached also when the user answers No, so the connection opened above is always closed
        ' on the normal path.
        datConnection.Close()
        Exit Sub

erro:

        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Builds the subject and body according to nameform, decrypts the sender's address and
    ''' password with Simple3Des, and sends NombreArchivo and NombreArchivo2 to correos_cliente_pdf
    ''' over SSL.
    ''' </summary>
    Private Sub enviar_Mail()

        Dim SmtpServer As String = smtp_mail_1
        Dim Passsw As String = "<DECRYPTION_KEY_PLACEHOLDER>"
        Dim simLock As New Simple3Des(Passsw)
        ' The sender credentials are kept encrypted in correo_pdf and passw_pdf and are decrypted
        ' only here, just before use.
        Dim Mail_agencia_C As String = simLock.DecryptData(correo_pdf)
        Dim Passsw_agencia_C As String = simLock.DecryptData(passw_pdf)

        Dim Mail_From = Mail_agencia_C
        Dim Passsw_From = Passsw_agencia_C
        Dim Body As String = ""
        Dim Subject As String = ""
        If nameform = "FACTURA" Then
            ' For FACTURA, NC and NDE an empty TextBox52 means a new document, so consec_dialo1
            ' supplies the number; COBRO uses consec instead.
            If TextBox52.Text = "" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = TextBox52.Text
            End If
            Body = Module1.aviso3 + Chr(13) + Chr(10) +
                     Module1.aviso4 + titulo_mail + " " + CB_39.Text + dctotoprint.ToString + Module1.aviso8 + Chr(13) + Chr(10) +
                     Module1.aviso5 + Chr(13) + Chr(10) +
                     Module1.aviso7 + Chr(13) + Chr(10) + Chr(13) + Chr(10) + "CysaRio"
            Subject = titulo_mail + " " + CB_39.Text + dctotoprint.ToString + " " + namefra_mail
        ElseIf nameform = "NC" Then
            If TextBox52.Text = "" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = TextBox52.Text
            End If
            Body = Module1.aviso3 + Chr(13) + Chr(10) +
                     Module1.aviso4 + " Nota Crédito N° " + dctotoprint.ToString + Module1.aviso8 + Chr(13) + Chr(10) +
                     Module1.aviso5 + Chr(13) + Chr(10) +
                     Module1.aviso7 + Chr(13) + Chr(10) + Chr(13) + Chr(10) + "CysaRio"
            Subject = "Nota Crédito N° " + dctotoprint.ToString + " " + namefra_mail
        ElseIf nameform = "NDE" Then
            If TextBox52.Text = "" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = TextBox52.Text
            End If
            Body = Module1.aviso3 + Chr(13) + Chr(10) +
                     Module1.aviso4 + " Nota Débito N° " + dctotoprint.ToString + Module1.aviso8 + Chr(13) + Chr(10) +
                     Module1.aviso5 + Chr(13) + Chr(10) +
                     Module1.aviso7 + Chr(13) + Chr(10) + Chr(13) + Chr(10) + "CysaRio"
            Subject = "Nota Débito N° " + dctotoprint.ToString + " " + namefra_mail
        ElseIf nameform = "COBRO" Then
            ' The receipt body and subject include valtotal and the company name; any other
            ' nameform leaves both Body and Subject empty.
            Body = Module1.aviso31 + valtotal.ToString + Chr(13) + Chr(10) + Chr(13) + Chr(10) +
                    Module1.aviso30 + Chr(13) + Chr(10) + Chr(13) + Chr(10) +
                    Module1.aviso28 + Module1.empresa + Module1.aviso29
            If TextBox52.Text = "" Then
                dctotoprint = consec
            Else
                dctotoprint = TextBox52.Text
            End If
            Subject = "Recibo de Pago N° " + dctotoprint.ToString + " Valor acentado " + valtotal.ToString + " " + Module1.empresa

        End If
        Using smtcl As New SmtpClient()
            ' Integer.Parse throws on a non-numeric port, and this method has no handler, so the
            ' exception reaches the caller.
            Dim Port1 As Integer = Integer.Parse(puerto_mail_1)
            Using mail As New MailMessage()
            smtcl.UseDefaultCredentials = False
            mail.From = New MailAddress(Mail_From)
            mail.Priority = MailPriority.High
            mail.Sender = New MailAddress(Mail_From)
            mail.Subject = Subject
            ' MailAddressCollection.Add accepts a comma-separated list, so several client
            ' addresses can be held in one string.
            mail.To.Add(correos_cliente_pdf)
            mail.Body = Body
            ' Creating an Attachment opens the file, so a missing file throws here, before
            ' anything is sent.
            Dim adjunto1 As Attachment = New Attachment(NombreArchivo)
            Dim adjunto2 As Attachment = New Attachment(NombreArchivo2)
            mail.Attachments.Add(adjunto1)
            mail.Attachments.Add(adjunto2)
            smtcl.Host = SmtpServer
            smtcl.Port = Port1
            smtcl.EnableSsl = True
            smtcl.Credentials = New Net.NetworkCredential(Mail_From, Passsw_From)
            ' ServerCertificateValidationCallback is process-wide, so this lambda applies to every
            ' later SSL connection in the application; it accepts a certificate only when there
            ' are no policy errors.
            ServicePointManager.ServerCertificateValidationCallback = Function(sender As Object, cert As X509Certificate, chain As X509Chain, policyErrors As SslPolicyErrors) policyErrors = SslPolicyErrors.None
            smtcl.Send(mail)

            Me.Text = titulo

            MessageBox.Show("Correo enviado correctamente", "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            adjunto1 = Nothing
            adjunto2 = Nothing
            ' Disposing the attachments releases their file handles, so the files can be rewritten
            ' or deleted afterwards.
            mail.Attachments.Dispose()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sets duplicado to "SI" when two rows of rLbx_2 share a key whose columns depend on nameform;
    ''' each row is compared only with the rows after it, and duplicado stays "NO" when no branch
    ''' matches.
    ''' </summary>
    Private Sub verduplicado()
        duplicado = "NO"

        If nameform = "FACTURA" Then
            For i = 1 To rLbx_2.Items.Count
                ' With T_e "03" the key also includes column 6, and ImeiDup keeps column 6 of the
                ' earlier row in the last duplicate pair found.
                If T_e = "03" Then
                    identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(2).Text + rLbx_2.Items(i - 1).SubItems(6).Text
                    For n = i + 1 To rLbx_2.Items.Count
                        If identico = rLbx_2.Items(n - 1).SubItems(1).Text + rLbx_2.Items(n - 1).SubItems(2).Text + rLbx_2.Items(n - 1).SubItems(6).Text Then
                            duplicado = "SI"
                            ImeiDup = rLbx_2.Items(i - 1).SubItems(6).Text
                        End If
                    Next
                Else
                    ' Keys are built by joining the column texts with no separator, so row A with
                    ' codes "X1" and "5" produces the key "X15".
                    identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(2).Text
                    For n = i + 1 To rLbx_2.Items.Count
                        If identico = rLbx_2.Items(n - 1).SubItems(1).Text + rLbx_2.Items(n - 1).SubItems(2).Text Then
                            duplicado = "SI"
                        End If
                    Next
                End If
            Next
        ElseIf nameform = "COBRO" Then
            For i = 1 To rLbx_2.Items.Count
                identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(2).Text
                For n = i + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(n - 1).SubItems(1).Text + rLbx_2.Items(n - 1).SubItems(2).Text Then
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "COMPRA" Then
            For i = 1 To rLbx_2.Items.Count
                identico = rLbx_2.Items(i - 1).SubItems(1).Text
                For n = i + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(n - 1).SubItems(1).Text Then
                        ' item_duplicado keeps the code and description of the later matching row
                        ' for use in a message.
                        item_duplicado = ":  " + identico + " " + rLbx_2.Items(n - 1).SubItems(2).Text
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "NUEVO_GASTO" Then
            For i = 1 To rLbx_2.Items.Count
                identico = rLbx_2.Items(i - 1).SubItems(1).Text
                For n = i + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(n - 1).SubItems(1).Text Then
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "PEDIDO" And rLbx_2.Columns.Count > 8 Then
            For i = 1 To rLbx_2.Items.Count
                identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(4).Text
                For n = i + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(n - 1).SubItems(1).Text + rLbx_2.Items(n - 1).SubItems(4).Text Then
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "PEDIDO" And codempresa = "CR020" Then
            For i = 0 To rLbx_2.Items.Count
                For n = i + 1 To rLbx_2.Items.Count
                    ' Here duplicado becomes "SIN_IVA" when any row's column 6 compares equal to
                    ' zero, which happens through numeric conversion of the text.
                    If rLbx_2.Items(n - 1).SubItems(6).Text = 0.0 Then
                        duplicado = "SIN_IVA"
                    End If
                Next
            Next
        ElseIf nameform = "CRUCE_CL" And rLbx_2.Items.Count > 0 Then
            ' Both cross branches compare the row currently selected in rLbx_1 against every row
            ' of rLbx_2, so a selection in rLbx_1 is needed.
            identico = rLbx_1.SelectedItems.Item(0).SubItems(1).Text
            For n = 1 To rLbx_2.Items.Count
                If identico = rLbx_2.Items(n - 1).SubItems(1).Text Then
                    duplicado = "SI"
                End If
            Next
        ElseIf nameform = "CRUCE_PV" And rLbx_2.Items.Count > 0 Then
            identico = rLbx_1.SelectedItems.Item(0).SubItems(1).Text
            For n = 1 To rLbx_2.Items.Count
                If identico = rLbx_2.Items(n - 1).SubItems(1).Text Then
                    duplicado = "SI"
                End If
            Next

        End If


    End Sub

    ''' <summary>
    ''' For the client in Lb_12, reads the PARK value into cupo_asig and the computed outstanding
    ''' balance into deuda_pend; nothing happens when Lb_12 is empty.
    ''' </summary>
    Private Sub vercartera()
        If Lb_12.Text <> "" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = "Checking client..."
            conexionppal()
            ' The balance is the amount invoiced with FORMA_PAGO above zero, minus the
            ' non-annulled payments summed from cr_table8det, minus VR_1*VR_5 from non-annulled
            ' cr_table9det rows; ISNULL makes each missing part zero, so 500 invoiced less 120 and
            ' 30 gives 350.
            Sql.CommandText = "select A2.PARK, " +
                                     "ISNULL((select sum(V3.FACTURADO) from cr_view3 V3 " +
                                     "where V3.COMPANY = A2.COMPANY AND A2.APTO = V3.APTO " +
                                     "AND V3.FORMA_PAGO > 0 GROUP BY V3.APTO),0) -" +
                                     "ISNULL((select sum(C7.VR_1+C7.VR_2+C7.VR_3+C7.VR_4+C7.VR_5) from cr_table8 A8, cr_table8det C7, cr_view3 V3 " +
                                     "where C7.DOCUMENT = A8.DOCUMENT AND A2.COMPANY = V3.COMPANY AND (A8.ANNUL IS NULL OR A8.ANNUL <> 'S') AND " +
                                     "V3.APTO = A2.APTO AND V3.DOC_COMP = C7.FACTURA  AND C7.COMPANY = V3.COMPANY GROUP BY V3.APTO),0) -" +
                                     "ISNULL((select sum(B9.VR_1*B9.VR_5) from cr_table9 A9, cr_table9det B9, cr_view3 V3 where(A9.DOCUMENT = B9.DOCUMENT " +
                                     "And B9.FACTURA = V3.DOC_COMP And B9.COMPANY = V3.COMPANY) " +
                                     "AND V3.APTO = A2.APTO AND A2.COMPANY = A2.COMPANY AND V3.COMPANY = A2.COMPANY AND V3.FORMA_PAGO > 0 " +
                                     "AND (A9.ANNUL IS NULL OR A9.ANNUL <> 'S') GROUP BY V3.APTO),0) " +
                                     "from cr_table2 A2 Where A2.COMPANY = @camp1 AND A2.APTO = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then
                recSet.Read()
                ' When TextBox52 holds an existing document, valtotal is added to the limit, so a
                ' PARK of 1000 with valtotal 200 yields 1200.
                If TextBox52.Text <> "" Then
                    cupo_asig = recSet(0) + valtotal
                Else
                    cupo_asig = recSet(0)
                End If
                deuda_pend = recSet(1)
            Else
                ' An unknown client yields zero for both the limit and the balance.
                cupo_asig = 0
                deuda_pend = 0
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
    End Sub
End Class
