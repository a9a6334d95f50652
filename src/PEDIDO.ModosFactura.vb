' Sets up the PEDIDO form for its invoice and order modes and handles the events that start
' document lookups. combFra and combPedido lay out labels, show buttons by permission codes found
' in permisos, and fill CB_39 with voucher types and TB_7 with a tax rate. combFra reads these
' either from a local server through datConnection3 or from the main connection, then reloads
' rate, copies and flags for the chosen type. The key and double-click handlers branch on
' nameform, and call_ne loads a document header and, if the user confirms, its detail lines. All
' queries share the Sql, recSet and datConnection fields, and porc_iva, val3, cargados and titulo
' are shared with other form code.
Option Compare Text

Imports System.Windows.Forms
Imports System.Net.Http
Imports System.Text.Json
Imports System.Data.SqlClient

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Prepares invoice mode. Its steps run in order: layout, permission buttons, bank or table
    ''' lists, default rate, then voucher types and their settings. Setting cargados to True only
    ''' after CB_39 is filled depends on that order.
    ''' </summary>
    Private Sub combFra()
        titulo = Me.Text

        ' Chains the controls left to right: Lb_46 goes just right of Lb_12 and TB_52 right of
        ' Lb_46, while rLb_46 follows rLb_12 and rLb_52 follows rLb_46. Each takes its top, and
        ' usually its height, from its left neighbour.
        Lb_46.Left = Lb_12.Left + Lb_12.Width
        Lb_46.Height = Lb_12.Height
        Lb_46.Top = Lb_12.Top
        Lb_46.Visible = True

        rLb_46.Left = rLb_12.Left + rLb_12.Width
        rLb_46.Top = rLb_12.Top
        rLb_46.Visible = True


        rLb_46.Text = av_238
        rLb_12.Text = av_239
        rLb_52.Text = av_287

        rLb_52.Left = rLb_46.Left + rLb_46.Width
        rLb_52.Height = rLb_46.Height
        rLb_52.Top = rLb_46.Top
        rLb_52.Visible = True

        TB_52.Left = Lb_46.Left + Lb_46.Width
        TB_52.Height = Lb_46.Height
        TB_52.Top = Lb_46.Top
        TB_52.Visible = True

        CB_39.Width = 180

        ' Each button shows only if its code occurs anywhere in permisos. InStr is 1-based and
        ' returns 0 when there is no match, and CompareMethod.Text ignores case.
        If InStr(1, permisos, "10S", CompareMethod.Text) > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If

        If InStr(1, permisos, "12S", CompareMethod.Text) > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If

        If InStr(1, permisos, "13S", CompareMethod.Text) > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If

        ' A permission can only turn TB_9 on here. If it is already enabled, nothing changes.
        If TB_9.Enabled = False Then
            If InStr(1, permisos, "12Z", CompareMethod.Text) > 0 Then
                TB_9.Enabled = True
            End If
        End If


        Dim val As String = ""

        ' Under Option Compare Text this match ignores case, so "bank" also picks the bank list.
        ' Either loader returns an error message, or an empty string on success.
        If rLb_30.Text = "BANCO" Or rLb_30.Text = "BANK" Then
            If hab_server_local = "S" Then
                val = cargar_bancos_local(codempresa, usuario)
            Else
                val = cargar_bancos(codempresa, usuario)
            End If


            If val <> "" Then
                MessageBox.Show(val, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        ElseIf rLb_30.Text = "MESA" Then
            conexionppal()
            ' SUBSTRING(DOCUMENT,6,14) skips the first five characters and keeps up to 14 more,
            ' trimmed on the right. The combo is cleared and refilled only if rows come back, so
            ' an empty result leaves its old items in place.
            Sql.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from cr_table24 WHERE COMPANY = @emp"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                CB_30.Items.Clear()
                Do While recSet.Read
                    CB_30.Items.Add(recSet.Item(0))
                Loop
            End If
            recSet.Close()
            datConnection.Close()
        End If


        ' Mid is 1-based, so this tests the second character. Hiding TB_7 also sends the next test
        ' to its Else branch, which forces val3 and the shown rate to 0.
        If Mid(ParametrosAndroid, 2, 1) = "1" Then
            TB_7.Visible = False
        End If

        If (nameform = "FACTURA" Or nameform = "PEDIDO") And porc_iva > 0 And TB_7.Visible Then
            val3 = porc_iva
            TB_7.Text = FormatNumber(val3, 2)
        Else
            val3 = 0
            TB_7.Text = FormatNumber(val3, 2)

        End If


        TB_1.Focus()

        CB_39.Items.Clear()
        ' cargados stays False while CB_39 is refilled below. Both branches set it back to True.
        cargados = False


        ' Local mode opens datConnection3 on the master catalog with the local credentials. Each
        ' row overwrites CB_39.Text and TB_7, so the last voucher type returned stays selected.
        If hab_server_local = "S" Then
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local

            datConnection3.Open()
            Try
            Sql3.CommandText = "Select T_C, IVA from Consecutivos where COMPANY = @emp"
            Sql3.Parameters.Clear()
            Sql3.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader()
            Sql3.Parameters.Clear()
            If recSet3.HasRows Then
                CB_39.Items.Clear()
                Do While recSet3.Read
                    CB_39.Items.Add(recSet3.Item(0))
                    CB_39.Text = recSet3.Item(0)
                    TB_7.Text = FormatNumber(recSet3.Item(1), 2)
                Loop
            End If
            ' Copies the formatted text back into porc_iva. For a rate of 19, porc_iva gets the
            ' text "19.00".
            porc_iva = TB_7.Text
            Finally
                If recSet3 IsNot Nothing AndAlso Not recSet3.IsClosed Then
                    recSet3.Close()
                End If
                datConnection3.Close()
            End Try
            cargados = True

            ' Comparing a string to Nothing with = is also true for an empty string. So this runs
            ' whenever no flag has been loaded yet and a voucher type is selected.
            If hab_Pos_m_fe = Nothing AndAlso CB_39.Text <> "" Then
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local

                datConnection3.Open()
                ' With ORDER BY sel ASC, each row overwrites the settings, so the row with the
                ' highest sel wins. In local mode tipo_ambiente is always the literal '1'.
                Sql3.CommandText = "Select IVA, copias, IsNull(HAB_CysaRio, 'N'), '1' from Consecutivos where COMPANY = @emp AND T_C = @tc ORDER BY sel ASC"
                Sql3.Parameters.Clear()
                Sql3.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
                Sql3.Parameters.Add("@tc", SqlDbType.VarChar).Value = CB_39.Text
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                Sql3.Parameters.Clear()
                If recSet3.HasRows Then
                    Do While recSet3.Read
                        porc_iva = recSet3.Item(0)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                        copias = recSet3.Item(1)
                        hab_Pos_m_fe = recSet3.Item(2)
                        tipo_ambiente = recSet3.Item(3)
                    Loop
                End If
                recSet3.Close()
                datConnection3.Close()
                porc_iva = TB_7.Text
                calcpaque()

            End If
        Else
            conexionppal()
            ' The call is given up to 900 seconds. Column 0 is the voucher type and column 6 its
            ' rate.
            Sql.CommandText = "Exec [12CON34RES2018].[dbo].[spProcedimiento220] @emp, @usr"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
            Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = If(usuario, "")
            Sql.Connection = datConnection
            Sql.CommandTimeout = 900
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                CB_39.Items.Clear()
                Do While recSet.Read
                    ' Rows whose column 15 is "E" or "D" are never offered in CB_39. Until a voucher
                    ' type has been offered they reset porc_iva to 0. TB_7 keeps the last rate shown.
                    If recSet.Item(15) = "E" Or recSet.Item(15) = "D" Then
                        If CB_39.Items.Count = 0 Then porc_iva = 0
                    Else
                        CB_39.Items.Add(recSet.Item(0))
                        CB_39.Text = recSet.Item(0)
                        porc_iva = recSet.Item(6)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                    End If
                Loop
            End If
            recSet.Close()
            datConnection.Close()
            cargados = True
            ' The year and month are joined without zero padding, so month 3 gives a suffix of
            ' "_3", not "_03".
            Dim anomes As String = Year(Date.Today).ToString & "_" & Month(Date.Today).ToString
            TB_2.Text = anomes

            If hab_Pos_m_fe = Nothing AndAlso CB_39.Text <> "" Then
                conexionppal()
                Sql.CommandText = "select [IVA],[#COPIAS], IsNull(HAB_CysaRio, 'N'), IsNull(T_AMB, '0') FROM [cr_table30] WHERE COMPANY = @emp and TIP_CONS = @tc ORDER BY SEL ASC"
                Sql.Parameters.Clear()
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
                Sql.Parameters.Add("@tc", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    Do While recSet.Read
                        porc_iva = recSet.Item(0)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                        copias = recSet.Item(1)
                        hab_Pos_m_fe = recSet.Item(2)
                        tipo_ambiente = recSet.Item(3)
                    Loop
                End If
                recSet.Close()
                datConnection.Close()
                porc_iva = TB_7.Text
                calcpaque()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Order-mode version of the setup. It uses a different set of permission codes, and always
    ''' reads voucher types through spProcedimiento220 on the main connection.
    ''' </summary>
    Private Sub combPedido()

        If InStr(1, permisos, "20S", CompareMethod.Text) > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If

        If InStr(1, permisos, "22S", CompareMethod.Text) > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If

        If InStr(1, permisos, "23S", CompareMethod.Text) > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If

        CB_39.Items.Clear()
        cargados = False

        conexionppal()
        Sql.CommandText = "exec spProcedimiento220 @emp, @usr"
        Sql.Parameters.Clear()
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
        Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = If(usuario, "")
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            CB_39.Items.Clear()
            Do While recSet.Read
                CB_39.Items.Add(recSet.Item(0))
                CB_39.Text = recSet.Item(0)
                ' Each row overwrites the rate, so porc_iva ends with the rate of the last voucher
                ' type, which is also the one selected.
                TB_7.Text = FormatNumber(recSet.Item(6), 2)
                porc_iva = TB_7.Text
            Loop
        End If


        ' A rate of zero or less, a hidden TB_7 or another form mode all reset val3 and the shown
        ' rate to 0.
        If nameform = "PEDIDO" And porc_iva > 0 And TB_7.Visible Then
            val3 = porc_iva
            TB_7.Text = FormatNumber(val3, 2)
        Else
            val3 = 0
            TB_7.Text = FormatNumber(val3, 2)
        End If

        If rLb_30.Text = "MESA" Then
            ' The open reader is closed first because the connection cannot start a second query
            ' while a reader is still open on it.
            recSet.Close()

            Sql.CommandText = "Select ORDEN from cr_table24 WHERE COMPANY = @emp"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                CB_30.Items.Clear()
                Do While recSet.Read
                    CB_30.Items.Add(recSet.Item(0))
                Loop
            End If
        End If
        TB_1.Focus()
        ' Closes whichever reader is still open, from the voucher query or the table query.
        recSet.Close()
        datConnection.Close()

        cargados = True
        Dim anomes As String = Year(Date.Today).ToString & "_" & Month(Date.Today).ToString
        TB_2.Text = anomes

    End Sub
    ''' <summary>
    ''' In invoice mode, a double-click fills TB_1 with aviso1.
    ''' </summary>
    Private Sub TB_1_DoubleClick(sender As Object, e As EventArgs) Handles TB_1.DoubleClick
        If nameform = "FACTURA" Then
            TB_1.Text = aviso1
        End If

    End Sub
    Private Sub TB_2_DoubleClick(sender As Object, e As EventArgs) Handles TB_2.DoubleClick
        ' Resets TB_2 to the current year_month period in the FACTURA and ASIGNNOV modes.
        If nameform = "FACTURA" Or nameform = "ASIGNNOV" Then
            Dim anomes As String = Year(Date.Today).ToString & "_" & Month(Date.Today).ToString
            TB_2.Text = anomes
        End If
    End Sub

    Private Sub Lb_12_DoubleClick(sender As Object, e As EventArgs) Handles Lb_12.DoubleClick
        If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Then
            mostrarCliente()
        End If
    End Sub

    ''' <summary>
    ''' If CLIENTE is not already in USUARIOS mode, it is closed and reopened in that mode before
    ''' loading the code in Lb_12. Otherwise the existing window is reused and focused.
    ''' </summary>
    Private Sub mostrarCliente()
        If CLIENTE.nameform <> "USUARIOS" Then
            CLIENTE.Close()
            CLIENTE.Text = SubMenu_1.CBTf1.Text & "  " & empresa
            CLIENTE.nameform = "USUARIOS"

            CLIENTE.Show()
            CLIENTE.TB_1.Text = Lb_12.Text
            CLIENTE.call_user()
        Else
            CLIENTE.TB_1.Text = Lb_12.Text
            CLIENTE.call_user()
            CLIENTE.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter in TB_1 runs the lookup that matches nameform. Modes with no branch, such as PEDIDO,
    ''' do nothing.
    ''' </summary>
    Private Sub TB_1_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_1.KeyDown
        If e.KeyCode = Keys.Enter Then
            If nameform = "FACTURA" Then
                call_afact()
            ElseIf nameform = "COBRO" Then
                call_cartera()
            ElseIf nameform = "NC" Or nameform = "NDE" Then
                call_nc()
            ElseIf nameform = "AJUSTE_ANE" Then
                call_ne()
            ElseIf nameform = "ND" Then
                call_nd()
            End If
        End If
    End Sub

    Private Sub TB_2_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_2.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The second invoice lookup needs both TB_1 and TB_2 to be non-empty.
            If nameform = "FACTURA" And TB_1.Text <> "" And TB_2.Text <> "" Then
                call_afact2()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the header for document TB_1 of voucher type CB_39 into the client fields, then asks
    ''' whether to load its detail lines into rrLbx_5. Any runtime error jumps to err_.
    ''' </summary>
    Private Sub call_ne()

        On Error GoTo err_

        rrLbx_5.Items.Clear()
        titulo = Me.Text
        Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"

        conexionppal()
        ' The join matches B.DOCUMENT to COMPANY and PROVEEDOR concatenated. Only the first
        ' matching row is read, and when nothing matches the client fields keep their old values.
        Sql.CommandText = "SELECT A.FORMA_PAGO, A.BANK, A.PROVEEDOR, B.[NAME] FROM CR_TABLE16 A, CR_TABLE12 B WHERE A.COMPANY = B.COMPANY AND A.COMPANY + A.PROVEEDOR = B.DOCUMENT AND A.COMPANY = @emp AND A.DOC_COMP = @doc AND A.TIP_CONS = @tc"
        Sql.Parameters.Clear()
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
        Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = TB_1.Text
        Sql.Parameters.Add("@tc", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()

            NumForma_pago = recSet.Item(0)
            NumBanco = recSet.Item(1)
            CodCliente = recSet.Item(2)

            TB_14.Text = recSet.Item(3)
            Lb_12.Text = CodCliente
            code_client = CodCliente
        End If
        recSet.Close()
        datConnection.Close()

        Me.Text = ".......CHARGING ITEMS TO THE RETURN......"
        Mensaje = av_263
        ' The Yes/No question defaults to No, so pressing Enter skips loading the lines. The
        ' header values above stay set either way.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = av_262

        Respuesta = MsgBox(Mensaje, Estilo, Título)


        If Respuesta = vbYes Then


            conexionppal()
            ' The account code is returned without its first five characters, and the description
            ' comes from cr_table11 rows of company 'NOMIN' only.
            Sql.CommandText = "Select SUBSTRING(C16.[CUENTA],6,26), C16.[VR_1], C16.[OBSERV], A11.DESCR, C16.CANTIDAD, C16.VR_UND, C16.PORCENT, C16.FECHA_HORA_INI, C16.FECHA_HORA_FIN from [cr_table16] A16, [cr_table16det3] C16, [cr_table11] A11 WHERE A11.DOCUMENT = C16.CUENTA AND A16.DOCUMENT = C16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY = @emp AND A11.COMPANY = 'NOMIN' AND IsNull(A16.TIP_CONS, '') = @camp2"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read

                    ' Column order: row number, account, description, observation, percent,
                    ' quantity, unit value, total, start and end. Row numbers continue from the
                    ' current item count, starting at 1 after the clear.
                    Dim item As New ListViewItem(CStr(rrLbx_5.Items.Count + 1))

                    item.SubItems.Add(recSet.Item(0))
                    item.SubItems.Add(recSet.Item(3))
                    item.SubItems.Add(recSet.Item(2))


                    val1 = recSet.Item(6)
                    item.SubItems.Add(FormatNumber(val1, 2))

                    val2 = recSet.Item(4)
                    item.SubItems.Add(FormatNumber(val2, 2))

                    ' val3 now holds the unit value, so the rate combFra stored there is lost
                    ' after this method.
                    val3 = recSet.Item(5)
                    item.SubItems.Add(FormatNumber(val3, 2))

                    ' The total is unit value times quantity. For example, a quantity of 2 at 1500
                    ' shows 3,000.00.
                    item.SubItems.Add(FormatNumber(val3 * val2, 2))

                    fecha_ini_nom = recSet.Item(7)
                    item.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))

                    fecha_fin_nom = recSet.Item(8)
                    item.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))

                    rrLbx_5.Items.Add(item)

                Loop
            End If

            calcpaque()
            recSet.Close()


            datConnection.Close()
        End If

        Cursor = Cursors.Default
        Me.Text = titulo

        Exit Sub
' The error path closes whatever is still open, then restores the cursor and the title saved at
' the start before showing the error text.
err_:
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("Error " & Err.Description)
    End Sub

End Class
