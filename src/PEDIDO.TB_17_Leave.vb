' Leave handlers for the form's entry boxes. TB_17 looks up the entered code, on a local server or
' through the main connection. A match adds a one-unit line to rLbx_2, then clears the entry
' boxes. TB_21, TB_22 and TB_42 check that their text is numeric and reformat it to two decimals
' into form fields (val6, val7, val10_dcto). TB_22 also writes val1–val7, c3 and c4 into rLbx_2 as
' a new or edited row, with a layout that depends on nameform. Every change to the list or
' discount is followed by calcpaque. Option Compare Text makes all these string tests
' case-insensitive, so "factura" matches "FACTURA".
Option Compare Text
Imports System.Data.SqlClient
Imports modernProgressBar
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reader columns 0–4 fill the new row: code, description, two prices and IVA. Columns 5 and 6
    ''' are read only on the main path when T_e is "03".
    ''' </summary>
    Private Sub TB_17_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_17.Leave
        ' Any runtime error, such as a failed open or a bad conversion of a reader value, jumps to
        ' err. That handler releases whatever is still open.
        On Error GoTo err
        ' Lb_12 is set to "1" before call_Detalles, so later leaves skip this call. That lasts
        ' until Lb_12 is emptied again, which TB_22_Leave does after committing a row.
        If (nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "PEDIDO") And Lb_12.Text = "" And TB_14.Text = "" Then
            Lb_12.Text = "1"
            call_Detalles()
        End If
        ' If validacionSQL returns True, focus goes back to TB_17 and no query runs. The text is
        ' left as typed.
        If validacionSQL(TB_17.Text, av_154) = True Then
            TB_17.Focus()
            Exit Sub
        End If
        If Not TB_17.Text = "" Then
            ' The lookup only runs when the box accepts more than two characters. When MaxLength
            ' is 2 or less, leaving the box does nothing further.
            If TB_17.MaxLength > 2 Then
                ' When hab_server_local is "S", the query text is sent directly over
                ' datConnection3. Otherwise the main path uses datConnection and a stored
                ' procedure.
                If hab_server_local = "S" Then
                    ' The connection string is reassigned on every leave. This works only because
                    ' datConnection3 is closed at the end of the lookup and in err, since
                    ' SqlConnection refuses a new string while open.
                    datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                    datConnection3.Open()
                    ' With T_e "03", the code is matched against Barras.CODE1. DOC_COMP DESC puts
                    ' the highest DOC_COMP first, and only that first row is read. Otherwise the
                    ' code is matched against Novd.REFERENCIA. In both queries column 0 is the
                    ' up-to-15 characters of DOCUMENT starting at position 6.
                    If T_e = "03" Then
                        Sql3.CommandText = "Select B.PTO, N.DESCR, N.PRICE1, N.PRICE2, ISNULL(N.IVA,0) IVA From Novd N, Barras B Where N.COMPANY = @empresa And B.PTO = SUBSTRING(N.DOCUMENT,6,15) AND N.COMPANY = B.COMPANY And B.CODE1 = @camp1 order by B.DOC_COMP DESC"
                    Else
                        Sql3.CommandText = "Select SUBSTRING(N.DOCUMENT,6,15), N.DESCR, N.PRICE1, N.PRICE2, ISNULL(N.IVA,0) IVA From Novd N Where N.COMPANY = @empresa And N.REFERENCIA = @camp1"
                    End If
                    ' Cleared first so no @empresa/@camp1 left from an earlier command duplicates
                    ' the names being added.
                    Sql3.Parameters.Clear()
                    Sql3.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                    Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_17.Text)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader
                    ' The command has already executed, so clearing here only leaves Sql3 empty
                    ' for the next lookup. Its reader stays usable.
                    Sql3.Parameters.Clear()
                    If recSet3.HasRows = True Then
                        recSet3.Read()
                        ' The item text is the new row's 1-based position. With 3 rows already
                        ' listed, the new one shows 4.
                        Dim as1 As New ListViewItem(rLbx_2.Items.Count + 1)
                        as1.SubItems.Add(recSet3(0))
                        as1.SubItems.Add(recSet3(1))
                        as1.SubItems.Add(FormatNumber(1, 2))
                        ' tipo_cliente "X" takes PRICE2 (column 3); any other value takes PRICE1
                        ' (column 2).
                        If tipo_cliente = "X" Then
                            val5 = recSet3(3)
                        Else
                            val5 = recSet3(2)
                        End If
                        ' Quantity is fixed at 1, so the price and total columns are equal. For
                        ' example, PRICE1 12.5 shows as 12.50 in both.
                        as1.SubItems.Add(FormatNumber(val5, 2))
                        as1.SubItems.Add(FormatNumber(val5 * 1, 2))
                        as1.SubItems.Add(Trim(TB_17.Text))
                        as1.SubItems.Add(recSet3(4))
                        rLbx_2.Items.Add(as1)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        ' Only once the list holds more than 80 rows does revisar_camP_Final run.
                        ' It receives the code and description joined by an underscore, for
                        ' example "7501_Box" for code 7501 and description Box.
                        If rLbx_2.Items.Count > 80 Then
                            revisar_camP_Final(Trim(TB_17.Text) & "_" & recSet3(1).ToString)
                        End If
                        ' The entry boxes are emptied and calcpaque runs before focus returns to
                        ' TB_17. The next entry then starts from blank fields.
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        calcpaque()
                        TB_17.Focus()
                    Else
                        ' With no match, av_233 is shown and TB_17 keeps its text.
                        MessageBox.Show(av_233, "CysaRio")
                    End If
                    ' The reader is closed before its connection.
                    recSet3.Close()
                    datConnection3.Close()
                Else
                    conexionppal()
                    ' Sql's parameters start empty here because they are cleared after each
                    ' execute and in err. Otherwise these two names would be added twice.
                    Sql.CommandText = "EXEC [spProcedimiento124] @camp1, @camp2"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_17.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    ' The procedure's first row supplies the same columns 0–4 as the local query.
                    Sql.Parameters.Clear()
                    If recSet.HasRows = True Then
                        recSet.Read()
                        ' Only when T_e is "03" and column 6 is above zero does the line need
                        ' confirmation. No is the default button, so pressing Enter adds nothing,
                        ' and TB_17 keeps its text.
                        If T_e = "03" And recSet(6) > 0 Then
                            ' The prompt shows the first ten characters of column 5 and the value
                            ' of column 6, joined with av_234 and av_235.
                            Mensaje = av_234 & Mid(recSet(5).ToString, 1, 10) & av_235.ToString & recSet(6)
                            Estilo = vbYesNo + vbExclamation + vbDefaultButton2
                            Título = av_236
                            Respuesta = MsgBox(Mensaje, Estilo, Título)
                            If Respuesta = vbYes Then
                                ' This builds the same row as the local path, using the
                                ' procedure's reader.
                                Dim as1 As New ListViewItem(rLbx_2.Items.Count + 1)
                                as1.SubItems.Add(recSet(0))
                                as1.SubItems.Add(recSet(1))
                                as1.SubItems.Add(FormatNumber(1, 2))
                                If tipo_cliente = "X" Then
                                    val5 = recSet(3)
                                Else
                                    val5 = recSet(2)
                                End If
                                as1.SubItems.Add(FormatNumber(val5, 2))
                                as1.SubItems.Add(FormatNumber(val5 * 1, 2))
                                as1.SubItems.Add(Trim(TB_17.Text))
                                as1.SubItems.Add(recSet(4))
                                rLbx_2.Items.Add(as1)
                                rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                                If rLbx_2.Items.Count > 80 Then
                                    revisar_camP_Final(Trim(TB_17.Text) & "_" & recSet(1).ToString)
                                End If
                                codeProd = ""
                                TB_16.Text = ""
                                TB_17.Text = ""
                                TB_8.Text = ""
                                TB_9.Text = ""
                                calcpaque()
                                TB_17.Focus()
                            End If
                        Else
                            ' Rows with T_e other than "03", or with column 6 at zero or below,
                            ' are added without asking.
                            Dim as1 As New ListViewItem(rLbx_2.Items.Count + 1)
                            as1.SubItems.Add(recSet(0))
                            as1.SubItems.Add(recSet(1))
                            as1.SubItems.Add(FormatNumber(1, 2))
                            If tipo_cliente = "X" Then
                                val5 = recSet(3)
                            Else
                                val5 = recSet(2)
                            End If
                            as1.SubItems.Add(FormatNumber(val5, 2))
                            as1.SubItems.Add(FormatNumber(val5 * 1, 2))
                            as1.SubItems.Add(Trim(TB_17.Text))
                            as1.SubItems.Add(recSet(4))
                            rLbx_2.Items.Add(as1)
                            rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                            If rLbx_2.Items.Count > 80 Then
                                revisar_camP_Final(Trim(TB_17.Text) & "_" & recSet(1).ToString)
                            End If
                            codeProd = ""
                            TB_16.Text = ""
                            TB_17.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            calcpaque()
                            TB_17.Focus()
                        End If
                    Else
                        ' A code the procedure doesn't return gets the same av_233 message as the
                        ' local path.
                        MessageBox.Show(av_233, "CysaRio")
                    End If
                    recSet.Close()
                    datConnection.Close()
                End If
            End If
        End If
        Exit Sub
