' Loads a saved payment, advance or cross-applied document into the PEDIDO form by looking it up
' from the number in TextBox52 and the company in codempresa. Each routine opens datConnection
' through conexionppal and runs its queries through the shared Sql command and recSet reader. It
' fills labels, text boxes and the rLbx_2 list, then closes the reader and connection before
' handing off to call_Detalles and/or calcpaque. Parameters must be cleared after each execution,
' and each reader closed before the next query on the same connection. A document that is not
' found shows av_97 and empties TextBox52, which later steps test to skip follow-up work. Option
' Compare Text makes the string comparisons below case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports CalvaTo.Module1
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports System.Data
Imports System.Drawing.Printing

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub call_cobro()

        ' Any runtime error jumps to Err_Renamed, which releases the reader and connection and
        ' shows the error text instead of propagating it.
        On Error GoTo Err_Renamed

        conexionppal()

        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], " & _
                        "[ANNUL], [OBSERV],  [FECHAPAGO], [BANK], [NIT_CLIENT] " & _
                        "from [cr_table8] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"

        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Sql is reused for every query, so the parameters are cleared right after execution.
        ' Without this, adding @camp1 again for the detail query would fail on a duplicate name.
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()

            ' consec_id keeps the internal DOCUMENT key of the header row for use outside this
            ' routine.
            consec_id = recSet(0)


            ' parte del encabezado
            If Not IsDBNull(recSet(6)) Then
                ' With Option Compare Text, "s" also matches. An annulled document only raises a
                ' warning that includes its cause (column 5), and loading continues.
                If recSet(6) = "S" Then
                    Dim vigante As Object
                    vigante = recSet(5)
                    MsgBox(aviso16 & vigante, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            ' OBSERV is assigned without a null check, so a DBNull value raises a conversion error
            ' that lands in Err_Renamed.
            TB_10.Text = recSet(7)
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")

            ' Mid keeps at most 14 characters starting at the sixth, dropping the first five. For
            ' example, a value "ABCDE12345" gives "12345".
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))
            NumBanco = Trim(Mid(recSet(9), 6, 14))

            ' NumBanco holds the same substring just assigned to CB_30, so they differ only when
            ' the combo did not keep the assigned text. The message treats that case as a bank no
            ' longer in the database.
            If Me.CB_30.Text <> NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, " & _
                        "tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If


            If Not IsDBNull(recSet(10)) Then
                Lb_15.Text = recSet(10)
            End If

            ' The header reader must be closed before a second command runs on the same
            ' connection; an open SqlDataReader blocks it unless MARS is enabled.
            recSet.Close()

            ' parte de detalle de articulos 

            rLbx_1.Items.Clear()
            ' Clearing rLbx_2 here makes the row numbers built below start again at 1.
            rLbx_2.Items.Clear()

            ' Joins header and detail on DOCUMENT with the same document/company filter. IsNull
            ' turns a missing TIP_CONS into an empty string so column 9 is never DBNull.
            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.FACTURA, B8.VR_1, B8.VR_2, " & _
                                "B8.VR_3, B8.VR_4, B8.VR_5, B8.VR_6, IsNull(B8.TIP_CONS, '') " & _
                                "from [cr_table8] A8, [cr_table8det] B8 WHERE A8.DOCUMENT = B8.DOCUMENT " & _
                                "AND A8.DOC_COMP = @camp1 AND A8.COMPANY = @camp2"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then

                Do While recSet.Read()

                    ' The first column is a 1-based row number taken from the current item count.
                    ' For example, the third row read gets "3".
                    Dim ItemX As New ListViewItem(rLbx_2.Items.Count() + 1)

                    ItemX.SubItems.Add(recSet(2))

                    ' FormatNumber uses two decimals and the regional separators, so 1500 shows as
                    ' "1,500.00" under an English locale.
                    ItemX.SubItems.Add(FormatNumber(recSet(3), 2))
                    ItemX.SubItems.Add(FormatNumber(recSet(4), 2))
                    ItemX.SubItems.Add(FormatNumber(recSet(5), 2))
                    ItemX.SubItems.Add(FormatNumber(recSet(6), 2))

                    ItemX.SubItems.Add(FormatNumber(recSet(7), 2))
                    ' A null VR_6 is shown as a plain "0", not formatted like the other amounts.
                    If Not IsDBNull(recSet(8)) Then
                        ItemX.SubItems.Add(recSet(8))
                    Else
                        ItemX.SubItems.Add("0")
                    End If

                    ' The row already has 8 columns (number, FACTURA, VR_1 to VR_6), so TIP_CONS
                    ' is added only when the list view defines a ninth column.
                    If rLbx_2.Columns.Count > 8 Then
                        ItemX.SubItems.Add(recSet(9))
                    End If

                    rLbx_2.Items.Add(ItemX)
                Loop

            End If
            ' carga el detalle de articulos de la cuentas

        Else
            ' No header row: the message is shown and TextBox52 is emptied, which skips the
            ' follow-up calls below.
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        ' On the found path this closes the detail reader, since the header reader was closed
        ' earlier; on the not-found path it closes the header reader.
        recSet.Close()
        datConnection.Close()

        ' Follow-up loading and the package total run only after the connection is closed and only
        ' when a document was found.
        If Not TextBox52.Text = "" Then
            call_Detalles()

            calcpaque() ' calculo del valor del paquete
        End If

        Exit Sub

