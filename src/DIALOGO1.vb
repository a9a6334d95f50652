' Lets the user print a finished document, save it as a PDF, or cancel. When hab_Pos_m_fe is "S",
' the document is first pushed through electronic submission. Both action handlers load the
' document row through a stored procedure into the public fields. When the stored state is "1"
' they run a pre-check and then one of the sender methods; for some other states they ask
' solo_consulta_DIAN for the current status instead. solo_consulta_DIAN overwrites rpta_serv_DIAN,
' cufe, datos_QR and estado_cufe, and the handlers read those fields afterwards to decide whether
' to call crear_qr and hand doc_a_imp to PEDIDO for output. Option Compare Text makes every string
' comparison in the file case-insensitive, so "s" matches "S".
Option Compare Text
Imports System.IO
Public Class DIALOGO1
    Public doc_a_imp As Integer
    ''' <summary>
    ''' Only "S" turns on the electronic path. Any other value skips every database and service
    ''' step, and the handlers go straight to printing.
    ''' </summary>
    Public hab_Pos_m_fe As String
    ''' <summary>
    ''' Reply text from the last service call. Only its leading characters are tested. For example,
    ''' a reply beginning "7200002" lets CBTf1_Click print, and one beginning "0" lets CBTf2_Click
    ''' build the PDF.
    ''' </summary>
    Public rpta_serv_DIAN As String
    ''' <summary>
    ''' Document kind, which selects the lookup procedure, the column layout and the sender. The
    ''' messages in solo_consulta_DIAN name "1" invoice, "2" debit note, "3" credit note, "5"
    ''' payroll, "6" payroll adjustment and "7" support document.
    ''' </summary>
    Public tip_doc As String
    ''' <summary>
    ''' Results of the File.Exists checks on the marker files. They are only used to decide whether
    ''' a folder has to be created.
    ''' </summary>
    Public exists As Boolean
    Public exists2 As Boolean
    Public nit As String
    Public InvoiceNumber As String
    ''' <summary>
    ''' IsueDate holds the date as yyyy-MM-dd joined to the time with "T". IsueDate_QR packs the
    ''' date as yyyyMMdd and drops the colons from the time, so a time of 14:05:30 becomes 140530.
    ''' </summary>
    Public IsueDate As String
    Public IsueDate_QR As String
    Public username As String
    Public paswword_fe As String
    ''' <summary>
    ''' cufe and estado_cufe are read from the document row and later overwritten by the status
    ''' reply. A state of "1" routes the handlers to a sender, and "4" lets them output at once.
    ''' </summary>
    Public cufe As String
    Public estado_cufe As String
    Public tipodoc As String
    ''' <summary>
    ''' State written back after a successful status reply. This code only ever sets it to "4".
    ''' </summary>
    Public estado_fact_cysario As String
    Public doc_cliente As String
    Public ruta_fe As String
    ''' <summary>
    ''' Taken from Camp2 of the status reply and passed to crear_qr before output.
    ''' </summary>
    Public datos_QR As String
    Public base_valor As String
    Public iva_valor As String
    Public otros_imp As String
    Public total_valor As String
    ''' <summary>
    ''' Built only for types 1, 2 and 3, from nit left-padded with zeros to ten characters plus a
    ''' hexadecimal part. For example, nit 900123 becomes 0000900123.
    ''' </summary>
    Public name_of_xml As String
    Public Url_Dian As String
    ''' <summary>
    ''' A value of "0" makes solo_consulta_DIAN skip the service query, and makes the debit and
    ''' credit note senders use their alternate service address. The type-1 layout never reads this
    ''' field, so for invoices an earlier value still governs.
    ''' </summary>
    Public tipo_ambiente As String
    Public dirname As String
    Public startPath As String
    Public zipPath As String
    ''' <summary>
    ''' Sets the captions from the shared av_ texts and the resting button images, then shows any
    ''' pending mensajefin before the user acts.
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
        ' In local-only mode the PDF button is hidden, so only print and cancel remain, and focus
        ' goes to print.
        If ing_solo_local = "S" Then
            CBTf2.Visible = False
            CBTf1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' KeyData combines the key with its modifiers, so only an unmodified C closes the dialog. M,
    ''' and P for one specific user, return before that check.
    ''' </summary>
    Private Sub PEDIDO_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyData = Keys.M Then Exit Sub
        If e.KeyData = Keys.P And usuario = "usuario@correo.example" Then Exit Sub
        If e.KeyData = Keys.C Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Print handler. It refreshes the invoice data and its electronic status, sends the document
    ''' when it is still pending, prints or explains why not, and then clears the order and closes.
    ''' </summary>
    Private Sub CBTf1_Click(sender As Object, e As EventArgs) Handles CBTf1.Click
        If hab_Pos_m_fe = "S" Then
            ' Sql and recSet are shared objects reused by every query. Parameters are cleared
            ' right after executing, because adding @emp again to a command that still holds it
            ' would declare the name twice and make the next execution fail.
            Call conexionppal()
            ' Parameters bind by name, so @camp2 (the prefix from PEDIDO.CB_39) and @camp1
            ' (doc_a_imp) may be added in any order.
            Sql.CommandText = "exec spProcedimiento128_WEB_21 @emp, @camp2, @camp1"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = doc_a_imp
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' Only the first row is read. With no row, every field keeps the value it held before
            ' this click.
            If recSet.HasRows Then
                recSet.Read()
                nit = recSet(5)
                ' The printed number is the prefix followed by column 8. For example, prefix "FE"
                ' and number 1503 give "FE1503".
                InvoiceNumber = PEDIDO.CB_39.Text & recSet(8).ToString
                IsueDate = Format(recSet((9)), "yyyy-MM-dd") & "T" & recSet(10)
                IsueDate_QR = Format(recSet((9)), "yyyyMMdd") & Replace(recSet(10), ":", "")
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
                name_of_xml = "face_f" & nit.padleft(10, "0") & Hex((recSet(3) + recSet(8)).ToString)
            End If
            recSet.Close()
            datConnection.Close()
            Dim mensaje As String = "N"
            Dim msg1 As String = "N"
            Dim msg2 As String = "N"
            ' State "1" means the document has not been sent yet. The pre-check procedure runs
            ' first, and its reply can block the send.
            If estado_cufe = "1" Then
                Call conexionppal()
                ' Returns three text columns where "N" means nothing to report. msg1 and msg2 are
                ' only shown, while a non-"N" mensaje stops the send.
                Sql.CommandText = "EXEC [spProcedimiento131] @emp, @camp2, @camp3"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = PEDIDO.Lb_12.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    mensaje = recSet(0)
                    msg1 = recSet(1)
                    msg2 = recSet(2)
                End If
                recSet.Close()
                datConnection.Close()
                If msg1 <> "N" Then
                    MessageBox.Show(msg1)
                End If
                If msg2 <> "N" Then
                    MessageBox.Show(msg2)
                End If
                ' A blocking message is shown as critical and fact_elect is skipped. Printing
                ' below still goes by whatever rpta_serv_DIAN and estado_cufe already hold.
                If mensaje <> "N" Then
                    MsgBox(mensaje, vbCritical)
                Else
                    Call fact_elect()
                End If
            Else
                ' Any state other than "1" or "4" triggers a status query, so a result from an
                ' earlier send is picked up before printing. For "4" no query runs, and datos_QR
                ' keeps its current value.
                If estado_cufe <> "4" Then
                    Call solo_consulta_DIAN()
                End If
            End If
        Else
            ' Without e-invoicing the number is simply the prefix followed by doc_a_imp.
            InvoiceNumber = PEDIDO.CB_39.Text & doc_a_imp.ToString
        End If
        ' Decides the output. State "4" and reply 7200002 print with the QR. Replies 7200001,
        ' 7200003, 7200004 and 7200005 only show their meaning. Any other reply is shown as an
        ' error but still printed. With e-invoicing off, output goes straight to the printer.
        If hab_Pos_m_fe = "S" And estado_cufe = "4" Then
            Call crear_qr(datos_QR)
            Pedido.consec_dialo1 = doc_a_imp
            Pedido.imp()
        Else
            If hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200002" Then
                Call crear_qr(datos_QR)
                Pedido.consec_dialo1 = doc_a_imp
                Pedido.imp()
            Else
                If hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200001" Then
                    MessageBox.Show("la factura no ha sido validada por la DIAN", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200003" Then
                        MessageBox.Show("la factura está en estado EN PROCESO DE VALIDACIÓN", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200004" Then
                            MessageBox.Show("la factura está en estado FALLIDA (Documento no cumple 1 o más validaciones de DIAN)", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            If hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 7) = "7200005" Then
                                MessageBox.Show("la factura está en estado ERROR (El xml no es válido)", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                ' With e-invoicing off, local-only mode skips crear_qr and prints
                                ' through imp_local instead of imp.
                                If hab_Pos_m_fe <> "S" Then
                                    If ing_solo_local <> "S" Then
                                        Call crear_qr("nada")
                                    End If
                                    Pedido.consec_dialo1 = doc_a_imp
                                    If ing_solo_local = "S" Then
                                        Pedido.imp_local()
                                    Else
                                        Pedido.imp()
                                    End If
                                Else
                                    ' An unrecognised reply is shown as an error and still printed
                                    ' with the current datos_QR.
                                    MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Call crear_qr(datos_QR)
                                    Pedido.consec_dialo1 = doc_a_imp
                                    Pedido.imp()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Runs on every branch, including those that only showed a message, so the order is
        ' cleared and the dialog closes even when nothing was printed.
        Pedido.limpiar()
        Me.Close()

    End Sub

    ''' <summary>
    ''' PDF handler. It loads the row for any document kind, sends it when its state is "1" or
    ''' re-queries it for states "3" and "4", and builds the PDF when the status allows.
    ''' </summary>
    Private Sub CBTf2_Click(sender As Object, e As EventArgs) Handles CBTf2.Click
        If hab_Pos_m_fe = "S" Then
            Call conexionppal()
            ' Each kind has its own lookup procedure with the same three parameters. Types 5 and 7
            ' share spProcedimiento182.
            If tip_doc = "1" Then
                Sql.CommandText = "exec spProcedimiento128_WEB_21 @emp, @camp2, @camp1"
            Else
                If tip_doc = "2" Then
                    Sql.CommandText = "exec spProcedimiento168_21 @emp, @camp2, @camp1"
                Else
                    If tip_doc = "3" Then
                        Sql.CommandText = "exec spProcedimiento133_WEB_21 @emp, @camp2, @camp1"
                    Else
                        If tip_doc = "5" Then
                            Sql.CommandText = "exec spProcedimiento182 @emp, @camp2, @camp1"
                        Else
                            If tip_doc = "6" Then
                                Sql.CommandText = "exec spProcedimiento191 @emp, @camp2, @camp1"
                            Else
                                If tip_doc = "7" Then
                                    Sql.CommandText = "exec spProcedimiento182 @emp, @camp2, @camp1"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = doc_a_imp
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                ' Column positions differ by procedure. Type 1 uses the same layout as printing,
                ' types 2 and 3 share one layout, and types 5, 6 and 7 only yield identity, path
                ' and state columns.
                If tip_doc = "1" Then
                    nit = recSet(5)
                    InvoiceNumber = PEDIDO.CB_39.Text & recSet(8).ToString
                    IsueDate = Format(recSet((9)), "yyyy-MM-dd") & "T" & recSet(10)
                    IsueDate_QR = Format(recSet((9)), "yyyyMMdd") & Replace(recSet(10), ":", "")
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
                    name_of_xml = "face_f" & nit.padleft(10, "0") & Hex((recSet(3) + recSet(8)).ToString)
                Else
                    If tip_doc = "2" Then
                        nit = recSet(0)
                        ' Notes are numbered "N" plus column 3, so document 45 becomes "N45".
                        ' Their date and time columns are used as text without Format.
                        InvoiceNumber = "N" & recSet(3).ToString()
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
                        ' Unlike invoices, the hexadecimal part of a note name comes from column 3
                        ' alone.
                        name_of_xml = "face_c" & nit.padleft(10, "0") & Hex(recSet(3).ToString)
                    Else
                        If tip_doc = "3" Then
                            nit = recSet(0)
                            InvoiceNumber = "N" & recSet(3).ToString()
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
                            name_of_xml = "face_c" & nit.padleft(10, "0") & Hex(recSet(3).ToString)
                        Else
                            ' Payroll, adjustment and support documents give only the ids, folder,
                            ' code, state and environment. The amounts and the QR fields are left
                            ' as they were.
                            If tip_doc = "5" Or tip_doc = "7" Then
                                nit = recSet(8)
                                doc_cliente = recSet(9)
                                ruta_fe = recSet(2)
                                cufe = recSet(3)
                                estado_cufe = recSet(5)
                                tipo_ambiente = recSet(4)
                            Else
                                If tip_doc = "6" Then
                                    nit = recSet(8)
                                    doc_cliente = recSet(9)
                                    ruta_fe = recSet(2)
                                    cufe = recSet(3)
                                    estado_cufe = recSet(5)
                                    tipo_ambiente = recSet(4)
                                Else
                                    If tip_doc = "7" Then
                                        nit = recSet(8)
                                        doc_cliente = recSet(9)
                                        ruta_fe = recSet(2)
                                        cufe = recSet(3)
                                        estado_cufe = recSet(5)
                                        tipo_ambiente = recSet(4)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            recSet.Close()
            datConnection.Close()
            Dim mensaje As String = "N"
            Dim msg1 As String = "N"
            Dim msg2 As String = "N"
            ' Sending by kind. Invoices pass spProcedimiento131 and then fact_elect. Debit and
            ' credit notes are sent without a pre-check. Payroll and adjustments pass
            ' spProcedimiento186, and support documents pass spProcedimiento210.
            If estado_cufe = "1" And tip_doc = "1" Then
                Call conexionppal()
                Sql.CommandText = "EXEC [spProcedimiento131] @emp, @camp2, @camp3"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = PEDIDO.Lb_12.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    mensaje = recSet(0)
                    msg1 = recSet(1)
                    msg2 = recSet(2)
                End If
                recSet.Close()
                datConnection.Close()
                If msg1 <> "N" Then
                    MessageBox.Show(msg1)
                End If
                If msg2 <> "N" Then
                    MessageBox.Show(msg2)
                End If
                If mensaje <> "N" Then
                    MsgBox(mensaje, vbCritical)
                Else
                    Call fact_elect()
                End If
            Else
                If estado_cufe = "1" And tip_doc = "2" Then
                    Call fact_elect_nde()
                Else
                    If estado_cufe = "1" And tip_doc = "3" Then
                        Call fact_elect_nc()
                    Else
                        ' The payroll pre-check follows the same three-column "N" convention as
                        ' the invoice one.
                        If estado_cufe = "1" And tip_doc = "5" Then
                            Call conexionppal()
                            Sql.CommandText = "EXEC [spProcedimiento186] @emp, @camp2, @camp3"
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
                            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = PEDIDO.Lb_12.Text
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            If recSet.HasRows Then
                                recSet.Read()
                                mensaje = recSet(0)
                                msg1 = recSet(1)
                                msg2 = recSet(2)
                            End If
                            recSet.Close()
                            datConnection.Close()
                            If msg1 <> "N" Then
                                MessageBox.Show(msg1)
                            End If
                            If msg2 <> "N" Then
                                MessageBox.Show(msg2)
                            End If
                            If mensaje <> "N" Then
                                MsgBox(mensaje, vbCritical)
                            Else
                                Call nomina_elect()
                            End If
                        Else
                            If estado_cufe = "1" And tip_doc = "6" Then
                                Call conexionppal()
                                Sql.CommandText = "EXEC [spProcedimiento186] @emp, @camp2, @camp3"
                                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
                                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = PEDIDO.Lb_12.Text
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                Sql.Parameters.Clear()
                                If recSet.HasRows Then
                                    recSet.Read()
                                    mensaje = recSet(0)
                                    msg1 = recSet(1)
                                    msg2 = recSet(2)
                                End If
                                recSet.Close()
                                datConnection.Close()
                                If msg1 <> "N" Then
                                    MessageBox.Show(msg1)
                                End If
                                If msg2 <> "N" Then
                                    MessageBox.Show(msg2)
                                End If
                                If mensaje <> "N" Then
                                    MsgBox(mensaje, vbCritical)
                                Else
                                    Call ajuste_nomina_elect()
                                End If
                            Else
                                If estado_cufe = "1" And tip_doc = "7" Then
                                    Call conexionppal()
                                    Sql.CommandText = "EXEC [spProcedimiento210] @emp, @camp2, @camp3"
                                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
                                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = PEDIDO.Lb_12.Text
                                    Sql.Connection = datConnection
                                    recSet = Sql.ExecuteReader
                                    Sql.Parameters.Clear()
                                    If recSet.HasRows Then
                                        recSet.Read()
                                        mensaje = recSet(0)
                                        msg1 = recSet(1)
                                        msg2 = recSet(2)
                                    End If
                                    recSet.Close()
                                    datConnection.Close()
                                    If msg1 <> "N" Then
                                        MessageBox.Show(msg1)
                                    End If
                                    If msg2 <> "N" Then
                                        MessageBox.Show(msg2)
                                    End If
                                    If mensaje <> "N" Then
                                        MsgBox(mensaje, vbCritical)
                                    Else
                                        Call doc_sop_elect()
                                    End If
                                Else
                                    ' Only states "4" and "3" re-query the status here. Any other
                                    ' state leaves the fields untouched before the PDF decision.
                                    If estado_cufe = "4" Or estado_cufe = "3" Then
                                        Call solo_consulta_DIAN()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' Without e-invoicing the number is the prefix followed by doc_a_imp.
            InvoiceNumber = PEDIDO.CB_39.Text & doc_a_imp
        End If
        ' A PDF is produced for state "4", a reply starting with "0", or with e-invoicing off.
        ' Any other reply ends with nothing saved.
        If hab_Pos_m_fe = "S" And estado_cufe = "4" Then
            Call crear_qr(datos_QR)
            Pedido.consec_dialo1 = doc_a_imp
            ' nit_fe is handed over only on the electronic paths. The non-electronic path below
            ' leaves it unset.
            Pedido.nit_fe = nit
            Pedido.Print_Pdf()
        Else
            If hab_Pos_m_fe = "S" And Mid(rpta_serv_DIAN, 1, 1) = "0" Then
                Call crear_qr(datos_QR)
                Pedido.consec_dialo1 = doc_a_imp
                Pedido.nit_fe = nit
                Pedido.Print_Pdf()
            Else
                If hab_Pos_m_fe <> "S" Then
                    ' With e-invoicing off, crear_qr receives the fixed text "opa" before the PDF
                    ' is built.
                    Call crear_qr("opa")
                    Pedido.consec_dialo1 = doc_a_imp
                    Pedido.Print_Pdf()
                End If
            End If
        End If
        ' Always clears the order and closes, whether or not a PDF was produced.
        Pedido.limpiar()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Cancel clears the order and closes without any database or service work.
    ''' </summary>
    Private Sub CBTf3_Click(sender As Object, e As EventArgs) Handles CBTf3.Click
        Pedido.limpiar()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Asks the service for the current status of doc_a_imp, copies the reply fields, and on a
    ''' success reply records the code and state "4" in the database. All three sender methods call
    ''' it.
    ''' </summary>
    Private Sub solo_consulta_DIAN()
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim CodEmpresa_str As String = PEDIDO.CB_39.Text
        Dim docum As Integer = doc_a_imp
        Dim tip_docu As String = tip_doc
        Dim msgdoc As String = ""
        Dim url_FE As String = ""
        ' When tipo_ambiente is "0" no query is made. rpta_serv_DIAN then keeps its earlier value,
        ' and the result check below still runs on it.
        If tipo_ambiente <> "0" Then
            url_FE = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            Dim tipdocDIAN As String = ""
            ' Maps the document kind to the service code and to the label used in the messages.
            ' Types 1 to 3 stay on the invoice service address.
            If tip_docu = "1" Then
                tipdocDIAN = "Fe0004_Z"
                msgdoc = "Factura"
            Else
                If tip_docu = "2" Then
                    tipdocDIAN = "Fe0003_L"
                    msgdoc = "Nota Débito"
                Else
                    If tip_docu = "3" Then
                        tipdocDIAN = "Fe0006_Z"
                        msgdoc = "Nota Crédito"
                    Else
                        ' Payroll-related kinds switch to the payroll service and make sure the
                        ' company's Nom_elect folder exists.
                        If tip_docu = "5" Then
                            tipdocDIAN = "Fe0010"
                            url_FE = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
                            msgdoc = "Nómina Electrónica"
                            ' The folder is created only when the marker file is missing.
                            ' CreateDirectory does nothing if the folder is already there.
                            exists2 = File.Exists("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                            If exists2 = False Then
                                Dim dirname As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Nom_elect/")
                                Dim filename As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                                Dim startPath As String = "C:/CalvaTo/" & codempresa & "/Nom_elect"
                                My.Computer.FileSystem.CreateDirectory(startPath)
                            End If
                        Else
                            If tip_docu = "6" Then
                                tipdocDIAN = "Ne0011"
                                url_FE = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
                                msgdoc = "Ajuste Nómina Electrónica"
                                exists2 = File.Exists("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                                If exists2 = False Then
                                    Dim dirname As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Nom_elect/")
                                    Dim filename As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                                    Dim startPath As String = "C:/CalvaTo/" & codempresa & "/Nom_elect"
                                    My.Computer.FileSystem.CreateDirectory(startPath)
                                End If
                            Else
                                If tip_docu = "7" Then
                                    tipdocDIAN = "Doc_Sop_2"
                                    url_FE = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
                                    msgdoc = "Documento Soporte Electrónico"
                                    exists2 = File.Exists("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                                    If exists2 = False Then
                                        Dim dirname As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Nom_elect/")
                                        Dim filename As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Nom_elect/testCysaRio.txt")
                                        Dim startPath As String = "C:/CalvaTo/" & codempresa & "/Nom_elect"
                                        My.Computer.FileSystem.CreateDirectory(startPath)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The Fac_elect folder is ensured for every kind that reaches this point.
            exists = File.Exists("C:/CalvaTo/" & codempresa & "/Fac_elect/testCysaRio.txt")
            If exists = False Then
                Dim dirname As String = System.IO.Path.GetDirectoryName("C:/CalvaTo/" & codempresa & "/Fac_elect/")
                Dim filename As String = System.IO.Path.GetFileName("C:/CalvaTo/" & codempresa & "/Fac_elect/testCysaRio.txt")
                Dim startPath As String = "C:/CalvaTo/" & codempresa & "/Fac_elect"
                My.Computer.FileSystem.CreateDirectory(startPath)
            End If
            ' All three invoice and note codes use the same query method, each passing its own
            ' code.
            If tipdocDIAN = "Fe0004_Z" Then
                Dim ArrRTADian1 As Object() = Nothing
                ArrRTADian1 = xml.consultar_factura_electronica_FE0004_L(tipdocDIAN, Swb, url_FE, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_KEY_PLACEHOLDER")
                ' Each array entry overwrites the four fields, so the last entry wins. With two
                ' entries the second one's reply, code, QR text and state remain, and an empty
                ' array leaves them unchanged.
                For i = 0 To ArrRTADian1.Length - 1
                    rpta_serv_DIAN = ArrRTADian1(i).Camp0.ToString
                    cufe = ArrRTADian1(i).Camp1.ToString
                    datos_QR = ArrRTADian1(i).Camp2.ToString
                    estado_cufe = ArrRTADian1(i).Camp3.ToString
                Next
            Else
                If tipdocDIAN = "Fe0003_L" Then
                    Dim ArrRTADian1 As Object() = Nothing
                    ArrRTADian1 = xml.consultar_factura_electronica_FE0004_L(tipdocDIAN, Swb, url_FE, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_KEY_PLACEHOLDER")
                    For i = 0 To ArrRTADian1.Length - 1
                        rpta_serv_DIAN = ArrRTADian1(i).Camp0.ToString
                        cufe = ArrRTADian1(i).Camp1.ToString
                        datos_QR = ArrRTADian1(i).Camp2.ToString
                        estado_cufe = ArrRTADian1(i).Camp3.ToString
                    Next
                Else
                    If tipdocDIAN = "Fe0006_Z" Then
                        Dim ArrRTADian1 As Object() = Nothing
                        ArrRTADian1 = xml.consultar_factura_electronica_FE0004_L(tipdocDIAN, Swb, url_FE, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_KEY_PLACEHOLDER")
                        For i = 0 To ArrRTADian1.Length - 1
                            rpta_serv_DIAN = ArrRTADian1(i).Camp0.ToString
                            cufe = ArrRTADian1(i).Camp1.ToString
                            datos_QR = ArrRTADian1(i).Camp2.ToString
                            estado_cufe = ArrRTADian1(i).Camp3.ToString
                        Next
                    Else
                        ' All three payroll-related codes use the payroll query method.
                        If tipdocDIAN = "Fe0010" Or tipdocDIAN = "Ne0011" Or tipdocDIAN = "Doc_Sop_2" Then
                            Dim ArrRTADian1 As Object() = Nothing
                            ArrRTADian1 = xml.consultar_nomina_electronica_FE0010(tipdocDIAN, Swb, url_FE, codempresa, PEDIDO.CB_39.Text, doc_a_imp, "SERVICE_KEY_PLACEHOLDER")
                            For i = 0 To ArrRTADian1.Length - 1
                                rpta_serv_DIAN = ArrRTADian1(i).Camp0.ToString
                                cufe = ArrRTADian1(i).Camp1.ToString
                                datos_QR = ArrRTADian1(i).Camp2.ToString
                                estado_cufe = ArrRTADian1(i).Camp3.ToString
                            Next
                        Else
                            ' A kind with no service code gets reply "0" and QR text "OPA". That
                            ' reply passes the success test below.
                            rpta_serv_DIAN = "0"
                            datos_QR = "OPA"
                        End If
                    End If
                End If
            End If
        End If
        ' Success means the reply starts with "98", "00" or "0". For example, "00 Procesado"
        ' passes and stores state "4", while "99 ..." falls through to the FALLIDA message.
        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            estado_fact_cysario = "4"
            MessageBox.Show("la " & msgdoc & " está en estado EXITOSA", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call conexionppal()
            ' Types 1, 2 and 3 record through their procedures; payroll and support documents
            ' (cr_table16) and payroll adjustments (cr_table17) are updated here.
            If tip_doc = "1" Then
                Sql.CommandText = "exec spProcedimiento130 @emp, @camp2, @camp1, @cufe, @estado"
            Else
                If tip_doc = "2" Then
                    Sql.CommandText = "exec spProcedimiento155 @emp, @camp2, @camp1, @cufe, @estado"
                Else
                    If tip_doc = "3" Then
                        Sql.CommandText = "exec spProcedimiento135 @emp, @camp2, @camp1, @cufe, @estado"
                    Else
                        If tip_doc = "5" Or tip_doc = "7" Then
                            Sql.CommandText = "Update cr_table16 Set CUFE = @cufe, ESTADO_CUFE = @estado WHERE COMPANY = @emp AND TIP_CONS = @camp2 AND DOC_COMP = @camp1"
                        ElseIf tip_doc = "6" Then
                            Sql.CommandText = "Update cr_table17 Set CUNE = @cufe, ESTADO_CUNE = @estado WHERE COMPANY = @emp AND TIP_CONS = @camp2 AND DOC_COMP = @camp1"
                        End If
                    End If
                End If
            End If
            ' The number is bound as VarChar. ExecuteReader runs both the procedures and the
            ' UPDATE statements, and the result of Read is ignored before closing.
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@cufe", SqlDbType.VarChar).Value = cufe
            Sql.Parameters.Add("@estado", SqlDbType.VarChar).Value = estado_fact_cysario
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = doc_a_imp
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = PEDIDO.CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            recSet.Close()
            datConnection.Close()
        Else
            If Mid(rpta_serv_DIAN, 1, 1) = "0" Then
                MessageBox.Show("la " & msgdoc & " está en estado RECIBIDA", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Replies starting "66" or "99" get fixed texts. Any other reply is shown verbatim
                ' as an error.
                If Mid(rpta_serv_DIAN, 1, 2) = "66" Then
                    MessageBox.Show("SET TRACKID RECHAZADO", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If Mid(rpta_serv_DIAN, 1, 2) = "99" Then
                        MessageBox.Show("la " & msgdoc & " está en estado FALLIDA (Documento no cumple 1 o más validaciones de DIAN)", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends the invoice through the invoice service and shows the reply. It re-queries the status
    ''' on a success prefix and warns to retry later on "50".
    ''' </summary>
    Private Sub fact_elect()
        ' solo_consulta_DIAN has no handler of its own, so an error raised there also lands on
        ' xito here. That is why the label closes the shared reader and connection a failed query
        ' may have left open.
        On Error GoTo xito
        Me.Text = "POS Mobile Facturación Electrónica Generando xml..."
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim CodEmpresa_str As String = PEDIDO.CB_39.Text
        Dim docum As Integer = doc_a_imp
        Dim url_FE As String = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
        ' The service code is "Fe0005_EXP" against the invoice service. The returned text becomes
        ' rpta_serv_DIAN, which the click handlers read after this returns.
        rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Fe0005_EXP", url_FE, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Uses the same success prefixes as solo_consulta_DIAN. Any other reply except "50" has
        ' only been shown above.
        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call solo_consulta_DIAN()
        Else
            If Mid(rpta_serv_DIAN, 1, 2) = "50" Then
                MessageBox.Show("Problemas del servidor de la DIAN, por favor intente de nuevo en 20 minutos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        ' Exits before the label so the normal path does not fall into the error cleanup.
        Exit Sub
xito: '--------------------------------------------------------> error
        ' Cleanup clears the parameters, closes the reader if still open, and closes the
        ' connection if open, then shows the error text.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Sends the support document and shows the reply; a reply starting "00" runs the status query,
    ''' which records the accepted document.
    ''' </summary>
    Private Sub doc_sop_elect()

        ' Same error cleanup as fact_elect, which also covers the status query it may call.
        On Error GoTo xito
        Me.Text = "POS Mobile Documento Soporte Electrónico Generando xml..."
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim CodEmpresa_str As String = PEDIDO.CB_39.Text
        Dim docum As Integer = doc_a_imp
        Dim url_FE As String = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
        rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "G", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Doc_Sop_1", url_FE, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
        MsgBox(rpta_serv_DIAN)
        ' Only a reply starting "00" triggers the status query here, unlike the wider success test
        ' in fact_elect.
        If Mid(rpta_serv_DIAN, 1, 2) = "00" Then Call solo_consulta_DIAN()
        Exit Sub
xito: '--------------------------------------------------------> error
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same flow as fact_elect, but sends with code "Ne0003" through the payroll service.
    ''' </summary>
    Private Sub ajuste_nomina_elect()

        On Error GoTo xito
        Me.Text = "POS Mobile Nómina Electrónica Generando xml..."
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim CodEmpresa_str As String = PEDIDO.CB_39.Text
        Dim docum As Integer = doc_a_imp
        Dim url_FE As String = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
        rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Ne0003", url_FE, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call solo_consulta_DIAN()
        Else
            If Mid(rpta_serv_DIAN, 1, 2) = "50" Then
                MessageBox.Show("Problemas del servidor de la DIAN, por favor intente de nuevo en 20 minutos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        Exit Sub
xito: '--------------------------------------------------------> error
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same flow as fact_elect, but sends with code "Fe0009" through the payroll service.
    ''' </summary>
    Private Sub nomina_elect()

        On Error GoTo xito
        Me.Text = "POS Mobile Nómina Electrónica Generando xml..."
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim CodEmpresa_str As String = PEDIDO.CB_39.Text
        Dim docum As Integer = doc_a_imp
        Dim url_FE As String = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"
        rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Fe0009", url_FE, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If Mid(rpta_serv_DIAN, 1, 2) = "98" Or Mid(rpta_serv_DIAN, 1, 2) = "00" Or Mid(rpta_serv_DIAN, 1, 1) = "0" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call solo_consulta_DIAN()
        Else
            If Mid(rpta_serv_DIAN, 1, 2) = "50" Then
                MessageBox.Show("Problemas del servidor de la DIAN, por favor intente de nuevo en 20 minutos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        Exit Sub
xito: '--------------------------------------------------------> error
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Sends the debit note with code "Fe0002". There is no On Error handler here, so a failure
    ''' raises to CBTf2_Click.
    ''' </summary>
    Private Sub fact_elect_nde()
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim CodEmpresa_str As String = PEDIDO.CB_39.Text
        Dim docum As Integer = doc_a_imp
        Dim url_FE As String = "http://servicio-fe.example/servicio/ServicioWeb_FE.asmx"
        ' tipo_ambiente "0" keeps the alternate service address and the shorter base address. Any
        ' other value uses the invoice service pair.
        If tipo_ambiente <> "0" Then
            url_FE = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Fe0002", url_FE, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
        Else
            rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Fe0002", url_FE, "tomaURLdelSW", "http://203.0.113.10/")
        End If
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Only a reply starting "00" triggers the status query.
        If Mid(rpta_serv_DIAN, 1, 2) = "00" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call solo_consulta_DIAN()
        End If
    End Sub
    ''' <summary>
    ''' Sends the credit note with code "Fe0001" and the same address choice and "00" follow-up as
    ''' the debit note.
    ''' </summary>
    Private Sub fact_elect_nc()
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim CodEmpresa_str As String = PEDIDO.CB_39.Text
        Dim docum As Integer = doc_a_imp
        Dim url_FE As String = "http://servicio-fe.example/servicio/ServicioWeb_FE.asmx"
        If tipo_ambiente <> "0" Then
            url_FE = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Fe0001", url_FE, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
        Else
            rpta_serv_DIAN = xml.consultar_POS_MOBILE(codempresa, CodEmpresa_str, docum, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Fe0001", url_FE, "tomaURLdelSW", "http://203.0.113.10/")
        End If
        MessageBox.Show(rpta_serv_DIAN, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If Mid(rpta_serv_DIAN, 1, 2) = "00" Then
            MessageBox.Show("Un momento por favor se verificará el estado del documento", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call solo_consulta_DIAN()
        End If
    End Sub

    ''' <summary>
    ''' Renders the given text through xml.pdf417 into LOGO2.png in the folder rutahelp plus
    ''' codempresa. Callers pass datos_QR on the electronic paths and a fixed word otherwise.
    ''' </summary>
    Private Sub crear_qr(dato As String)
        Dim xml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim datos_para_codigo_qr As String = ""
        If hab_Pos_m_fe = "S" And tip_doc = "1" Then
        Else
            If hab_Pos_m_fe = "S" And tip_doc = "3" Then
                datos_para_codigo_qr =
                "NumNC: " & InvoiceNumber &
                Chr(13) & Chr(10) &
                "FecNC: " & IsueDate_QR &
                Chr(13) & Chr(10) &
                "NitFac: " & nit &
                Chr(13) & Chr(10) &
                "DocAdq: " & doc_cliente &
                Chr(13) & Chr(10) &
                "ValNC: " & base_valor &
                Chr(13) & Chr(10) &
                "ValIva:" & iva_valor &
                Chr(13) & Chr(10) &
                "ValOtroIm: " & otros_imp &
                Chr(13) & Chr(10) &
                "ValFaclm: " & total_valor &
                Chr(13) & Chr(10) &
                "Cufe:" &
                Chr(13) & Chr(10) & cufe
            Else
                datos_para_codigo_qr =
                "NumFac: " &
                InvoiceNumber & Chr(13) & Chr(10) &
                "www.facturas.example"
            End If
        End If
        ' If LOGO.png is missing under the company's folder on drive C, the rutahelp company
        ' folder is created so the image below has somewhere to be written.
        exists = File.Exists("C:/CalvaTo/" & codempresa & "/LOGO.png")
        If exists = False Then
            Dim startPath As String = rutahelp & codempresa
            My.Computer.FileSystem.CreateDirectory(startPath)
        End If
        ' The image is built from dato, so whatever datos_QR holds at call time is what gets
        ' encoded.
        xml.pdf417(dato, rutahelp & codempresa & "\", "LOGO2.png", "2", 200, 200, 1)
    End Sub

    ''' <summary>
    ''' The hover, leave and press handlers for all three buttons only swap background images,
    ''' giving visual feedback.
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
