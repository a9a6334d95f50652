' Saves two kinds of records for the order form and also checks rows and client balance and sends
' documents by mail. savTrasCajaBanco and savGestion check the input, open the connection with
' conexionppal, and run SQL through the shared Sql command and recSet reader. They clear the
' parameters after each execute so that the next statement can reuse the same names. verduplicado
' sets the duplicado flag, vercartera fills cupo_asig and deuda_pend, and enviar_Mail builds and
' sends a message with two attached files. With Option Compare Text, string equality tests such as
' nameform = "FACTURA" and the row key comparisons ignore case.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Security.Cryptography
Imports System.Net


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    'variables mod sendgrip mail pdf
    'variables mod sendgrip mail pdf

    Private Sub savTrasCajaBanco()
        ' Any runtime error jumps to FALSO, which clears the parameters and closes the reader and
        ' connection before it shows Err.Description.
        On Error GoTo FALSO
        ' The amount must be present and val1 must be nonzero. The two account combos are required
        ' only while they are visible.
        If TB_5.Text = "" Or val1 = 0 Then
            MsgBox(aviso9 + " " + rLb_5.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_5.Focus()
            Exit Sub
        End If
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        If CB_39.Text = "" And CB_39.Visible = True Then
            MsgBox(aviso9 + " " + rLb_39.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_39.Focus()
            Exit Sub
        End If
        ' validacionSQL returning True means the text was rejected, so focus goes back to that
        ' field and nothing is saved.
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
        ' Rounds the amount to zero decimals with the culture's group separators, for example
        ' "1234.6" becomes "1,235" under en-US. The same text is shown again and sent as @camp6.
        val5 = FormatNumber(TB_5.Text, 0, , , )
        TB_5.Text = val5
        Call conexionppal()
        fecha_pago = (Lb_3.Text)
        ' The procedure's return value comes back as a one-column result row, so it can be read
        ' through the reader.
        Sql.CommandText = "DECLARE	@return_value int EXEC @return_value = [dbo].[spProcedimiento99TEMP] @camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@camp8 SELECT  'Return Value' = @return_value"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
        ' The company code is prefixed to both selected account codes, for example company "CR01"
        ' and account "1105" give "CR011105".
        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & CB_30.Text
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa & CB_39.Text
        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_5.Text
        Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Trim(TB_10.Text)
        ' The date comes from Lb_3's text and is sent as a yyyy/MM/dd string.
        Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            ' The message shows the returned number minus one and the returned number itself. For
            ' example, a return value of 57 is shown as "56 Y 57".
            MsgBox("TRASLADO DE CAJA Y BANCOS GRABADO CORRECTAMENTE: " + (recSet(0) - 1).ToString + " Y " + recSet(0).ToString, MsgBoxStyle.Information, "POS Mobile")
        Else
            MsgBox("TRASLADO DE CAJA Y BANCOS NO SE GRABO", MsgBoxStyle.Critical, "CalvaTo")
        End If
        ' The form is reset only after the message, so the user sees the result before the fields
        ' clear.
        limpiar()
        datConnection.Close()
        Exit Sub
FALSO:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub savGestion()
        ' Errors go to FALSO, which frees the shared command, reader and connection.
        On Error GoTo FALSO
        ' Both the invoice field TB_1 and the remark TB_10 are required.
        If TB_1.Text = "" Then
            MsgBox(aviso9 + " " + rLb_1.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If
        If TB_10.Text = "" Then
            MsgBox(aviso9 + " " + rLb_10.Text + " " + aviso10, MsgBoxStyle.Critical)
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
        Call conexionppal()
        ' Checks whether the number typed in TextBox52 already exists for this company. If it
        ' does, the save below inserts nothing and only shows aviso32.
        Sql.CommandText = "Select DOCUMENT from [cr_table10] Where DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        ' The reader is closed here because the same connection runs the next query.
        recSet.Close()
        Mensaje = aviso14 'mensaje mode insert
        ' vbDefaultButton2 makes No the default answer, so pressing Enter cancels the save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' IsNull turns an empty table into 0, so the first record for a company gets number 1.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table10] Where COMPANY = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            recSet.Read()
            ' For example, a current maximum of 41 gives 42 for the new record.
            consec = (recSet(0) + 1)
            recSet.Close()
            If modific = "NO" Then
                Sql.CommandText = "insert into cr_table10 (DOC_COMP, COMPANY, FACTURA, OBSERV ) values(@camp1, @camp2, @camp3, @camp4)"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec.ToString
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Connection = datConnection
                ' The INSERT runs through ExecuteReader, and the empty reader is closed at once so
                ' the connection is free.
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & consec.ToString
                ' After the message is built, consec moves past the number just used, for example
                ' from 42 to 43.
                consec = consec + 1
            ElseIf modific = "SI" Then
                mensajefin = aviso32
            End If
            MsgBox(mensajefin, MsgBoxStyle.Information, "CalvaTo")
            limpiar()
        End If
        ' The connection is closed on both answers. Choosing No leaves the form unchanged.
        datConnection.Close()
        Exit Sub
FALSO:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub enviar_Mail()
        ' The sender address and password are stored encrypted and are decrypted with Simple3Des
        ' using a fixed key.
        Dim smtpHost As String = smtp_mail_1
        Dim passwordHash As String = "<ENCRYPTION_KEY>"
        Dim objDES As New Simple3Des(passwordHash)
        Dim email As String = objDES.DecryptData(correo_pdf)
        Dim passwordMail As String = objDES.DecryptData(passw_pdf)
        Dim correo As String = email
        Dim passwCorreo As String = passwordMail
        Dim texto_pdf As String = ""
        Dim titulo_pdf As String = ""
        ' The subject and body depend on nameform. For any other value both stay empty.
        If nameform = "FACTURA" Then
            texto_pdf = aviso3 + vbCrLf + aviso4 + titulo_mail + " " + CB_39.Text + dctotoprint.ToString + aviso8 + vbCrLf + aviso5 + vbCrLf + aviso7 +
                vbCrLf + vbCrLf + "CysaRio"
            ' A blank TextBox52 means a new document, so its number comes from consec_dialo1.
            ' Otherwise the typed number is used, and CInt throws if it is not numeric.
            If TextBox52.Text = "" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = CInt(TextBox52.Text)
            End If
            titulo_pdf = titulo_mail + " " + CB_39.Text + dctotoprint.ToString + " " + namefra_mail
        ElseIf nameform = "NC" Then
            texto_pdf = aviso3 + vbCrLf + aviso4 + " Nota Crédito N° " + dctotoprint.ToString + aviso8 + vbCrLf + aviso5 + vbCrLf + aviso7 +
                vbCrLf + vbCrLf + "CysaRio"
            If TextBox52.Text = "" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = CInt(TextBox52.Text)
            End If
            titulo_pdf = "Nota Crédito N° " + dctotoprint.ToString + " " + namefra_mail
        ElseIf nameform = "NDE" Then
            texto_pdf = aviso3 + vbCrLf + aviso4 + " Nota Débito N° " + dctotoprint.ToString + aviso8 + vbCrLf + aviso5 + vbCrLf + aviso7 +
                vbCrLf + vbCrLf + "CysaRio"
            If TextBox52.Text = "" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = CInt(TextBox52.Text)
            End If
            titulo_pdf = "Nota Débito N° " + dctotoprint.ToString + " " + namefra_mail
        ElseIf nameform = "COBRO" Then
            ' Receipts use valtotal and empresa in both the body and the subject instead of the
            ' invoice-style text.
            texto_pdf = aviso31 + valtotal.ToString + vbCrLf + vbCrLf + aviso30 + vbCrLf + vbCrLf + aviso28 + empresa + aviso29
            If TextBox52.Text = "" Then
                ' For COBRO the new-document number comes from consec rather than consec_dialo1.
                dctotoprint = consec
            Else
                dctotoprint = CInt(TextBox52.Text)
            End If
            titulo_pdf = "Recibo de Pago N° " + dctotoprint.ToString + " Valor acentado " + valtotal.ToString + " " + empresa
        End If

        ' The Using block disposes both the client and the message, even when Send throws.
        Using smtp As New SmtpClient, mail As New MailMessage()
            ' Integer.Parse throws on an empty or non-numeric port before the message is filled.
            Dim smtpPort As Integer = Integer.Parse(puerto_mail_1)

            smtp.UseDefaultCredentials = False
            'crear mensaje
            mail.From = New System.Net.Mail.MailAddress(correo)
            mail.Priority = System.Net.Mail.MailPriority.High
            mail.Sender = New System.Net.Mail.MailAddress(correo)
            mail.Subject = titulo_pdf   'titulo correo
            ' Adding a string lets correos_cliente_pdf hold several addresses separated by commas.
            mail.To.Add(correos_cliente_pdf)
            mail.Body = texto_pdf 'cuerpo correo
            'adjuntos
            Dim attachment As System.Net.Mail.Attachment
            ' Each Attachment opens its file when it is constructed, so a missing NombreArchivo or
            ' NombreArchivo2 throws before anything is sent.
            attachment = New System.Net.Mail.Attachment(NombreArchivo)
            mail.Attachments.Add(attachment)
            Dim attachment2 As System.Net.Mail.Attachment
            attachment2 = New System.Net.Mail.Attachment(NombreArchivo2)
            mail.Attachments.Add(attachment2)

            smtp.Host = smtpHost
            smtp.Port = smtpPort
            smtp.EnableSsl = True
            smtp.Credentials = New Net.NetworkCredential(correo, passwCorreo)
            ' The callback is set on the process-wide ServicePointManager. It accepts a server
            ' certificate only when there are no policy errors, and it stays in effect for later
            ' connections.
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(ByVal s As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal policyErrors As SslPolicyErrors) policyErrors = SslPolicyErrors.None
            ' enviar_Mail has no error handler, so a failed send goes to the caller. The title and
            ' confirmation change only after a successful send.
            smtp.Send(mail)
            Me.Text = titulo
            MessageBox.Show("Correo enviado correctamente", "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)

            attachment = Nothing
            attachment2 = Nothing
            ' Releases the attachment file handles so the files can be used again once the mail is
            ' out.
            mail.Attachments.Dispose()
        End Using
    End Sub
    Private Sub verduplicado()
        ' The flag is reset on every call. Once a branch sets it to "SI" it stays set, and the
        ' last matching pair decides ImeiDup or item_duplicado.
        duplicado = "NO"
        If nameform = "FACTURA" Then
            ' Each row is compared with every later row, so every pair is checked exactly once.
            For u As Integer = 1 To rLbx_2.Items.Count
                ' When T_e is "03", the key also includes column 6, and the matching value is kept
                ' in ImeiDup.
                If T_e = "03" Then
                    identico = rLbx_2.Items(u - 1).SubItems(1).Text + rLbx_2.Items(u - 1).SubItems(2).Text + rLbx_2.Items(u - 1).SubItems(6).Text
                    For i As Integer = u + 1 To rLbx_2.Items.Count
                        If identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(2).Text + rLbx_2.Items(i - 1).SubItems(6).Text Then
                            duplicado = "SI"
                            ImeiDup = rLbx_2.Items(u - 1).SubItems(6).Text
                        End If
                    Next
                Else
                    ' Otherwise the key joins columns 1 and 2, for example "A10" and "RED" give
                    ' "A10RED".
                    identico = rLbx_2.Items(u - 1).SubItems(1).Text + rLbx_2.Items(u - 1).SubItems(2).Text
                    For i As Integer = u + 1 To rLbx_2.Items.Count
                        If identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(2).Text Then
                            duplicado = "SI"
                        End If
                    Next
                End If
            Next
        ElseIf nameform = "COBRO" Then
            For u As Integer = 1 To rLbx_2.Items.Count
                identico = rLbx_2.Items(u - 1).SubItems(1).Text + rLbx_2.Items(u - 1).SubItems(2).Text
                For i As Integer = u + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(2).Text Then
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "COMPRA" Then
            For u As Integer = 1 To rLbx_2.Items.Count
                ' COMPRA uses column 1 alone as the key.
                identico = rLbx_2.Items(u - 1).SubItems(1).Text
                For i As Integer = u + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(i - 1).SubItems(1).Text Then
                        ' Builds the text that names the repeated code and its column 2 value for
                        ' a later message.
                        item_duplicado = ":  " + identico + " " + rLbx_2.Items(i - 1).SubItems(2).Text 'se coloca el mensaje solo con armar el cuadro de comandos
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "NUEVO_GASTO" Then
            For u As Integer = 1 To rLbx_2.Items.Count
                ' NUEVO_GASTO also uses column 1 alone as the key, but records no item text.
                identico = rLbx_2.Items(u - 1).SubItems(1).Text
                For i As Integer = u + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(i - 1).SubItems(1).Text Then
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "PEDIDO" And rLbx_2.Columns.Count > 8 Then
            For u As Integer = 1 To rLbx_2.Items.Count
                identico = rLbx_2.Items(u - 1).SubItems(1).Text + rLbx_2.Items(u - 1).SubItems(4).Text
                For i As Integer = u + 1 To rLbx_2.Items.Count
                    If identico = rLbx_2.Items(i - 1).SubItems(1).Text + rLbx_2.Items(i - 1).SubItems(4).Text Then
                        duplicado = "SI"
                    End If
                Next
            Next
        ElseIf nameform = "PEDIDO" And codempresa = "CR020" Then
            ' Sets "SIN_IVA" when any row's column 6 converts to zero. CDbl throws on non-numeric
            ' text, and this routine has no handler.
            For u As Integer = 0 To rLbx_2.Items.Count
                For i As Integer = u + 1 To rLbx_2.Items.Count
                    If 0 = CDbl(rLbx_2.Items(i - 1).SubItems(6).Text) Then
                        duplicado = "SIN_IVA"
                    End If
                Next
            Next
        ElseIf nameform = "CRUCE_CL" And rLbx_2.Items.Count > 0 Then
            ' Compares the selected row of rLbx_1 against every row of rLbx_2. This needs a
            ' selection in rLbx_1, or SelectedItems(0) throws.
            identico = rLbx_1.SelectedItems(0).SubItems(1).Text
            For i As Integer = 1 To rLbx_2.Items.Count
                If identico = rLbx_2.Items(i - 1).SubItems(1).Text Then
                    duplicado = "SI"
                End If
            Next
        ElseIf nameform = "CRUCE_PV" And rLbx_2.Items.Count > 0 Then
            ' Same check as CRUCE_CL, for the CRUCE_PV form.
            identico = rLbx_1.SelectedItems(0).SubItems(1).Text
            For i As Integer = 1 To rLbx_2.Items.Count
                If identico = rLbx_2.Items(i - 1).SubItems(1).Text Then
                    duplicado = "SI"
                End If
            Next
        End If
    End Sub
    Private Sub vercartera()
        ' Nothing is queried and both totals keep their old values when Lb_12 is empty.
        If Lb_12.Text <> "" Then
            Cursor = Cursors.WaitCursor
            Me.Text = "Checking client..."
            Call conexionppal()
            ' The first column is A2.PARK. The second is invoiced amounts with FORMA_PAGO > 0,
            ' minus payment lines VR_1..VR_5 from cr_table8det, minus VR_1*VR_5 from cr_table9det.
            ' Annulled documents are left out, and ISNULL turns each missing part into 0.
            Sql.CommandText = "select A2.PARK, ISNULL((select sum(V3.FACTURADO) from cr_view3 V3 where V3.COMPANY = A2.COMPANY AND A2.APTO = V3.APTO AND V3.FORMA_PAGO > 0 GROUP BY V3.APTO),0) -ISNULL((select sum(C7.VR_1+C7.VR_2+C7.VR_3+C7.VR_4+C7.VR_5) from cr_table8 A8, cr_table8det C7, cr_view3 V3 where C7.DOCUMENT = A8.DOCUMENT AND A2.COMPANY = V3.COMPANY AND (A8.ANNUL IS NULL OR A8.ANNUL <> 'S') AND V3.APTO = A2.APTO AND V3.DOC_COMP = C7.FACTURA  AND C7.COMPANY = V3.COMPANY GROUP BY V3.APTO),0) -ISNULL((select sum(B9.VR_1*B9.VR_5) from cr_table9 A9, cr_table9det B9, cr_view3 V3 where(A9.DOCUMENT = B9.DOCUMENT And B9.FACTURA = V3.DOC_COMP And B9.COMPANY = V3.COMPANY) AND V3.APTO = A2.APTO AND A2.COMPANY = A2.COMPANY AND V3.COMPANY = A2.COMPANY AND V3.FORMA_PAGO > 0 AND (A9.ANNUL IS NULL OR A9.ANNUL <> 'S') GROUP BY V3.APTO),0) from cr_table2 A2 Where A2.COMPANY = @camp1 AND A2.APTO = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                ' When TextBox52 holds an existing document number, valtotal is added back to the
                ' first column. For example, 500000 plus 120000 gives cupo_asig 620000.
                If TextBox52.Text <> "" Then
                    cupo_asig = recSet(0) + valtotal
                Else
                    cupo_asig = recSet(0)
                End If
                deuda_pend = recSet(1)
            Else
                ' A client that is not found gets zero for both values.
                cupo_asig = 0
                deuda_pend = 0
            End If
            recSet.Close()
            datConnection.Close()
            ' The cursor and title are restored only on a normal return, because this routine has
            ' no error handler.
            Cursor = Cursors.Default
            Me.Text = titulo
        End If
    End Sub
End Class
