' Loads the data behind a return or note document into the form's two list views. call_nc and
' call_nd read the header of the document typed in TB_1, and call_nc can also load its items.
' call_cuentxpag fills rLbx_1 with the open balances for the account in Lb_15, then offers to link
' a pending record to a purchase. All three share one command object, one reader and one
' connection, and each clears the parameters right after executing. Option Compare Text makes
' string tests here case-insensitive, so "a" matches "A" and "falso" matches "Falso".
Option Compare Text
Imports System.IO.File
Imports System.Data.SqlClient
Imports System.Globalization.DateTimeFormatInfo
Imports System.Globalization.CultureInfo
Imports System.Runtime.InteropServices
Imports generaxml_data.Funciones
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the client, payment form and bank for the document number in TB_1 and the type in
    ''' CB_39, keeping only the first row. It then asks whether to load the items. If the user says
    ''' yes, the items go into rLbx_2 and calcpaque runs. If the user says no, both lists stay empty
    ''' because they were cleared at the start.
    ''' </summary>
    Private Sub call_nc()
        On Error GoTo hayerror
        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        titulo = Me.Text
        Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        ' The company code is joined into the text. The two user-entered values are passed as
        ' parameters.
        Sql.CommandText = "SELECT A7.FORMA_PAGO, A7.CAMPO1, A7.CLIENTE, A2.[NAME] FROM CR_TABLE7 A7, CR_TABLE2 A2 " & _
                          " WHERE A7.COMPANY = A2.COMPANY AND A7.CLIENTE = A2.APTO AND A7.COMPANY = '" & codempresa & "' AND A7.DOC_COMP = " & _
                           "@camp1 AND A7.TIP_CONS = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TB_1.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Me.CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        ' Clearing the parameters here lets the shared command add the same parameter names again
        ' later without a duplicate-name error.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            NumForma_pago = recSet.Item(0)
            NumBanco = recSet.Item(1)
            CodCliente = recSet.Item(2)
            TB_14.text = recSet.Item(3)
            Lb_12.text = CodCliente
            code_client = CodCliente
        End If

        recSet.Close()
        datConnection.Close()
        ' The first connection is closed before the question is asked, so no connection stays open
        ' while the message box waits for the user.
        Me.Text = ".......CHARGING ITEMS TO THE RETURN......"
        Mensaje = av_263
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = av_262
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = MsgBoxResult.Yes Then
            conexionppal()
            Sql.CommandText = "Exec spProcedimiento159 '" & codempresa & "', @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TB_1.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Me.CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Do While recSet.Read()
                    ' Rows are numbered from 1 in the first column. Each row then gets three text
                    ' columns and a fixed "0" column. After those come two amounts with two
                    ' decimals, one more text column, and a last amount.
                    Dim rLbx_2it As New ListViewItem((rLbx_2.Items.Count + 1).ToString)
                    c1 = recSet.Item(0)
                    c2 = recSet.Item(1)
                    c3 = recSet.Item(2)
                    rLbx_2it.SubItems.Add(c1)
                    rLbx_2it.SubItems.Add(c2)
                    rLbx_2it.SubItems.Add(c3)
                    rLbx_2it.SubItems.Add("0")
                    val4 = recSet.Item(3)
                    val5 = recSet.Item(4)
                    c4 = recSet.Item(5)
                    rLbx_2it.SubItems.Add(FormatNumber(val4, 2))
                    rLbx_2it.SubItems.Add(FormatNumber(val5, 2))
                    rLbx_2it.SubItems.Add(c4)
                    rLbx_2it.SubItems.Add(FormatNumber(recSet.Item(6), 2))
                    rLbx_2.Items.Add(rLbx_2it)
                Loop
            End If
            ' calcpaque runs after every item is in rLbx_2, so it sees the complete list.
            calcpaque()
            recSet.Close()
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
' The handler releases the reader and connection only if they are still open. It resets the cursor
' and caption, then shows the error text.
hayerror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("Error " & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Reads the supplier code, name, bank and payment form for the document in TB_1, limited to
    ''' type 'C'. The lists are cleared only when bandera is False, so other callers can keep the
    ''' rows already loaded.
    ''' </summary>
    Private Sub call_nd()
        On Error GoTo hayerror
        ' Stops before any query if validacionSQL returns True, and puts the focus back on TB_1.
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        If bandera = False Then
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
        End If
        titulo = Me.Text
        Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        Sql.CommandText = "Select A.PROVEEDOR, B.[NAME], A.BANK, A.FORMA_PAGO FROM cr_table16 A, cr_table12 B where A.COMPANY = B.COMPANY And A.COMPANY = '" & codempresa & "'
                            AND A.PROVEEDOR =  SUBSTRING(B.DOCUMENT,6,25) AND A.DOC_COMP = @camp1 and A.TIPO = 'C'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            Lb_12.text = recSet.Item(0)
            TB_14.text = recSet.Item(1)
            ' The bank value is stored with the company code in front of the value from the table.
            NumBanco = codempresa + recSet.Item(2)
            NumForma_pago = recSet.Item(3)
        End If

        recSet.Close()
        datConnection.Close()
        Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
hayerror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Fills rLbx_1 with open balances for the account in Lb_15. When t_cxp is "A" it uses a stored
    ''' procedure with fixed columns. In every other case it builds the query from a saved report
    ''' definition, then checks for an unlinked pending record.
    ''' </summary>
    Private Sub call_cuentxpag()
        On Error GoTo hayerror
        If t_cxp = "A" Then
            conexionppal()
            Sql.CommandText = "exec spProcedimiento2 " & codempresa & ", @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            Dim rLbx_1it As ListViewItem
            Dim v1 As Double
            v1 = 0
            If recSet.HasRows Then
                Do While recSet.Read()
                    ' Balance is column 3 minus columns 4, 5 and 6. Only rows whose balance is 1
                    ' or more away from zero are shown. For example, 100 − 60 − 39.5 − 0 = 0.5 is
                    ' skipped, while −2 is kept.
                    If (recSet.Item(3) - recSet.Item(4) - recSet.Item(5) - recSet.Item(6)) >= 1 Or (recSet.Item(3) - recSet.Item(4) - recSet.Item(5) - recSet.Item(6)) <= -1 Then
                        rLbx_1it = New ListViewItem((rLbx_1.Items.Count + 1).ToString)
                        rLbx_1it.SubItems.Add(recSet.Item(0))
                        rLbx_1it.SubItems.Add(recSet.Item(1))
                        rLbx_1it.SubItems.Add(FormatNumber(recSet.Item(3), 2))
                        rLbx_1it.SubItems.Add(FormatNumber(recSet.Item(4) + recSet.Item(5) + recSet.Item(6), 2))
                        rLbx_1it.SubItems.Add(FormatNumber(recSet.Item(3) - recSet.Item(4) - recSet.Item(5) - recSet.Item(6), 2))
                        rLbx_1it.SubItems.Add(recSet.Item(2))
                        rLbx_1it.SubItems.Add(recSet.Item(7))
                        rLbx_1.items.Add(rLbx_1it)
                        ' v1 adds up only the balances of the rows shown. Lb_19 is updated only
                        ' when the procedure returned rows.
                        v1 = v1 + recSet.Item(3) - recSet.Item(4) - recSet.Item(5) - recSet.Item(6)
                    End If
                Loop
                Lb_19.text = FormatNumber(v1, 2)
            End If
            recSet.Close()
            datConnection.Close()
        Else
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            Dim cont As Integer
            titulo = Me.Text
            Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY......"
            conexionppal()
            ' Reads the saved report named from the company code plus "rLbx_1PAGO". The table,
            ' criteria and order text come from the first row. Each detail row, in ORDER_REPORT
            ' order, adds one field.
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A2.FORMAT_REPORT " & _
                              "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 " & _
                              "WHERE A1.COMPANY = '" & codempresa & "' " & _
                              "AND A2.COMPANY = '" & codempresa & "' AND A1.NAME = '" & codempresa & "rLbx_1PAGO' AND A1.NAME = A2.NAME " & _
                              " ORDER BY A2.ORDER_REPORT ASC"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            If recSet.HasRows = True Then
                recSet.Read()
                cont = 1
                orderbyfin = recSet.Item(2)
                campos = recSet.Item(3)
                format_livt_v = ""
                ' The appended condition uses the alias A12, so the stored table text must define
                ' that alias.
                consultaini = " " + recSet.Item(0) + " " + recSet.Item(1) + " AND SUBSTRING(A12.DOCUMENT, 6,20) =  @camp1"
                ' Builds a format string that marks each column's format with "*n". A closing "*n"
                ' is added after the last one. For example, formats "#,##0.00" and empty give
                ' "*1#,##0.00*2*3".
                format_livt_v = "*" + cont.ToString + recSet.Item(4)
                cont += 1
                Do While recSet.Read
                    campos = campos + ", " + recSet.Item(3)
                    format_livt_v = format_livt_v + "*" + cont.ToString + recSet.Item(4)
                    cont = cont + 1
                Loop
                format_livt_v = format_livt_v + "*" & cont.ToString
                recSet.Close()
            Else
                ' With no report definition the method resets the cursor and caption and returns
                ' without loading anything.
                recSet.Close()
                datConnection.Close()
                Cursor = Cursors.Default
                Me.Text = titulo
                Exit Sub
            End If

            ' The connection from the definition query is still open here and is reused.
            consulta = "Select " + campos + consultaini + orderbyfin
            Sql.CommandText = consulta
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Dim col As Integer
                Dim contg As Integer
                Dim format_livt As String
                Dim pos1, pos2 As Integer
                contg = 0
                Do While recSet.Read
                    Dim item As New ListViewItem((contg + 1).ToString)
                    col = 0
                    Do Until col = recSet.FieldCount
                        pos1 = InStr(1, format_livt_v, "*" & (col + 1).ToString)
                        pos2 = InStr(1, format_livt_v, "*" & (col + 2).ToString)
                        ' Takes the text between column n's "*n" mark and the next mark. For
                        ' "*1#,##0.00*2*3" and the first column, pos1=1 and pos2=11. Mid then
                        ' starts at position 3 and takes 8 characters, which gives "#,##0.00".
                        format_livt = Mid(format_livt_v, (pos1 + 1 + Len((col + 1).ToString)), pos2 - pos1 - 1 - Len((col + 1).ToString))
                        item.SubItems.Add(Format(recSet.Item(col), format_livt))
                        col = col + 1
                    Loop
                    rLbx_1.Items.Add(item)
                    contg = contg + 1
                Loop
            End If
            recSet.Close()
            Dim num_comp As Integer
            Dim doc_comp As Integer
            Dim sval As Double
            sval = 0
            num_comp = 0
            doc_comp = 0
            ' Looks for a non-annulled record of type Lb_15 whose detail has COMPRA = 0. Only the
            ' first such row is used.
            Sql.CommandText = "Select B19.DOCUMENT, A19.DOC_COMP, B19.VR_1 From cr_table19 A19, cr_table19det B19 " & _
                      "Where  A19.DOCUMENT = B19.DOCUMENT AND A19.COMPANY = '" & codempresa & "' AND A19.TIP_COMP = @camp1 AND B19.COMPRA = 0 AND (A19.ANNUL IS NULL OR A19.ANNUL <> 'S')"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                pend_ant = "S"
                num_comp = recSet.Item(0)
                doc_comp = recSet.Item(1)
                sval = recSet.Item(2)
            Else
                pend_ant = "N"
            End If
            recSet.Close()
            datConnection.Close()
            Cursor = Cursors.Default
            Me.Text = titulo
            If pend_ant = "S" Then
                Mensaje = av_147 + " " + FormatNumber(sval, 2).ToString + " N° " + doc_comp.ToString
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = av_148
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = MsgBoxResult.Yes Then
                    ' Rejects an empty entry and the text "Falso" before writing anything.
                    mynum = InputBox(av_149, "CalvaTo")
                    If mynum = "" Then
                        MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo")
                        Exit Sub
                    End If
                    If mynum = "Falso" Then
                        MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo")
                        Exit Sub
                    End If
                    conexionppal()
                    ' Writes the entered value into COMPRA for every detail row of the record that
                    ' was found.
                    Sql.CommandText = "Update cr_table19det SET COMPRA = @camp1 Where  DOCUMENT = " & num_comp.ToString
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = mynum
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader()
                    Sql.Parameters.Clear()
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        Exit Sub
hayerror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        ' The caption is restored only if it still shows the query text. In the "A" branch the
        ' caption never changes, so titulo may not hold the current title.
        If Me.Text = ".......RUN QUERY......" Then
            Me.Text = titulo
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
