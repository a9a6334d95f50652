' Prepares the PEDIDO form for invoice or order mode and handles the double-click and Enter
' shortcuts on its fields. combFra and combPedido lay out controls, show buttons by permission,
' fill CB_39 with document types, set the tax rate in porc_iva and TB_7, and fill CB_30 with
' tables in MESA mode. combFra reads from a local server or the main connection depending on
' hab_server_local. The methods share the form-level Sql, recSet and datConnection objects, so
' each reader is closed before the next command runs on them. call_ne loads one document header
' and, after a Yes answer, its lines into rrLbx_5.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub combFra()
        ' The form caption is kept in titulo so it can be put back after temporary captions, as
        ' call_ne does.
        titulo = Me.Text

        ' Lb_46 is placed right after Lb_12 before TB_52 reads its Left and Width, so these labels
        ' and the box form one row; moving TB_52 first would put it at Lb_46's old position.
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

        ' rLb_52 is positioned from rLb_46, so rLb_46 must be placed first.
        rLb_52.Left = rLb_46.Left + rLb_46.Width
        rLb_52.Height = rLb_46.Height
        rLb_52.Top = rLb_46.Top
        rLb_52.Visible = True

        TB_52.Left = Lb_46.Left + Lb_46.Width
        TB_52.Height = Lb_46.Height
        TB_52.Top = Lb_46.Top
        TB_52.Visible = True

        CB_39.Width = 180

        ' A permission is held when its code appears anywhere in permisos, compared without regard
        ' to case; each button is both shown and hidden here, so switching modes leaves no stale
        ' state.
        If InStr(1, permisos, "10S", vbTextCompare) > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "12S", vbTextCompare) > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "13S", vbTextCompare) > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        ' TB_9 is only ever enabled here, never disabled, and only when it starts disabled and the
        ' 12Z code is present.
        If TB_9.Enabled = False Then
            If InStr(1, permisos, "12Z", vbTextCompare) > 0 Then
                TB_9.Enabled = True
            End If
        End If
        ' Under Option Compare Text this check ignores case, so "bank" or "Banco" also load the
        ' bank list.
        If rLb_30.Text = "BANCO" Or rLb_30.Text = "BANK" Then
            Dim v12 As String = ""
            If hab_server_local = "S" Then
                v12 = cargar_bancos_local(codempresa, usuario)
            Else
                v12 = cargar_bancos(codempresa, usuario)
            End If
            ' The bank loaders return an empty string on success; any other text is an error
            ' message shown to the user.
            If v12 <> "" Then
                MessageBox.Show(v12, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        ElseIf rLb_30.Text = "MESA" Then
            conexionppal()
            ' Each table name is the DOCUMENT value from position 6, 14 characters long, with
            ' trailing spaces trimmed.
            Sql.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from cr_table24 WHERE COMPANY = @camp1"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Me.CB_30.Items.Clear()
                While recSet.Read
                    CB_30.Items.Add(recSet(0))
                End While
            End If
            recSet.Close()
            datConnection.Close()
        End If

        ' When the second character of ParametrosAndroid is "1" the tax box is hidden, which
        ' forces the rate to 0.00 in the check below.
        If Mid(ParametrosAndroid, 2, 1) = "1" Then
            TB_7.Visible = False
        End If
        ' The rate is kept only for FACTURA or PEDIDO with a positive porc_iva and a visible TB_7;
        ' otherwise TB_7 shows 0.00.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And porc_iva > 0 And TB_7.Visible = True Then
            val3 = porc_iva
            TB_7.Text = FormatNumber(val3, 2)
        Else
            val3 = 0
            TB_7.Text = FormatNumber(val3, 2)
        End If
        Me.TB_1.Focus()
        Me.CB_39.Items.Clear()
        ' cargados is cleared while CB_39 is being refilled and set again once loading has
        ' finished.
        cargados = False
        If hab_server_local = "S" Then
            ' The local path connects to the master catalog using the server path and credentials
            ' held in the form's globals.
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
            datConnection3.Open()
            Try
            Sql3.CommandText = "Select T_C, IVA from Consecutivos where COMPANY = @camp1"
            Sql3.Parameters.Clear()
            Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            Sql3.Parameters.Clear()
            If recSet3.HasRows Then
                Me.CB_39.Items.Clear()
                ' Each row adds a type and overwrites the selection and the rate, so the last row
                ' read ends up selected in CB_39 with its IVA in TB_7.
                While recSet3.Read
                    CB_39.Items.Add(recSet3(0))
                    CB_39.Text = recSet3(0)
                    TB_7.Text = FormatNumber(recSet3(1), 2)
                End While
            End If
            ' porc_iva takes its value back from the formatted text, so it holds either the last
            ' row's rate or the value written to TB_7 earlier.
            porc_iva = TB_7.Text
            Finally
                If recSet3 IsNot Nothing AndAlso Not recSet3.IsClosed Then
                    recSet3.Close()
                End If
                datConnection3.Close()
            End Try
            cargados = True
            ' The per-type settings are read only while hab_Pos_m_fe is still unset and a type is
            ' selected; the read fills hab_Pos_m_fe, falling back to 'N' when the column is NULL.
            If hab_Pos_m_fe = Nothing AndAlso CB_39.Text <> "" Then
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()
                ' Rows come ordered by sel, and each one overwrites the previous, so the values
                ' from the row with the highest sel are kept; the fourth column is the constant
                ' '1' for tipo_ambiente.
                Sql3.CommandText = "Select IVA, copias, IsNull(HAB_CysaRio, 'N'), '1' from Consecutivos where COMPANY = @camp1 AND T_C = @camp2 ORDER BY sel ASC"
                Sql3.Parameters.Clear()
                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()
                If recSet3.HasRows Then
                    While recSet3.Read
                        porc_iva = recSet3(0)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                        copias = recSet3(1)
                        hab_Pos_m_fe = recSet3(2)
                        tipo_ambiente = recSet3(3)
                    End While
                End If
                recSet3.Close()
                datConnection3.Close()
                porc_iva = TB_7.Text
                ' calcpaque is called only after porc_iva has been written back from TB_7.
                Call calcpaque()
            End If
        Else
            conexionppal()
            Sql.CommandText = "Exec [12CON34RES2018].[dbo].[spProcedimiento220] @camp1, @camp2"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = usuario
            Sql.Connection = datConnection
            ' The procedure gets up to 900 seconds before the command times out.
            Sql.CommandTimeout = 900
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Me.CB_39.Items.Clear()
                While recSet.Read
                    ' Types marked "E" or "D" in column 15 are left out of CB_39 and, while no type
                    ' has been added yet, set porc_iva to 0 without touching TB_7.
                    If recSet(15) = "E" Or recSet(15) = "D" Then
                        If CB_39.Items.Count = 0 Then porc_iva = 0
                    Else
                        CB_39.Items.Add(recSet(0))
                        CB_39.Text = recSet(0)
                        ' Column 6 of the procedure's result holds the rate for each accepted
                        ' type, and the last accepted row's rate stays.
                        porc_iva = recSet(6)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                    End If
                End While
            End If
            recSet.Close()
            datConnection.Close()
            cargados = True
            ' The period code is the year, an underscore and the month without zero padding, so
            ' March gives a suffix of _3 and October _10.
            Dim v As String = Year(System.DateTime.Today).ToString & "_" & (Month(System.DateTime.Today).ToString)
            Me.TB_2.Text = v
            If hab_Pos_m_fe = Nothing AndAlso CB_39.Text <> "" Then
                conexionppal()
                ' Unlike the local path, tipo_ambiente here comes from T_AMB, with '0' used when
                ' it is NULL.
                Sql.CommandText = "select [IVA],[#COPIAS], IsNull(HAB_CysaRio, 'N'), IsNull(T_AMB, '0') FROM [cr_table30] WHERE COMPANY =  @camp1 and TIP_CONS = @camp2 ORDER BY SEL ASC"
                Sql.Parameters.Clear()
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    While recSet.Read
                        porc_iva = recSet(0)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                        copias = recSet(1)
                        hab_Pos_m_fe = recSet(2)
                        tipo_ambiente = recSet(3)
                    End While
                End If
                recSet.Close()
                datConnection.Close()
                porc_iva = TB_7.Text
                Call calcpaque()
            End If
        End If
    End Sub

    ''' <summary>
    ''' combPedido fills CB_39 and TB_7 from the same procedure as combFra's remote path, reading
    ''' the rate from column 6 of each row, but skips no rows, so the last row's type and rate
    ''' remain.
    ''' </summary>
    Private Sub combPedido()
        If InStr(1, permisos, "20S", vbTextCompare) > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "22S", vbTextCompare) > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "23S", vbTextCompare) > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        Me.CB_39.Items.Clear()
        cargados = False
        conexionppal()
        Sql.CommandText = "exec spProcedimiento220 @camp1, @camp2"
        Sql.Parameters.Clear()
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = usuario
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            Me.CB_39.Items.Clear()
            While recSet.Read
                CB_39.Items.Add(recSet(0))
                CB_39.Text = recSet(0)
                TB_7.Text = FormatNumber(recSet(6), 2)
                porc_iva = TB_7.Text
            End While
        End If
        ' With no rows, or outside PEDIDO mode, or with TB_7 hidden, the rate shown is 0.00.
        If nameform = "PEDIDO" And porc_iva > 0 And TB_7.Visible = True Then
            val3 = porc_iva
            TB_7.Text = FormatNumber(val3, 2)
        Else
            val3 = 0
            TB_7.Text = FormatNumber(val3, 2)
        End If
        If rLb_30.Text = "MESA" Then
            ' The type reader is closed before the same command and connection are reused for the
            ' table list.
            recSet.Close()
            ' Unlike combFra, which takes part of DOCUMENT, this path fills CB_30 from the ORDEN
            ' column.
            Sql.CommandText = "Select ORDEN from cr_table24 WHERE COMPANY = @camp1"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Me.CB_30.Items.Clear()
                While recSet.Read
                    CB_30.Items.Add(recSet(0))
                End While
            End If
        End If
        Me.TB_1.Focus()
        ' This closes whichever reader is still open, the type list or the table list, and then
        ' the connection.
        recSet.Close()
        datConnection.Close()
        cargados = True
        Dim v As String = Year(System.DateTime.Today).ToString & "_" & (Month(System.DateTime.Today).ToString)
        Me.TB_2.Text = v
    End Sub

    Private Sub TB_1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_1.DoubleClick
        If nameform = "FACTURA" Then
            ' A double-click fills the number box with aviso1, but only in invoice mode.
            TB_1.Text = aviso1
        End If
    End Sub

    Private Sub TB_2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_2.DoubleClick
        If nameform = "FACTURA" Or nameform = "ASIGNNOV" Then
            ' The box is reset to the current period, built the same way as in combFra.
            Dim v As String = Year(System.DateTime.Today).ToString & "_" & (Month(System.DateTime.Today).ToString)
            Me.TB_2.Text = v
        End If
    End Sub

    Private Sub Lb_12_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_12.DoubleClick
        If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Then
            Call mostrarCliente()
        End If
    End Sub

    Private Sub mostrarCliente()
        ' If CLIENTE is in another mode, it is closed and reopened in USUARIOS mode before the
        ' client code from Lb_12 is loaded; if it is already in that mode, it is just refilled and
        ' focused.
        If CLIENTE.nameform <> "USUARIOS" Then
            CLIENTE.Close()
            CLIENTE.Text = SubMenu_1.CBTf1.Text & "  " & empresa
            CLIENTE.nameform = "USUARIOS"
            CLIENTE.Show()
            CLIENTE.TB_1.Text = Me.Lb_12.Text
            CLIENTE.call_user()
        Else
            CLIENTE.TB_1.Text = Me.Lb_12.Text
            CLIENTE.call_user()
            CLIENTE.Focus()
        End If
    End Sub

    Private Sub TB_1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_1.KeyDown
        ' Enter runs the loader for the current mode; modes not listed here ignore the key.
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

    Private Sub TB_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_2.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The second loader runs only in invoice mode and only when both the number and the
            ' period are filled in.
            If nameform = "FACTURA" And TB_1.Text <> "" And TB_2.Text <> "" Then
                Call call_afact2()
            End If
        End If
    End Sub

    Private Sub call_ne()
        ' Any runtime error jumps to e_, which closes whatever is still open, restores the cursor
        ' and caption, and shows the error text.
        On Error GoTo e_
        rrLbx_5.Items.Clear()
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        ' The provider row is matched by joining on COMPANY concatenated with PROVEEDOR; only the
        ' first matching header row is read.
        Sql.CommandText = "SELECT A.FORMA_PAGO, A.BANK, A.PROVEEDOR, B.[NAME] FROM CR_TABLE16 A, CR_TABLE12 B WHERE A.COMPANY = B.COMPANY AND A.COMPANY + A.PROVEEDOR = B.DOCUMENT AND A.COMPANY = @camp1 AND A.DOC_COMP = @camp2 AND A.TIP_CONS = @camp3"
        Sql.Parameters.Clear()
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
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
        ' The question defaults to the second button, No, so pressing Enter skips loading the
        ' lines.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = av_262
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            conexionppal()
            ' IsNull maps a NULL TIP_CONS to an empty string, so headers with no type match when
            ' CB_39 is empty; the account column is read from position 6 for 26 characters.
            Sql.CommandText = "Select SUBSTRING(C16.[CUENTA],6,26), C16.[VR_1], C16.[OBSERV], A11.DESCR, C16.CANTIDAD, C16.VR_UND, C16.PORCENT, C16.FECHA_HORA_INI, C16.FECHA_HORA_FIN from [cr_table16] A16, [cr_table16det3] C16, [cr_table11] A11 WHERE A11.DOCUMENT = C16.CUENTA AND A16.DOCUMENT = C16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY =  @camp3 AND A11.COMPANY = 'NOMIN' AND IsNull(A16.TIP_CONS, '') = @camp2"
            Sql.Parameters.Clear()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_1.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                While recSet.Read
                    ' Rows are numbered from 1 by the current count, so the numbers follow the
                    ' rows already in the list.
                    Dim oListVItem As New System.Windows.Forms.ListViewItem(rrLbx_5.Items.Count + 1)
                    oListVItem.SubItems.Add(recSet(0))
                    oListVItem.SubItems.Add(recSet(3))
                    oListVItem.SubItems.Add(recSet(2))
                    val1 = recSet(6)
                    oListVItem.SubItems.Add(FormatNumber(val1, 2))
                    val2 = recSet(4)
                    oListVItem.SubItems.Add(FormatNumber(val2, 2))
                    val3 = recSet(5)
                    oListVItem.SubItems.Add(FormatNumber(val3, 2))
                    ' The total column is unit value times quantity; a quantity of 2 at 1500 shows
                    ' 3,000.00 under the usual grouping.
                    oListVItem.SubItems.Add(FormatNumber(val3 * val2, 2))
                    fecha_ini_nom = recSet(7)
                    oListVItem.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                    fecha_fin_nom = recSet(8)
                    oListVItem.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))
                    rrLbx_5.Items.Add(oListVItem)
                End While
            End If
            Call calcpaque()
            recSet.Close()
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
e_:
        ' Both the reader and the connection are checked first, because an error can happen before
        ' either is opened or after either is closed.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("Error " & Err.Description)
    End Sub

End Class