Err_Renamed:
        ' Clearing here keeps the next call from inheriting parameters left behind when the error
        ' struck between Add and Clear.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Loads a client advance with the same header query as call_cobro. From the detail only the
    ''' first row is used, to set ant_select and TB_5 before call_Detalles runs.
    ''' </summary>
    Private Sub call_Anticipo_Cl()

        On Error GoTo Err_Renamed

        conexionppal()

        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], " & _
                        "[ANNUL], [OBSERV],  [FECHAPAGO], [BANK], [NIT_CLIENT] " & _
                        "from [cr_table8] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"

        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet(0)

            ' parte del encabezado
            If Not IsDBNull(recSet(6)) Then
                If recSet(6) = "S" Then
                    Dim vigante As Object
                    vigante = recSet(5)
                    MsgBox(aviso16 & vigante, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_10.Text = recSet(7)
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            ' Unlike call_cobro, no NumBanco copy is kept and no bank check is made.
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))

            If Not IsDBNull(recSet(10)) Then
                Lb_15.Text = recSet(10)
            End If

            recSet.Close()

            ' parte de detalle de articulos 

            rLbx_1.Items.Clear()

            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.FACTURA, B8.VR_1, B8.VR_2, " & _
                                "B8.VR_3, B8.VR_4, B8.VR_5, B8.VR_6, IsNull(B8.TIP_CONS, '') " & _
                                "from [cr_table8] A8, [cr_table8det] B8 WHERE A8.DOCUMENT = B8.DOCUMENT " & _
                                "AND A8.DOC_COMP = @camp1 AND A8.COMPANY = @camp2"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then

                ' Only the first detail row is read; any further rows are ignored.
                recSet.Read()

                ' ant_select carries FACTURA into call_Detalles and is reset to empty once that
                ' call returns.
                ant_select = recSet(2)
                TB_5.Text = FormatNumber(recSet(3), 2)

            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()

        If Not TextBox52.Text = "" Then
            call_Detalles()
        End If

        ' The reset happens only on the normal exit path; Err_Renamed leaves ant_select with
        ' whatever was set.
        ant_select = ""

        Exit Sub

Err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Loads a supplier advance from cr_table19 and cr_table19det, mirroring call_Anticipo_Cl but
    ''' reading COMPRA in place of FACTURA.
    ''' </summary>
    Private Sub call_Anticipo_Pv()

        On Error GoTo Err_Renamed

        conexionppal()

        ' Column 10 here is TIP_COMP wrapped in IsNull, so the null guard below always passes for
        ' this query.
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], " & _
                        "[ANNUL], OBSERV, FECHAPAGO, BANK, IsNull(TIP_COMP,'') " & _
                        "from [cr_table19] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"

        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then

            recSet.Read()
            consec_id = recSet(0)

            ' parte del encabezado
            If Not IsDBNull(recSet(6)) Then
                If recSet(6) = "S" Then
                    Dim vigante As Object
                    vigante = recSet(5)
                    MsgBox(aviso16 & vigante, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_10.Text = recSet(7)
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))

            If Not IsDBNull(recSet(10)) Then
                Lb_15.Text = recSet(10)
            End If

            recSet.Close()

            rLbx_1.Items.Clear()
            ' parte de detalle de articulos


            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.COMPRA, B8.VR_1, B8.VR_2, " & _
                                "B8.VR_3, B8.VR_4, B8.VR_5 " & _
                                "from [cr_table19] A8, [cr_table19det] B8 WHERE A8.DOCUMENT = B8.DOCUMENT " & _
                                "AND A8.DOC_COMP = @camp1 AND A8.COMPANY = @camp2"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then

                recSet.Read()

                ' ant_select takes COMPRA for call_Detalles and is cleared again after that call.
                ant_select = recSet(2)
                TB_5.Text = FormatNumber(recSet(3), 2)

            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()

        If Not TextBox52.Text = "" Then

            call_Detalles()
        End If

        ant_select = ""

        Exit Sub

