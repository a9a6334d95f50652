' Three query routines on the order form load data from the database into its list views, labels
' and shared form-level fields. Every query goes through the same shared objects: conexionppal
' opens datConnection, and the shared command Sql and reader recSet are reused from one query to
' the next. call_nc and call_nd fill the header from the document number in TB_1; call_nc can also
' load that document's lines into rLbx_2. call_cuentxpag lists a supplier's rows in rLbx_1 and may
' then record a pending installment. Each routine sends runtime errors to a vacio handler, which
' clears parameters, closes the reader and connection, restores the cursor and title, and shows
' the error text.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

#Region "Run Query"
    Private Sub call_nc()
        On Error GoTo vacio

        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        ' The title is saved so both the normal exit and the error handler can put it back after
        ' it is replaced by the progress text.
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"

        conexionppal()
        Sql.CommandText = "SELECT A7.FORMA_PAGO, A7.CAMPO1, A7.CLIENTE, A2.[NAME] " &
            "FROM CR_TABLE7 A7, CR_TABLE2 A2 " &
            " WHERE A7.COMPANY = A2.COMPANY AND A7.CLIENTE = A2.APTO " &
            "AND A7.COMPANY = '" & codempresa & "' AND A7.DOC_COMP = @camp1 AND A7.TIP_CONS = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared straight after ExecuteReader so the next query on the shared Sql
        ' command starts with an empty parameter list.
        Sql.Parameters.Clear()
        ' Only the first row is read. When nothing matches, the payment, bank and client fields
        ' and both text boxes keep whatever they held before.
        If recSet.HasRows Then
            recSet.Read()
            NumForma_pago = recSet(0)
            NumBanco = recSet(1)
            CodCliente = recSet(2)
            TB_14.Text = recSet(3)
            Lb_12.Text = CodCliente
            code_client = CodCliente
        End If
        recSet.Close()
        datConnection.Close()
        Me.Text = ".......CHARGING ITEMS TO THE RETURN......"
        Mensaje = av_263
        ' Enter answers No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'Define el estilo de los botones del MsgBox.
        Título = av_262
        ' The default button is No (vbDefaultButton2), so pressing Enter skips loading the
        ' document's lines.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            conexionppal()
            Sql.CommandText = "Exec spProcedimiento159 '" & codempresa & "', @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                While recSet.Read
                    ' The item text is the list count plus one, so after the clear above the rows
                    ' are numbered 1, 2, 3 and so on.
                    Dim insp As New ListViewItem(rLbx_2.Items.Count + 1)
                    c1 = recSet(0)
                    c2 = recSet(1)
                    c3 = recSet(2)
                    insp.SubItems.Add(c1)
                    insp.SubItems.Add(c2)
                    insp.SubItems.Add(c3)
                    ' Each row is laid out as three raw fields, a literal "0", two fields to two
                    ' decimals, one raw field, then the seventh field to two decimals.
                    insp.SubItems.Add("0")
                    val4 = recSet(3)
                    val5 = recSet(4)
                    c4 = recSet(5)
                    insp.SubItems.Add(FormatNumber(val4, 2))
                    insp.SubItems.Add(FormatNumber(val5, 2))
                    insp.SubItems.Add(c4)
                    insp.SubItems.Add(FormatNumber(recSet(6), 2))
                    rLbx_2.Items.Add(insp)
                End While
            End If
            ' calcpaque runs once after the loop, while the reader is still open, and it runs even
            ' when no rows came back.
            calcpaque()
            recSet.Close()
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Return
vacio:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("Error " & Err.Description)

    End Sub

    Private Sub call_nd()
        On Error GoTo vacio

        ' When validacionSQL returns True, focus goes back to TB_1 and the lists are left
        ' untouched. Otherwise both lists are cleared only when bandera is False.
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        Else
            If bandera = False Then
                rLbx_1.Items.Clear()
                rLbx_2.Items.Clear()
            End If
        End If
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"

        'Insertar lo proveedor*************************************
        conexionppal()
        ' A supplier row matches when PROVEEDOR equals B.DOCUMENT from its sixth character onward,
        ' for up to 25 characters, and only rows with TIPO 'C' are used.
        Sql.CommandText = "Select A.PROVEEDOR, B.[NAME], A.BANK, A.FORMA_PAGO FROM cr_table16 A, cr_table12 B where A.COMPANY = B.COMPANY And A.COMPANY = '" & codempresa & "'
                            AND A.PROVEEDOR =  SUBSTRING(B.DOCUMENT,6,25) AND A.DOC_COMP = @camp1 and A.TIPO = 'C'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            Lb_12.Text = recSet(0)
            TB_14.Text = recSet(1)
            ' NumBanco combines codempresa with the BANK column. The other header fields come
            ' straight from the first row.
            NumBanco = codempresa + recSet(2)
            NumForma_pago = recSet(3)
        End If

        recSet.Close()
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Return
vacio:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

