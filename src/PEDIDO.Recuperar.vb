' Restores an annulled document, reads a stored limit date, and loads a picked row into the entry
' fields, all driven by the shared nameform value and the shared Sql/Sql3 commands, readers and
' connections. Option Compare Text makes every nameform, ANNUL and column text comparison here
' case-insensitive. recuperar maps nameform to a table, runs a per-line check for PAGO and COBRO,
' asks for confirmation and then resets the ANNUL flag. bloquear_local expects datConnection3 to
' be open already and leaves its result in diasvigencia. rLbx_1_KeyDown copies the chosen row of
' rLbx_1 into the text boxes, and for the CRUCE modes it switches the list into a second stage.
Option Compare Text
Imports System.Data.Sql
Imports System.Data.SqlClient 'libreria del SQL

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the document number in TextBox52 for the current company codempresa and finishes by
    ''' calling limpiar, on both the local and the server path.
    ''' </summary>
    Private Sub recuperar()
        Dim tipo_doc_rec As String
        ' Any runtime error jumps to falla, which releases the reader and both connections before
        ' showing Err.Description.
        On Error GoTo falla
        ' An empty number shows aviso17. A True result from validacionSQL puts the focus back on
        ' TextBox52, and nothing is queried.
        If TextBox52.Text = "" Then
            MsgBox(aviso17, MsgBoxStyle.Critical, "CysaRio")
            Exit Sub
        Else
            If validacionSQL(TextBox52.Text, av_154) = True Then
                TextBox52.Focus()
                Exit Sub
            End If
        End If
        ' The bracketed table name is later joined into the UPDATE text, because a table name
        ' cannot be passed as a parameter. Every other value is sent through @camp parameters.
        If nameform = "FACTURA" Then
            tabla = "[cr_table7]"
        ElseIf nameform = "PEDIDO" Then
            tabla = "[cr_table22]"
        ElseIf nameform = "ASIGNNOV" Then
            tabla = "[cr_table6]"
        ElseIf nameform = "PAGO" Or nameform = "PAGO2" Or nameform = "ANTICIPO_PV" Then
            tabla = "[cr_table19]"
            ' For PAGO, every line in rLbx_2 must still point to a purchase that is not annulled.
            ' The first line that fails stops the restore.
            If nameform = "PAGO" Then
                conexionppal()
                Dim filas_bd As String
                ' K runs from 1 to Count and is used as K-1 for the zero-based index. With an
                ' empty rLbx_2 the loop is skipped and the connection is simply closed.
                For K = 1 To rLbx_2.Items.Count() Step 1
                    filas_bd = rLbx_2.Items(K - 1).SubItems(1).Text
                    ' The join returns a row only when the payment DOC_COMP, its detail line for
                    ' purchase filas_bd and that purchase in cr_table16 all match on company and
                    ' type, and the purchase ANNUL is null or not 'S'.
                    Sql.CommandText = "select A16.DOC_COMP from cr_table19 A19,cr_table19det B19, cr_table16 A16 WHERE (A16.ANNUL IS NULL OR A16.ANNUL <> 'S') AND A19.DOCUMENT = B19.DOCUMENT AND B19.COMPANY = A19.COMPANY AND B19.COMPRA = A16.DOC_COMP AND B19.COMPANY = A16.COMPANY AND B19.TIPO = A16.TIPO AND A16.COMPANY = @camp2 AND A19.DOC_COMP =  @camp1 AND B19.COMPRA = @camp3"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = filas_bd
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    ' The shared Sql command is reused on every pass, so the parameters are
                    ' cleared after each execute. Otherwise the next Add would give a second
                    ' @camp1.
                    Sql.Parameters.Clear()
                    If recSet.HasRows = True Then
                        recSet.Close()
                    Else
                        ' Column 7 holds the purchase type. "C" shows av_202 and "G" shows av_201,
                        ' each followed by the first 9 characters of av_187 and the type letter.
                        ' Any other type leaves without a message.
                        If rLbx_2.Items(K - 1).SubItems(7).Text = "C" Then
                            MsgBox(av_202 + filas_bd + vbNewLine + Mid(av_187, 1, 9) + (rLbx_2.Items(K - 1).SubItems(7).Text), MsgBoxStyle.Critical, "CalvaTo")
                        ElseIf rLbx_2.Items(K - 1).SubItems(7).Text = "G" Then
                            MsgBox(av_201 + filas_bd + vbNewLine + Mid(av_187, 1, 9) + (rLbx_2.Items(K - 1).SubItems(7).Text), MsgBoxStyle.Critical, "CalvaTo")
                        End If
                        recSet.Close()
                        datConnection.Close()
                        Exit Sub
                    End If
                Next
                datConnection.Close()
            End If
        ElseIf nameform = "COBRO" Or nameform = "ANTICIPO_CL" Then
            tabla = "[cr_table8]"
            ' Same check as PAGO, run against cr_table8/cr_table7, matching the invoice FACTURA
            ' and TIP_CONS.
            If nameform = "COBRO" Then
                conexionppal()
                Dim filas_bd As String
                For K = 1 To rLbx_2.Items.Count() Step 1
                    filas_bd = rLbx_2.Items(K - 1).SubItems(1).Text
                    Sql.CommandText = "select A7.DOC_COMP from cr_table8 A8,cr_table8det B8, cr_table7 A7 WHERE (A7.ANNUL IS NULL OR A7.ANNUL <> 'S') AND A8.DOCUMENT = B8.DOCUMENT AND B8.COMPANY = A8.COMPANY AND B8.FACTURA = A7.DOC_COMP AND B8.COMPANY = A7.COMPANY AND B8.TIP_CONS = A7.TIP_CONS AND A7.COMPANY = @camp2 AND A8.DOC_COMP =  @camp1 AND B8.FACTURA = @camp3"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = filas_bd
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    If recSet.HasRows = True Then
                        recSet.Close()
                    Else
                        ' The message adds the line's column 8 text after the full av_187 text.
                        MsgBox(av_186 + filas_bd + vbNewLine + av_187 + (rLbx_2.Items(K - 1).SubItems(8).Text), MsgBoxStyle.Critical, "CalvaTo")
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
            ' tipo_doc_rec picks the TIPO rows to restore. COMPRA gives "C", NUEVO_GASTO with a
            ' value in CB_39 gives "E", and NUEVO_GASTO with CB_39 empty gives "G".
            If nameform = "COMPRA" Then
                tipo_doc_rec = "C"
            ElseIf nameform = "NUEVO_GASTO" And CB_39.Text <> "" Then
                tipo_doc_rec = "E"
            ElseIf nameform = "NUEVO_GASTO" Then
                tipo_doc_rec = "G"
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
            tabla = "[cr_table8det_cr]"
        ElseIf nameform = "CRUCE_PV" Then
            tabla = "[cr_table19det_cr]"
        ElseIf nameform = "PRESTAMO" Then
            tabla = "[cr_table32]"
        ElseIf nameform = "PAGOPRESTAMO" Then
            tabla = "[cr_table33]"
        End If
        Mensaje = aviso43
        ' DefaultButton2 makes No the default answer, so pressing Enter does not restore anything.
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        Título = aviso22
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' When ing_solo_local is "S" and the form is an invoice, the local server is opened
            ' on datConnection3 with the master catalog.
            If ing_solo_local = "S" And nameform = "FACTURA" Then
                ' The local server is reached through its own connection object, so datConnection
                ' is not opened on this path.
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()
            Else
                conexionppal()
            End If

            ' Both cross modes key the update on DOCUMENT, read from column 4 of the first rLbx_2
            ' row rather than from TextBox52. An empty rLbx_2 raises an error here, which is
            ' handled by falla.
            If nameform = "CRUCE_CL" Then
                Sql.CommandText = "Update " + tabla + " Set  ANNUL = '' WHERE DOCUMENT = @camp3  AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(4).Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "CRUCE_PV" Then
                Sql.CommandText = "Update " + tabla + " Set  ANNUL = '' WHERE DOCUMENT = @camp3  AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(4).Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then
                ' The TIPO literal is one of the three letters set above, and it narrows the
                ' restore to that kind of purchase or expense.
                Sql.CommandText = "Update " + tabla + " Set ANNUL = '' WHERE DOC_COMP = @camp1 AND TIPO= '" + tipo_doc_rec + "' AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Else
                ' The local invoice path sets ANNUL to 'N', not '', and also matches TIP_CONS from
                ' CB_39. It runs on Sql3 and exits before the shared execute below.
                If nameform = "FACTURA" And ing_solo_local = "S" Then
                    Sql3.CommandText = "Update cr_table7 set [ANNUL] = 'N' WHERE Company = @camp2 AND TIP_CONS = @camp4 AND DOC_COMP = @camp1"
                    Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql3.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_39.Text
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader
                    Sql3.Parameters.Clear()
                    recSet3.Close()
                    datConnection3.Close()
                    MsgBox(aviso19 + TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
                    Call limpiar()
                    Exit Sub
                Else
                    Sql.CommandText = ("Update " + tabla + " Set ANNUL = '' WHERE DOC_COMP = @camp1 AND COMPANY = @camp2")
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                End If
            End If
            ' Every non-local branch meets here. The UPDATE is sent through ExecuteReader, and the
            ' reader is closed at once to free the connection.
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Close()
            datConnection.Close()
            MsgBox(aviso19 + TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
            Call limpiar()
        End If
        Exit Sub
' recSet and both connections are closed only if still open, so this handler can run whether the
' failure came before or after they were opened.
falla:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Leaves in diasvigencia the number of days from fecha_fact up to the date stored for this
    ''' company and user. If no row matches, diasvigencia keeps its earlier value.
    ''' </summary>
    Friend Sub bloquear_local(fecha_fact As Date)
        Dim fecha_servidor As Date
        Dim SUBFecha1 As Integer
        Dim SUBFecha2 As Integer
        Dim SUBFecha3 As Integer
        Dim fecha_decry As String
        Dim valor As String
        Dim nada As String
        valor = "ENCRYPTION_KEY_PLACEHOLDER"
        ' One Simple3Des instance built from valor both encrypts the user name for the lookup and
        ' decrypts the stored date, so the key must match the one used when the row was written.
        Dim alg As New Simple3Des(valor)
        nada = alg.EncryptData(usuario)
        ' The Mail column is matched against the encrypted user name, so the lookup works only if
        ' the stored value was made with the same key.
        Sql3.CommandText = "Select ActualUltFecha From Company WHERE Company = @camp2 and Mail = @camp1"
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = nada
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        If recSet3.HasRows = True Then
            recSet3.Read()
            ' The decrypted text is read by position: characters 0-3 give the year, 4-5 the month
            ' and 6-7 the day. Fewer than eight digits, or an impossible month or day, raises an
            ' exception.
            fecha_decry = alg.DecryptData(recSet3.Item(0))
            SUBFecha1 = Convert.ToInt32(fecha_decry.ToString().Substring(0, 4))
            SUBFecha2 = Convert.ToInt32(fecha_decry.ToString().Substring(4, 2))
            SUBFecha3 = Convert.ToInt32(fecha_decry.ToString().Substring(6, 2))
            fecha_servidor = New Date(SUBFecha1, SUBFecha2, SUBFecha3) 'fecha del servidor
            ' DateDiff by day gives a positive count when the invoice is older than the stored
            ' date. For example, an invoice 10 days earlier yields 10, and a later invoice yields
            ' a negative number.
            diasvigencia = DateDiff(DateInterval.Day, fecha_fact, fecha_servidor) 'me muestra la cantidad de días entre la fecha de hoy contra los días de vigencia  
        End If
        recSet3.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Only Enter with a row selected does anything. Each nameform reads different column positions
    ''' from the selected row, so changing the columns that fill rLbx_1 means changing these
    ''' indexes.
    ''' </summary>
    Private Sub rLbx_1_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_1.KeyDown
        If e.KeyCode = Keys.Enter Then
            If rLbx_1.SelectedItems.Count > 0 Then
                ' rLbx_2 is capped at 25 lines. At 25, Enter is refused even to edit an amount.
                If rLbx_2.Items.Count >= 25 Then
                    MsgBox("JUST CAN USE: ITEMS = " & 25, MsgBoxStyle.Critical, "CalvaTo")
                    Exit Sub
                End If
                If nameform = "COBRO" Or nameform = "PAGO" Then
                    ' A row whose column 1 value is 0 is refused with av_160. Otherwise column 5
                    ' becomes the amount in TB_5, and the other amount boxes are reset to 0.00.
                    If rLbx_1.SelectedItems(0).SubItems(1).Text <> 0 Then
                        Lb_12.Text = rLbx_1.SelectedItems(0).SubItems(1).Text 'extraemos el val_secuen
                        val1 = rLbx_1.SelectedItems(0).SubItems(5).Text
                        TB_5.Text = FormatNumber(val1, 2)
                        TB_6.Text = FormatNumber(0, 2)
                        TB_7.Text = FormatNumber(0, 2)
                        TB_8.Text = FormatNumber(0, 2)
                        TB_9.Text = FormatNumber(0, 2)
                        TB_22.Text = FormatNumber(0, 2)
                        indexlistv = ""
                        TB_5.Focus()
                    Else
                        MsgBox(av_160, MsgBoxStyle.Information)
                    End If
                ElseIf nameform = "FACTURA" Then
                    ' The first product picked fixes the warehouse in CB_32. Later rows from a
                    ' different warehouse (column 11) are refused with av_128.
                    If CB_32.Text = "" Or CB_32.Text = rLbx_1.SelectedItems(0).SubItems(11).Text Then
                        codeProd = rLbx_1.SelectedItems(0).SubItems(1).Text 'extraemos el COD_PROD
                        TB_16.Text = rLbx_1.SelectedItems(0).SubItems(2).Text 'extraemos el DSC_PROD
                        CB_32.Text = rLbx_1.SelectedItems(0).SubItems(11).Text 'extraemos la bodega
                        TB_8.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(6).Text, 2)
                        TB_9.Text = FormatNumber(rLbx_1.SelectedItems(0).SubItems(8).Text, 2)
                        indexlistv = ""
                        TB_8.Focus()
                    Else
                        MsgBox(av_128, MsgBoxStyle.Critical, "CalvaTo")
                    End If
                ElseIf nameform = "NC" Or nameform = "NDE" Then
                    ' Notes take five amounts from columns 4 to 8 straight into TB_5 to TB_9, each
                    ' formatted with two decimals.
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
                    ' Loan payments use column 8 as the starting amount and reset TB_6 and TB_7 to
                    ' zero.
                    Lb_12.Text = rLbx_1.SelectedItems(0).SubItems(1).Text
                    val1 = rLbx_1.SelectedItems(0).SubItems(8).Text
                    TB_5.Text = FormatNumber(val1, 2)
                    TB_6.Text = FormatNumber(0, 2)
                    TB_7.Text = FormatNumber(0, 2)
                    indexlistv = ""
                    TB_5.Focus()
                ElseIf nameform = "CRUCE_CL" Then
                    ' Crossing works in two stages. Once formulario_B is "B", Enter only copies
                    ' the Pendiente column (index 6 in the rebuilt layout) into TB_5.
                    If formulario_B = "B" Then
                        val1 = rLbx_1.SelectedItems(0).SubItems(6).Text
                        TB_5.Text = FormatNumber(val1, 2)
                        TB_5.Focus()
                    Else
                        ' In the first stage the selected advance is confirmed. Its columns 6 and
                        ' 4 are kept in ant_select and vr_anticipo before the list is rebuilt.
                        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Information
                        Respuesta = MsgBox(av_157, Estilo, av_158)
                        If Respuesta = vbYes Then
                            ant_select = rLbx_1.SelectedItems(0).SubItems(6).Text
                            vr_anticipo = rLbx_1.SelectedItems(0).SubItems(4).Text
                            formulario_B = "B"
                            ' Items and columns are both cleared, because the rebuilt layout has
                            ' different columns. The first column is added with width 0, so it
                            ' holds the item key without showing it.
                            rLbx_1.Items.Clear()
                            rLbx_1.Columns.Clear()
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
                            ' Cartera_por_cliente fills the rebuilt list, and the next Enter falls
                            ' into the second-stage branch above.
                            Call Cartera_por_cliente()
                        End If
                    End If
                ElseIf nameform = "CRUCE_PV" Then
                    ' Supplier crossing mirrors the client case. The rebuilt list adds a ninth
                    ' column, Tipo, and is filled by CxP_proveedor.
                    If formulario_B = "B" Then
                        val1 = rLbx_1.SelectedItems(0).SubItems(6).Text
                        TB_5.Text = FormatNumber(val1, 2)
                        TB_5.Focus()
                    Else
                        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Information
                        Respuesta = MsgBox(av_157, Estilo, av_158)
                        If Respuesta = vbYes Then
                            ' The advance's pending amount and value are kept before rLbx_1 is
                            ' cleared, because after the rebuild its rows belong to the purchases
                            ' list.
                            ant_select = rLbx_1.SelectedItems(0).SubItems(6).Text
                            vr_anticipo = rLbx_1.SelectedItems(0).SubItems(4).Text
                            formulario_B = "B"
                            rLbx_1.Items.Clear()
                            rLbx_1.Columns.Clear()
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
                            Call CxP_proveedor()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Class
