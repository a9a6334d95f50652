' Restores annulled documents by clearing their annul mark, and handles Enter on the source list
' view of the entry form. recuperar chooses the table from the mode in nameform. For payment and
' collection modes it first checks every detail row against the database, then asks for
' confirmation and runs one UPDATE over the shared Sql/recSet/datConnection objects, or over
' Sql3/datConnection3 for local-only invoices. bloquear_local reads an encrypted end date through
' Sql3 and stores the days left in diasvigencia. Option Compare Text makes every nameform and
' CB_32 string comparison case-insensitive.
Option Compare Text
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports CalvaTo.Module1

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub recuperar()
        ' Any runtime error jumps to the handler at e, which clears the shared parameters and
        ' closes the main reader and connection if they are open.
        On Error GoTo e
        Dim tipo_fac As String
        If TextBox52.Text = "" Then
            MsgBox(aviso17, vbCritical, "CysaRio")
            Exit Sub
        End If
        ' A True result from validacionSQL rejects the typed document number, so nothing is
        ' queried or updated.
        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If
        ' The mode chosen here only sets the table name, which is later concatenated into the
        ' UPDATE text; a nameform matching no branch leaves tabla as it was before.
        If nameform = "FACTURA" Then
            tabla = "[cr_table7]"
        ElseIf nameform = "PEDIDO" Then
            tabla = "[cr_table22]"
        ElseIf nameform = "ASIGNNOV" Then
            tabla = "[cr_table6]"
        ElseIf nameform = "PAGO" Or nameform = "PAGO2" Or nameform = "ANTICIPO_PV" Then
            tabla = "[cr_table19]"
            ' Only PAGO checks its lines; PAGO2 and ANTICIPO_PV share the table but go straight to
            ' confirmation.
            If nameform = "PAGO" Then
                conexionppal()
                Dim n As Integer
                Dim j As Integer
                Dim fac_x As String
                n = rLbx_2.Items.Count
                ' Column 1 of each rLbx_2 row is the purchase number. The query returns a row only
                ' when that purchase is not annulled and is linked through the payment detail to
                ' the payment typed in TextBox52 for this company.
                For j = 1 To n
                    fac_x = rLbx_2.Items(j - 1).SubItems(1).Text
                    Sql.CommandText = "select A16.DOC_COMP from cr_table19 A19,cr_table19det B19, cr_table16 A16 WHERE (A16.ANNUL IS NULL OR A16.ANNUL <> 'S') AND A19.DOCUMENT = B19.DOCUMENT AND B19.COMPANY = A19.COMPANY AND B19.COMPRA = A16.DOC_COMP AND B19.COMPANY = A16.COMPANY AND B19.TIPO = A16.TIPO AND A16.COMPANY = @camp2 AND A19.DOC_COMP =  @camp1 AND B19.COMPRA = @camp3"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = fac_x
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    ' Parameters are cleared right after execution so the next iteration can add
                    ' @camp1 to @camp3 again without duplicate names on the shared command.
                    Sql.Parameters.Clear()
                    If recSet.HasRows = True Then
                        recSet.Close()

                    Else
                        ' Column 7 holds the purchase type; only C and G produce a message, so a
                        ' missing row of any other type aborts silently.
                        If rLbx_2.Items(j - 1).SubItems(7).Text = "C" Then
                            ' Mid takes the first nine characters of av_187 as a label for the
                            ' type shown after the line break.
                            MsgBox(av_202 & fac_x & vbNewLine & Mid(av_187, 1, 9) & rLbx_2.Items(j - 1).SubItems(7).Text, MsgBoxStyle.Critical, "CalvaTo")
                        ElseIf rLbx_2.Items(j - 1).SubItems(7).Text = "G" Then
                            MsgBox(av_201 & fac_x & vbNewLine & Mid(av_187, 1, 9) & rLbx_2.Items(j - 1).SubItems(7).Text, MsgBoxStyle.Critical, "CalvaTo")
                        End If
                        recSet.Close()
                        ' Leaving on the first missing row stops the restore, so the document
                        ' keeps its annul mark and the connection is not left open.
                        datConnection.Close()
                        Exit Sub
                    End If
                Next
                datConnection.Close()
            End If
        ElseIf nameform = "COBRO" Or nameform = "ANTICIPO_CL" Then
            tabla = "[cr_table8]"
            ' Same check as PAGO, but against invoices, matching on TIP_CONS and showing column 8
            ' in the message.
            If nameform = "COBRO" Then
                conexionppal()
                Dim n As Integer
                Dim j As Integer
                Dim fac_x As String
                n = rLbx_2.Items.Count
                For j = 1 To n
                    fac_x = rLbx_2.Items(j - 1).SubItems(1).Text
                    Sql.CommandText = "select A7.DOC_COMP from cr_table8 A8,cr_table8det B8, cr_table7 A7 WHERE (A7.ANNUL IS NULL OR A7.ANNUL <> 'S') AND A8.DOCUMENT = B8.DOCUMENT AND B8.COMPANY = A8.COMPANY AND B8.FACTURA = A7.DOC_COMP AND B8.COMPANY = A7.COMPANY AND B8.TIP_CONS = A7.TIP_CONS AND A7.COMPANY = @camp2 AND A8.DOC_COMP =  @camp1 AND B8.FACTURA = @camp3"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = fac_x
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    If recSet.HasRows = True Then
                        recSet.Close()

                    Else
                        MsgBox(av_186 & fac_x & vbNewLine & av_187 & rLbx_2.Items(j - 1).SubItems(8).Text, MsgBoxStyle.Critical, "CalvaTo")
                        recSet.Close()
                        datConnection.Close()
                        Exit Sub
                    End If
                Next
                datConnection.Close()
            End If
        ElseIf nameform = "GESTION" Then
            tabla = "[cr_table10]"
        ElseIf nameform = "GASTO" Then
            tabla = "[cr_table14]"
        ElseIf nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then
            ' tipo_fac limits the UPDATE to one purchase kind: COMPRA gives C, NUEVO_GASTO gives E
            ' when CB_39 has text and G otherwise.
            If nameform = "COMPRA" Then
                tipo_fac = "C"
            ElseIf nameform = "NUEVO_GASTO" And CB_39.Text <> "" Then
                tipo_fac = "E"
            ElseIf nameform = "NUEVO_GASTO" Then
                tipo_fac = "G"
            End If
            tabla = "[cr_table16]"
        ElseIf nameform = "O_COMPRA" Then
            tabla = "[cr_table29]"
        ElseIf nameform = "NC" Then
            tabla = "[cr_table9]"
        ElseIf nameform = "NDE" Then
            tabla = "[cr_table34]"
        ElseIf nameform = "ND" Then
            tabla = "[cr_table17]"
        ElseIf nameform = "TRASLADO" Then
            tabla = "[cr_table20]"
        ElseIf nameform = "AJUSTE" Then
            tabla = "[cr_table18]"
        ElseIf nameform = "CRUCE_CL" Then
            'recuperar cruce
            tabla = "[cr_table8det_cr]"
        ElseIf nameform = "CRUCE_PV" Then
            'recuperar cruce
            tabla = "[cr_table19det_cr]"
        ElseIf nameform = "PRESTAMO" Then
            tabla = "[cr_table32]"
        ElseIf nameform = "PAGOPRESTAMO" Then
            tabla = "[cr_table33]"
        End If


        Mensaje = aviso43
        ' vbDefaultButton2 makes No the default, so pressing Enter does not restore the document.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso22
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' Local-only invoices use a separate connection to the master catalog built from the
            ' local settings; every other case opens the main connection.
            If ing_solo_local = "S" And nameform = "FACTURA" Then
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()
            Else
                conexionppal()
            End If
            If nameform = "CRUCE_CL" Then
                'recuperar cruce
                Sql.CommandText = "Update " & tabla & " Set  ANNUL = '' WHERE DOCUMENT = @camp3  AND COMPANY = @camp2"
                ' Cross modes identify the document by column 4 of the first rLbx_2 row, not by
                ' TextBox52. An empty list makes Items(0) raise an error that the handler reports.
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(4).Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "CRUCE_PV" Then
                'recuperar cruce
                Sql.CommandText = "Update " & tabla & " Set  ANNUL = '' WHERE DOCUMENT = @camp3  AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(4).Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then
                ' tipo_fac is inserted as literal text rather than as a parameter; it can only be
                ' C, E or G here.
                Sql.CommandText = "Update " & tabla & " Set ANNUL = '' WHERE DOC_COMP = @camp1 AND TIPO= '" & tipo_fac & "' AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "FACTURA" And ing_solo_local = "S" Then
                ' The local path sets ANNUL to 'N' instead of an empty string and also filters on
                ' the consecutive type from CB_39. It finishes and exits on its own, so the shared
                ' tail using datConnection never runs for it.
                Sql3.CommandText = "Update cr_table7 set [ANNUL] = 'N' WHERE Company = @camp2 AND TIP_CONS = @camp4 AND DOC_COMP = @camp1"
                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_39.Text
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()
                recSet3.Close()
                datConnection3.Close()
                MsgBox(aviso19 & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
                limpiar()
                Exit Sub
            Else
                Sql.CommandText = "Update " & tabla & " Set ANNUL = '' WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            End If
            Sql.Connection = datConnection
            ' The UPDATE runs through ExecuteReader; the reader returns no rows and is closed at
            ' once so the connection can be closed.
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            recSet.Close()
            datConnection.Close()

            MsgBox(aviso19 & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")

            ' limpiar runs only after a confirmed restore; answering No leaves the form as it was.
            limpiar()

        End If
        Exit Sub
e:
        Sql.Parameters.Clear()
        ' The reader and connection are closed only if they are open, because the error may come
        ' before either was used.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Requires datConnection3 to be open already; this method neither opens nor closes it.
    ''' </summary>
    Private Sub bloquear_local(fecha_fact As Date)
        dim clave As String
        clave = "YOUR_ENCRYPTION_KEY"
        Dim des As New Simple3Des(clave)
        Dim mail As String
        ' The Company row is matched on the encrypted user, so the stored Mail value must have
        ' been encrypted with the same key for any row to match.
        mail = des.EncryptData(usuario)


        Dim fch As String
        Dim fyr As Integer
        Dim fmt As Integer
        Dim fd As Integer
        Dim fecha_veigen_soft As Date
        Sql3.CommandText = "Select ActualUltFecha From Company WHERE Company = @camp1 and Mail = @camp2"
        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = mail
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        If recSet3.HasRows = True Then
            recSet3.Read()
            ' The decrypted value is read as an eight-digit year-month-day string: characters 0 to
            ' 3 give the year, 4 and 5 the month, 6 and 7 the day. A shorter string makes
            ' Substring throw.
            fch = des.DecryptData(recSet3(0))
            fyr = Convert.ToInt32(fch.ToString.Substring(0, 4))
            fmt = Convert.ToInt32(fch.ToString.Substring(4, 2))
            fd = Convert.ToInt32(fch.ToString.Substring(6, 2))
            fecha_veigen_soft = New Date(fyr, fmt, fd)
            ' diasvigencia is the number of days from the invoice date up to the end date. An
            ' invoice dated 10 days before the end gives 10, and one dated after it gives a
            ' negative number. When no row matches, diasvigencia keeps its previous value.
            diasvigencia = DateDiff(DateInterval.Day, fecha_fact, fecha_veigen_soft)
        End If
        recSet3.Close()
    End Sub

    Private Sub rLbx_1_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_1.KeyDown
        Dim j As Integer
        ' Only Enter with at least one selected row acts; the first selected row is always the one
        ' read.
        If e.KeyCode = Keys.Enter Then
            If rLbx_1.SelectedItems.Count > 0 Then
                ' Refuses new lines once rLbx_2 holds 25 rows.
                If rLbx_2.Items.Count >= 25 Then
                    MsgBox("JUST CAN USE: ITEMS = " & 25, MsgBoxStyle.Critical, "CalvaTo")
                    Exit Sub
                End If
                If nameform = "COBRO" Or nameform = "PAGO" Then
                    ' Column 1 is compared with the number 0, so the text is converted to a
                    ' number, and a row whose column 1 is zero cannot be chosen. The pending
                    ' amount in column 5 goes to TB_5 and the other amount boxes restart at 0.00.
                    If rLbx_1.SelectedItems(0).SubItems(1).Text <> 0 Then
                        Lb_12.Text = rLbx_1.SelectedItems(0).SubItems(1).Text
                        val1 = rLbx_1.SelectedItems(0).SubItems(5).Text
                        TB_5.Text = FormatNumber(val1, 2)
                        TB_6.Text = FormatNumber(0, 2)
                        TB_7.Text = FormatNumber(0, 2)
                        TB_8.Text = FormatNumber(0, 2)
                        TB_9.Text = FormatNumber(0, 2)
                        TB_22.Text = FormatNumber(0, 2)
                        ' indexlistv is emptied on every successful load into the entry boxes.
                        indexlistv = ""
                        TB_5.Focus()
                    Else
                        MsgBox(av_160, MsgBoxStyle.Information)
                        Exit Sub
                    End If
                ElseIf nameform = "FACTURA" Then
                    ' CB_32 fixes one column 11 value per document: the first product chosen sets
                    ' it, and later products must match it or av_128 is shown.
                    If CB_32.Text = "" Or CB_32.Text = rLbx_1.SelectedItems(0).SubItems(11).Text Then
                        codeProd = rLbx_1.SelectedItems(0).SubItems(1).Text
                        TB_16.Text = rLbx_1.SelectedItems(0).SubItems(2).Text
                        CB_32.Text = rLbx_1.SelectedItems(0).SubItems(11).Text
                        TB_8.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(6).Text, 2)
                        TB_9.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(8).Text, 2)
                        indexlistv = ""
                        TB_8.Focus()
                    Else
                        MsgBox(av_128, MsgBoxStyle.Critical, "CalvaTo")
                        Exit Sub
                    End If
                ElseIf nameform = "NC" Or nameform = "NDE" Then
                    ' Credit and debit notes copy the selected row's columns 3 to 8 straight into
                    ' the label and amount boxes.
                    Lb_12.Text = rLbx_1.SelectedItems(0).SubItems(1).Text
                    Lb_15.Text = rLbx_1.SelectedItems(0).SubItems(3).Text
                    TB_5.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(4).Text, 2)
                    TB_6.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(5).Text, 2)
                    TB_7.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(6).Text, 2)
                    TB_8.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(7).Text, 2)
                    TB_9.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(8).Text, 2)
                    indexlistv = ""
                    TB_5.Focus()
                ElseIf nameform = "PAGOPRESTAMO" Then
                    Lb_12.Text = rLbx_1.SelectedItems(0).SubItems(1).Text
                    ' Loan payments prefill TB_5 with column 8 of the selected row and zero the
                    ' other two amount boxes.
                    val1 = rLbx_1.SelectedItems(0).SubItems(8).Text
                    TB_5.Text = FormatNumber(val1, 2)
                    TB_6.Text = FormatNumber(0, 2)
                    TB_7.Text = FormatNumber(0, 2)
                    indexlistv = ""
                    TB_5.Focus()
                ElseIf nameform = "CRUCE_CL" Then
                    ' Crossing works in two stages marked by formulario_B. Once it is B, the list
                    ' shows the customer's open items and Enter loads that item's pending amount
                    ' from column 6 into TB_5.
                    If formulario_B = "B" Then
                        val1 = rLbx_1.SelectedItems(0).SubItems(6).Text
                        TB_5.Text = FormatNumber(val1, 2)
                        TB_5.Focus()
                        Exit Sub
                    End If
                    Estilo = vbYesNo + vbInformation
                    Respuesta = MsgBox(av_157, Estilo, av_158)
                    If Respuesta = vbYes Then
                        ' At the first stage the selected advance's column 6 and column 4 are kept
                        ' in ant_select and vr_anticipo before the list is rebuilt.
                        ant_select = rLbx_1.SelectedItems(0).SubItems(6).Text
                        vr_anticipo = rLbx_1.SelectedItems(0).SubItems(4).Text
                        formulario_B = "B"
                        rLbx_1.Items.Clear()
                        rLbx_1.Columns.Clear()
                        ' The zero-width Item column keeps indexes aligned, so Pendiente lands at
                        ' index 6, the column the second stage reads.
                        rLbx_1.Columns.Add("Item", 0, HorizontalAlignment.Left)
                        rLbx_1.Columns.Add("Factura", 100, HorizontalAlignment.Left)
                        rLbx_1.Columns.Add("Tipo Cons", 100, HorizontalAlignment.Left)
                        rLbx_1.Columns.Add("Valor", 130, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Vr Abono", 130, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Nota Crédito", 150, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Pendiente", 130, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Fecha", 160, HorizontalAlignment.Left)

                        rLb_5.Enabled = True
                        TB_5.Enabled = True
                        ' Cartera_por_cliente fills the rebuilt list; the row limit and the other
                        ' checks above apply to each later Enter.
                        Cartera_por_cliente()

                        Exit Sub

                    Else
                        Exit Sub
                    End If
                ElseIf nameform = "CRUCE_PV" Then
                    ' Supplier crossing follows the same two stages as CRUCE_CL, reading the
                    ' pending amount from column 6 in the second stage.
                    If formulario_B = "B" Then
                        val1 = rLbx_1.SelectedItems(0).SubItems(6).Text
                        TB_5.Text = FormatNumber(val1, 2)
                        TB_5.Focus()
                        Exit Sub
                    End If
                    Estilo = vbYesNo + vbInformation
                    Respuesta = MsgBox(av_157, Estilo, av_158)
                    If Respuesta = vbYes Then
                        ant_select = rLbx_1.SelectedItems(0).SubItems(6).Text
                        vr_anticipo = rLbx_1.SelectedItems(0).SubItems(4).Text
                        formulario_B = "B"
                        rLbx_1.Items.Clear()
                        rLbx_1.Columns.Clear()
                        ' This layout adds a ninth column, Tipo, after Fecha, while Pendiente
                        ' stays at index 6 for the second stage.
                        rLbx_1.Columns.Add("Item", 0, HorizontalAlignment.Left)
                        rLbx_1.Columns.Add("Compra", 100, HorizontalAlignment.Left)
                        rLbx_1.Columns.Add("Factura proveedor", 100, HorizontalAlignment.Left)
                        rLbx_1.Columns.Add("Valor", 130, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Vr Abono", 130, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Nota Debito", 130, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Pendiente", 130, HorizontalAlignment.Right)
                        rLbx_1.Columns.Add("Fecha", 100, HorizontalAlignment.Left)
                        rLbx_1.Columns.Add("Tipo", 50, HorizontalAlignment.Left)
                        rLb_5.Enabled = True
                        TB_5.Enabled = True
                        ' CxP_proveedor fills the rebuilt list with the supplier's open purchases
                        ' after the amount controls are enabled.
                        CxP_proveedor()

                        Exit Sub
                    Else

                        Exit Sub
                    End If
                End If

            End If
        End If
    End Sub
End Class