' Parameters are cleared and the local and main readers and connections are closed so the next
' lookup starts from an empty state. The cursor and title are restored before the error is shown.
err:    Sql.Parameters.Clear()
        Sql3.Parameters.Clear()
        ' recSet3 may still be Nothing if the error came before any local query. Hence the Nothing
        ' test before IsClosed.
        If Not recSet3 Is Nothing AndAlso recSet3.IsClosed = False Then
            recSet3.Close()
        End If
        If datConnection3.State <> ConnectionState.Closed Then
            datConnection3.Close()
        End If
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' Only Err.Description is shown. The entry boxes keep their contents so the value can be
        ' corrected.
        MsgBox("Error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Empty text is left alone. Numeric text is stored in val6 and redisplayed with two decimals,
    ''' so "3.5" becomes 3.50. Anything else shows av_111 and empties the box.
    ''' </summary>
    Private Sub TB_21_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_21.Leave
        If Not TB_21.Text = "" Then
            If IsNumeric(TB_21.Text) Then
                val6 = TB_21.Text
                TB_21.Text = FormatNumber(val6, 2)
            Else
                MessageBox.Show(av_111)
                TB_21.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving TB_22 with a number commits the current line. For FACTURA and COBRO it adds or edits
    ''' a row in rLbx_2; for other nameform values it only stores and formats val7.
    ''' </summary>
    Private Sub TB_22_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_22.Leave
        If Not TB_22.Text = "" Then
            If IsNumeric(TB_22.Text) Then
                val7 = TB_22.Text
                TB_22.Text = FormatNumber(val7, 2)
                If nameform = "FACTURA" Then
                    ' An empty indexlistv means a new row. Otherwise the selected row is
                    ' overwritten.
                    If indexlistv = "" Then
                        ' The FACTURA row layout is: position, TB_1, TB_2, val1 to val7, c3, c4.
                        ' The edit branch writes sub-items 1–11 in this same order.
                        Dim lizt1 As New ListViewItem(rLbx_2.Items.Count + 1)
                        lizt1.SubItems.Add(TB_1.Text)
                        lizt1.SubItems.Add(TB_2.Text)
                        lizt1.SubItems.Add(FormatNumber(val1, 2))
                        lizt1.SubItems.Add(FormatNumber(val2, 2))
                        lizt1.SubItems.Add(FormatNumber(val3, 2))
                        lizt1.SubItems.Add(FormatNumber(val4, 2))
                        lizt1.SubItems.Add(FormatNumber(val5, 2))
                        lizt1.SubItems.Add(FormatNumber(val6, 2))
                        lizt1.SubItems.Add(FormatNumber(val7, 2))
                        lizt1.SubItems.Add(c3)
                        lizt1.SubItems.Add(c4)
                        rLbx_2.Items.Add(lizt1)
                        Lb_12.Text = ""
                        Lb_15.Text = ""
                        TB_2.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_21.Text = ""
                        TB_22.Text = ""
                        c3 = ""
                        c4 = ""
                    Else
                        ' With no row selected, nothing is written. indexlistv is still reset
                        ' below, so the next commit adds a new row.
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(1).Text = TB_1.Text
                            rLbx_2.SelectedItems(0).SubItems(2).Text = TB_2.Text
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val1, 2)
                            rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val2, 2)
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val3, 2)
                            rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val5, 2)
                            rLbx_2.SelectedItems(0).SubItems(8).Text = FormatNumber(val6, 2)
                            rLbx_2.SelectedItems(0).SubItems(9).Text = FormatNumber(val7, 2)
                            rLbx_2.SelectedItems(0).SubItems(10).Text = c3
                            rLbx_2.SelectedItems(0).SubItems(11).Text = c4
                            Lb_12.Text = ""
                            Lb_15.Text = ""
                            TB_2.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_7.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            TB_21.Text = ""
                            TB_22.Text = ""
                            c3 = ""
                            c4 = ""
                        End If
                    End If
                    ' indexlistv is emptied after every FACTURA commit, and calcpaque runs before
                    ' focus moves to rLbx_1.
                    indexlistv = ""
                    calcpaque()
                    rLbx_1.Focus()
                ElseIf nameform = "COBRO" Then
                    ' A new COBRO row takes its code from sub-item 1 of the row selected in
                    ' rLbx_1. It uses porc_iva where FACTURA uses val3, and omits val6.
                    If indexlistv = "" And rLbx_1.SelectedItems.Count > 0 Then
                        Dim lizt1 As New ListViewItem(rLbx_2.Items.Count + 1)
                        lizt1.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(1).Text)
                        lizt1.SubItems.Add(FormatNumber(val1, 2))
                        lizt1.SubItems.Add(FormatNumber(val2, 2))
                        lizt1.SubItems.Add(FormatNumber(porc_iva, 2))
                        lizt1.SubItems.Add(FormatNumber(val4, 2))
                        lizt1.SubItems.Add(FormatNumber(val5, 2))
                        lizt1.SubItems.Add(FormatNumber(val7, 2))
                        ' Sub-item 6 of the source row is copied only when rLbx_2 has more than 8
                        ' columns. This keeps the row's length matched to the list.
                        If rLbx_2.Columns.Count > 8 Then
                            lizt1.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(6).Text)
                        End If
                        rLbx_2.Items.Add(lizt1)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_22.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(2).Text = FormatNumber(val1, 2)
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val2, 2)
                        rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(porc_iva, 2)
                        rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val4, 2)
                        rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val5, 2)
                        rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val7, 2)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_22.Text = ""
                    ElseIf indexlistv = "" And rLbx_1.SelectedItems.Count = 0 And Not Lb_15.Text = "" Then
                        Mensaje = av_151
                        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                        Título = av_142
                        Respuesta = MsgBox(Mensaje, Estilo, Título)

                        If Respuesta = vbYes Then
                            Dim lizt1 As New ListViewItem(rLbx_2.Items.Count + 1)
                            ' The confirmed row has code 0, uses val3 rather than porc_iva, and
                            ' gets an empty last column.
                            lizt1.SubItems.Add(0)
                            lizt1.SubItems.Add(FormatNumber(val1, 2))
                            lizt1.SubItems.Add(FormatNumber(val2, 2))
                            lizt1.SubItems.Add(FormatNumber(val3, 2))
                            lizt1.SubItems.Add(FormatNumber(val4, 2))
                            lizt1.SubItems.Add(FormatNumber(val5, 2))
                            lizt1.SubItems.Add(FormatNumber(val7, 2))
                            lizt1.SubItems.Add("")
                            rLbx_2.Items.Add(lizt1)
                            Lb_12.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_7.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            TB_22.Text = ""

                        End If
                    End If
                    ' Like FACTURA, every COBRO commit resets indexlistv, recalculates and moves
                    ' focus to rLbx_1. This happens even when no row was written.
                    indexlistv = ""
                    calcpaque()
                    rLbx_1.Focus()
                End If

            Else
                MessageBox.Show(av_111)
                TB_22.Text = ""
            End If
        End If
    End Sub


    ''' <summary>
    ''' The discount is stored in val10_dcto and shown with two decimals. calcpaque then
    ''' recalculates. Non-numeric text shows av_111 and empties the box without recalculating.
    ''' </summary>
    Private Sub TB_42_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_42.Leave
        If Not TB_42.Text = "" Then
            If IsNumeric(TB_42.Text) Then
                val10_dcto = TB_42.Text
                TB_42.Text = FormatNumber(val10_dcto, 2)

                calcpaque()
            Else
                MessageBox.Show(av_111)
                TB_42.Text = ""
            End If
        End If
    End Sub

End Class