#End Region

#Region "cuetas por pagar"
    Private Sub call_cuentxpag()
        On Error GoTo vacio

        ' This path leaves the cursor and title untouched and lists the supplier's rows anew.
        If t_cxp = "A" Then
            Dim saldaux1 As Double
            conexionppal()
            ' The supplier code in Lb_15 is the only bound parameter here. Only rLbx_1 is refilled
            ' on this path.
            Sql.CommandText = "exec spProcedimiento2 " & codempresa & ", @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            rLbx_1.Items.Clear()
            If recSet.HasRows Then
                While recSet.Read
                    Dim insp As ListViewItem

                    ' The balance is field 3 minus fields 4, 5 and 6, and rows are kept only when
                    ' that balance is at least 1 away from zero. For example, 100-60-30-9.5=0.5 is
                    ' skipped, while 100-60-30-5=5 is listed.
                    If recSet(3) - recSet(4) - recSet(5) - recSet(6) >= 1 Or recSet(3) - recSet(4) - recSet(5) - recSet(6) <= -1 Then

                        insp = New ListViewItem(rLbx_1.Items.Count + 1)
                        insp.SubItems.Add(recSet(0))
                        insp.SubItems.Add(recSet(1))
                        insp.SubItems.Add(FormatNumber(recSet(3), 2))
                        insp.SubItems.Add(FormatNumber(recSet(4) + recSet(5) + recSet(6), 2))
                        insp.SubItems.Add(FormatNumber(recSet(3) - recSet(4) - recSet(5) - recSet(6), 2))
                        insp.SubItems.Add(recSet(2))
                        insp.SubItems.Add(recSet(7))
                        rLbx_1.Items.Add(insp)
                        saldaux1 = saldaux1 + recSet(3) - recSet(4) - recSet(5) - recSet(6)

                    End If
                End While
            End If
            ' Lb_19 totals only the listed balances, so rows below the threshold are left out. It
            ' shows zero when no row qualifies.
            Lb_19.Text = FormatNumber(saldaux1, 2)
            recSet.Close()
            datConnection.Close()
            Exit Sub
        End If

        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"

        conexionppal()
        ' The layout comes from configuration tables. The header row supplies the table clause,
        ' criteria and ORDER BY, and each detail row, in ORDER_REPORT order, adds one field and
        ' its display format.
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A2.FORMAT_REPORT " &
                        "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 " &
                        "WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' " &
                        "AND A1.NAME = '" & codempresa & "rLbx_1PAGO' AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            recSet.Read()
            Dim i As Integer = 1
            orderbyfin = recSet(2)
            campos = recSet(3)
            format_livt_v = ""
            ' The configured criteria get an extra condition: A12.DOCUMENT from its sixth
            ' character must equal the supplier code bound as @camp1.
            consultaini = " " + recSet(0) + " " + recSet(1) + " AND SUBSTRING(A12.DOCUMENT, 6,20) =  @camp1"
            ' Formats are packed as "*n" followed by the format for each column, and a trailing
            ' "*n+1" marks the end. For example, two columns with formats "#,##0.00" and "" give
            ' "*1#,##0.00*2*3".
            format_livt_v = "*" + i.ToString + recSet(4)
            i = i + 1
            While recSet.Read
                campos = campos + ", " + recSet(3)
                format_livt_v = format_livt_v + "*" + i.ToString + recSet(4)
                i = i + 1
            End While
            format_livt_v = format_livt_v & "*" + i.ToString
        End If
        recSet.Close()

        ' When the configuration has no rows, campos, consultaini and orderbyfin keep their values
        ' from an earlier call.
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            Dim k As Integer, primera As Integer, ultima As Integer
            Dim formateador As String
            Dim numfila As Integer = 0
            While recSet.Read
                Dim item302 As New ListViewItem(numfila + 1)
                For k = 0 To recSet.FieldCount - 1
                    ' The format for column k is the text between markers "*k+1" and "*k+2". With
                    ' "*1#,##0.00*2*3" and k=0, primera is 1 and ultima is 11, so Mid starts at 3
                    ' and takes 8 characters, giving "#,##0.00". The query must return exactly as
                    ' many columns as there are configured rows.
                    primera = InStr(1, format_livt_v, "*" & (k + 1).ToString)
                    ultima = InStr(1, format_livt_v, "*" & (k + 2).ToString)
                    formateador = Mid(format_livt_v, primera + 1 + Len((k + 1).ToString), ultima - primera - 1 - Len((k + 1).ToString))
                    item302.SubItems.Add(Format(recSet(k), formateador))
                Next

                rLbx_1.Items.Add(item302)
                numfila += 1
            End While
        End If
        recSet.Close()
        Dim linea As Integer = 0, cuotapa As Integer = 0
        Dim vrcuota As Double = 0

        ' This looks for an installment detail row with COMPRA = 0 whose header is not annulled.
        ' Only the first such row is used, and pend_ant records whether one exists.
        Sql.CommandText = "Select B19.DOCUMENT, A19.DOC_COMP, B19.VR_1 From cr_table19 A19, cr_table19det B19 Where  A19.DOCUMENT = B19.DOCUMENT AND A19.COMPANY = '" & codempresa & "' AND " &
                            "A19.TIP_COMP = @camp1 AND B19.COMPRA = 0 AND (A19.ANNUL IS NULL OR A19.ANNUL <> 'S')"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            pend_ant = "S"
            linea = recSet(0)
            cuotapa = recSet(1)
            vrcuota = recSet(2)
        Else
            pend_ant = "N"
        End If

        recSet.Close()
        ' The connection is closed and the cursor and title are restored before any prompt, so the
        ' user sees the form in its normal state.
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If pend_ant = "S" Then
            Mensaje = av_147 & " " & FormatNumber(vrcuota, 2).ToString & " N° " & cuotapa.ToString()
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'Define el estilo de los botones del MsgBox.
            Título = av_148
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = MsgBoxResult.Yes Then
                ' An empty answer, which includes Cancel, or the text "Falso" (matched in any case
                ' under Option Compare Text) shows av_150 and leaves the row unchanged.
                mynum = InputBox(av_149, "CalvaTo")
                If mynum = "" Then MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo") : Exit Sub
                If mynum = "Falso" Then MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo") : Exit Sub
                conexionppal()
                ' The entered value is written into COMPRA for the DOCUMENT read from the detail
                ' row. The reader opened for the update is closed straight away.
                Sql.CommandText = "Update cr_table19det SET COMPRA = @camp1 Where  DOCUMENT = " & linea.ToString()
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = mynum
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
                Exit Sub
            Else
                Exit Sub
            End If

        End If


        ' This line is reached only when no pending installment was found.
        Exit Sub
vacio:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        ' The cursor and title are restored only when the wait cursor is showing. This leaves the
        ' t_cxp = "A" path alone, since it never saved titulo.
        If Me.Cursor = Cursors.WaitCursor Then
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub
#End Region
End Class