Err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Loads a client cross-application from a single joined query: cross detail rows, their header
    ''' and the client name matched through NIT_CLIENT = APTO. Only calcpaque runs afterwards.
    ''' </summary>
    Private Sub call_cruce_cl()
        On Error GoTo Err_Renamed

        conexionppal()


        ' Here TextBox52 is matched against A8.DOCUMENT, not DOC_COMP as in the other routines.
        ' The company filter applies to C8 and ties A2 to A8's company.
        Sql.CommandText = "Select C8.DOCUMENT, C8.COMPANY, C8.FACTURA, C8.TIP_CONS, C8.VR_1, " & _
                            "C8.USUARIO, C8.[NOW], C8.[USER MODIFIC], C8.[NOW MODIFI], C8.[NOW ANNUL], " & _
                            "C8.[CAUSE ANNUL], C8.[ANNUL], A8.[NIT_CLIENT], A2.NAME " & _
                            "from [cr_table8det_cr] C8, [cr_table8] A8, [cr_table2] A2 " & _
                            "WHERE A8.DOCUMENT = C8.DOCUMENT AND A8.DOCUMENT = @camp1 " & _
                            "AND A8.[NIT_CLIENT] = A2.APTO AND A8.COMPANY = A2.COMPANY AND C8.COMPANY = @camp2"

        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            If recSet.HasRows Then

                Do While recSet.Read()

                    ' The annul check runs per row, so several annulled rows can show several
                    ' warnings.
                    If Not IsDBNull(recSet(11)) Then
                        If recSet(11) = "S" Then
                            Dim vigante As Object
                            vigante = recSet(10)
                            MsgBox(aviso16 & vigante, MsgBoxStyle.Exclamation, "CalvaTo")
                        End If
                    End If

                    ' The header fields are rewritten on each row, so the last row read sets them.
                    Lb_3.Text = Format(recSet(6), "yyyy/MM/dd")
                    Lb_15.Text = recSet(12)
                    TB_14.Text = recSet(13)

                    Dim ItemX As New ListViewItem(rLbx_2.Items.Count() + 1)

                    ItemX.SubItems.Add(recSet(2))
                    ItemX.SubItems.Add(recSet(3))
                    ' FormatNumber without a digit count uses the regional default number of
                    ' decimals.
                    val3 = recSet(4)
                    ItemX.SubItems.Add(FormatNumber(val3))
                    ' DOCUMENT is kept as the last subitem of each row.
                    ItemX.SubItems.Add(recSet(0))

                    rLbx_2.Items.Add(ItemX)
                Loop

            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()


        If Not TextBox52.Text = "" Then
            calcpaque() ' calculo del valor del paquete
        End If

        Exit Sub

Err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads a supplier cross-application: cross rows from cr_table19det_cr with their header, the
    ''' supplier name from cr_table12 and the invoice number from cr_table16. Only calcpaque runs
    ''' afterwards.
    ''' </summary>
    Private Sub call_cruce_pv()
        On Error GoTo Err_Renamed

        conexionppal()

        ' vbCrLf and vbTab only add whitespace to the SQL text. TIP_COMP is matched to
        ' cr_table12.DOCUMENT from its sixth character, which drops the first five characters like
        ' the Mid used on BANK. A16 is matched by company, DOC_COMP = COMPRA and TIPO.
        Sql.CommandText = "Select C19.DOCUMENT, C19.COMPANY, C19.COMPRA, A16.FACTURA, C19.VR_1, " & _
                        "C19.USUARIO, C19.[NOW], C19.[USER MODIFIC], " & vbCrLf & _
                        vbTab & "        C19.[NOW MODIFI], C19.[NOW ANNUL], C19.[CAUSE ANNUL], C19.[ANNUL], A19.[TIP_COMP], A12.[NAME], C19.TIPO" & vbCrLf & _
                        vbTab & "        from [cr_table19det_cr] C19, [cr_table19] A19, [cr_table12] A12, [cr_table16] A16 WHERE A19.DOCUMENT = C19.DOCUMENT AND A16.COMPANY = C19.COMPANY " & vbCrLf & _
                        vbTab & "        AND A16.DOC_COMP = C19.COMPRA AND A19.DOCUMENT = @camp1 AND A19.[TIP_COMP] = SubString(A12.DOCUMENT,6,25) AND A19.COMPANY = A12.COMPANY AND C19.COMPANY = @camp2" & _
                        " AND A16.TIPO = C19.TIPO"

        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            If recSet.HasRows Then

                Do While recSet.Read()

                    If Not IsDBNull(recSet(11)) Then
                        If recSet(11) = "S" Then
                            Dim vigante As Object
                            vigante = recSet(10)
                            MsgBox(aviso16 & vigante, MsgBoxStyle.Exclamation, "CalvaTo")
                        End If
                    End If

                    Lb_3.Text = Format(recSet(6), "yyyy/MM/dd")
                    ' Lb_15 gets TIP_COMP and TB_14 gets the name from cr_table12, from the last
                    ' row read.
                    Lb_15.Text = recSet(12)
                    TB_14.Text = recSet(13)

                    Dim ItemX As New ListViewItem(rLbx_2.Items.Count() + 1)

                    ItemX.SubItems.Add(recSet(2))
                    ItemX.SubItems.Add(recSet(3))
                    val3 = recSet(4)
                    ItemX.SubItems.Add(FormatNumber(val3))
                    ItemX.SubItems.Add(recSet(0))
                    ' TIPO is added after DOCUMENT, giving these rows one more column than in
                    ' call_cruce_cl.
                    ItemX.SubItems.Add(recSet(14))


                    rLbx_2.Items.Add(ItemX)
                Loop

            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()


        ' The package total is recalculated only when the document was found, after the connection
        ' is closed.
        If Not TextBox52.Text = "" Then
            calcpaque() ' calculo del valor del paquete
        End If

        Exit Sub

Err_Renamed:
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
