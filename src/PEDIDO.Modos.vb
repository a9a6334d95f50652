' Clears and sets up one shared entry form for many document kinds, chosen by the string in
' nameform (FACTURA, PEDIDO, COMPRA, GASTO, TRASLADO, NDE and others). limpiar blanks the controls
' and resets the module-level totals, rates and flags. Each comb* routine then prepares one mode:
' it shows buttons from permission codes, loads banks through cargar_bancos, fills combo lists, or
' reads the next consecutive number. The database steps use the shared datConnection, Sql and
' recSet objects: conexionppal opens the connection, and each routine closes it when done. Option
' Compare Text makes these string comparisons and InStr searches case-insensitive, so "pedido"
' matches "PEDIDO".
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private y As Integer

    ''' <summary>
    ''' Returns the form to an empty state for a new document without reloading it. The consec value
    ''' prepared by an earlier comb* routine is shown again in Lb_11.
    ''' </summary>
    Sub limpiar()
        modificando = ""
        ' Only direct children of the form are visited. Controls whose names begin with "r" or "R"
        ' (the case-insensitive compare covers both) and CB_39 keep their text, so captions and
        ' the selected consecutive type survive.
        For Each ctl In Me.Controls
            If Mid(ctl.Name, 1, 1) <> "r" And (ctl.Name <> "CB_39") Then
                ctl.Text = ""
                ' Clearing Text alone does not drop the selection, so CB_30 is also set to no
                ' selected item.
                If ctl.Name = "CB_30" Then
                    CB_30.SelectedIndex = -1
                End If
            End If
        Next
        numero1 = 0
        val1 = 0
        ' The loop above blanked CB_45, so its default quantity of 1 is put back.
        CB_45.Text = "1"
        contadorItems = 0

        ' Only FACTURA and PEDIDO keep the default IVA rate. For example, porc_iva 19 on PEDIDO
        ' gives val3 = 19 and TB_7 shows 19 with two decimals, while any other form gets 0.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And (porc_iva > 0) Then
            val3 = porc_iva
            TB_7.Text = FormatNumber(val3, 2)
        Else
            val3 = 0
            TB_7.Text = FormatNumber(val3, 2)
        End If

        ' The tip rate follows the same rule. In the other case TB_6 is not rewritten, so it stays
        ' blank from the loop.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And (porc_propina > 0) Then
            val2 = porc_propina
            TB_6.Text = FormatNumber(val2, 2)
        Else
            val2 = 0
        End If

        val4 = 0
        val5 = 0
        val6 = 0
        val7 = 0
        tipo_cliente = ""

        TB_37.Text = "N"
        dcto_ccial = 0
        val10_dcto = 0
        vr_recibido = 0
        Lb_3.Text = Date.Today

        ' Payment-type forms default the payment date to today, and the text box shows it as
        ' yyyy-MM-dd.
        If nameform = "TRASLADO" Or nameform = "COBRO" Or nameform = "PAGO" _
            Or nameform = "COMPRA" Or nameform = "NUEVO_GASTO" _
            Or nameform = "GASTO" Or nameform = "TRASLADO_C_B" Then
            fecha_pago = Date.Today
            TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")
        End If


        ' The list is rebuilt with two zero-width columns, Item and Consecutivo. They stay hidden
        ' but still carry data for each row.
        If nameform = "CRUCE_CL" Then
            rLbx_1.Items.Clear()
            rLbx_1.Columns.Clear()
            rLbx_1.Columns.Add("Item", 0, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("No anticipo", 176, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("Valor anticipo", 176, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("Valor cruzado ", 176, HorizontalAlignment.Right)
            rLbx_1.Columns.Add("Pendiente", 176, HorizontalAlignment.Right)
            rLbx_1.Columns.Add("Fecha", 176, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("Consecutivo", 0, HorizontalAlignment.Left)
            rLb_5.Enabled = False
            TB_5.Enabled = False
            formulario_B = ""
        End If

        ' Same layout as CRUCE_CL, so both cross modes present anticipos identically.
        If nameform = "CRUCE_PV" Then
            rLbx_1.Items.Clear()
            rLbx_1.Columns.Clear()

            rLbx_1.Columns.Add("Item", 0, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("No anticipo", 176, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("Valor anticipo", 176, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("Valor cruzado ", 176, HorizontalAlignment.Right)
            rLbx_1.Columns.Add("Pendiente", 176, HorizontalAlignment.Right)
            rLbx_1.Columns.Add("Fecha", 176, HorizontalAlignment.Left)
            rLbx_1.Columns.Add("Consecutivo", 0, HorizontalAlignment.Left)
            rLb_5.Enabled = False
            TB_5.Enabled = False
            formulario_B = ""
        End If

        If TB_14.Enabled = False Then
            TB_14.Enabled = True
        End If

        ' CB_39 was skipped by the clearing loop, so only this mode drops its selection.
        If nameform = "TRASLADO_C_B" Then
            CB_39.SelectedIndex = -1
        End If

        from_detalles = 0
        ' The loop blanked Lb_11, so the previously computed consecutive number is shown again.
        Lb_11.Text = consec
        rChB_1.Checked = False
        rChB_2.Checked = False
        rrLbx_3.Visible = False

        ' These lists start with "r" and were skipped by the loop, so their items are cleared here
        ' explicitly.
        rrLbx_3.Items.Clear()
        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        rrLbx_4.Items.Clear()
        rrLbx_5.Items.Clear()
        rrLbx_4.Visible = False

        rLb_47.Visible = False
        rLb_48.Visible = False
        rLb_49.Visible = False

        rLb_50.Visible = False
        Lb_47.Visible = False
        Lb_48.Visible = False
        CB_50.Visible = False

        TB_49.Visible = False
        rLb_53.Visible = False
        rLb_54.Visible = False

        rLb_55.Visible = False
        TB_54.Visible = False
        TB_55.Visible = False
        CB_53.Visible = False

        moneda_exp = ""
        error_al_grabar = "N"
        CB_53.Items.Clear()
        CB_30.Enabled = True
        CB_31.Enabled = True
        val_tot_anticipo = 0
        saldo_anticipo = 0
        rte_ica = 0
        trm_valor = 0
        flete_valor = 0
        TextBox52.ReadOnly = False
        vend_pedido = ""
        base_salud_pension = 0
        value_bank2 = 0
        CB_59.SelectedIndex = -1
        ' These two calls come only after every value above has been reset.
        mostrar_controles_export()
        calcpaque()

        ' CB_39 normally keeps its text through limpiar, so a NUEVO_GASTO form in mode E with a
        ' type still selected gets the av_399 caption.
        If nameform = "NUEVO_GASTO" And CB_39.Text <> "" And hpm2 = "E" Then
            Label1.Text = av_399
        End If

    End Sub

    ''' <summary>
    ''' Shows the next document number for cr_table6 rows of the current company. IsNull turns an
    ''' empty table into 0, so the first number is 1; a maximum of 41 gives 42.
    ''' </summary>
    Private Sub combAsigN()
        conexionppal()

        If datConnection.State = ConnectionState.Open Then
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table6] WHERE COMPANY = '" & Replace(codempresa, "'", "''") & "'"
            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader
            recSet.Read()
            ' recSet(0) is added to 1 and stored in consec, which limpiar later reuses for Lb_11.
            consec = recSet(0) + 1
            Lb_11.Text = consec
            recSet.Close()
            TB_14.Focus()
        Else 'si el servidor no responde o no puede entrar al Base desde el servidor
            MsgBox("la conexión se perdió")
        End If
        ' Runs whether or not the connection opened.
        datConnection.Close()
    End Sub

    Private Sub combGest()
        TB_1.Focus()
    End Sub

    ''' <summary>
    ''' Button4, Button3 and Button1 appear only when permisos contains 17S, 18S or 19S
    ''' respectively.
    ''' </summary>
    Private Sub combGasto()
        Dim error_cargar As String = ""

        'poner visible los botones que sean necesarios
        If InStr(1, permisos, "17S") > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If

        If InStr(1, permisos, "18S") > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If

        If InStr(1, permisos, "19S") > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If

        error_cargar = cargar_bancos(codempresa, usuario)

        ' A bank-loading error is reported, but setup still goes on to read the next number.
        If error_cargar <> "" Then
            MessageBox.Show(error_cargar, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        conexionppal()

        If datConnection.State = ConnectionState.Open Then
            ' Same next-number rule as combAsigN, applied to cr_table14.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table14] WHERE COMPANY = '" & Replace(codempresa, "'", "''") & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            Lb_11.Text = consec
            recSet.Close()
            TB_1.Focus()
        Else 'si el servidor no responde o no puede entrar al Base desde el servidor
            MsgBox("la conexión se perdió")
        End If
        datConnection.Close()

    End Sub

    Private Sub combTrasCajaBanco()
        Dim error_cargar As String = ""

        error_cargar = cargar_bancos(codempresa, usuario)

        If error_cargar <> "" Then
            MessageBox.Show(error_cargar, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Prepares the note form: the invoice list, consecutive types with their IVA, the reason list
    ''' and the invoice-reference controls.
    ''' </summary>
    Private Sub combNC()

        conexionppal()

        If datConnection.State = ConnectionState.Open Then
            ' Takes up to 14 characters of DOCUMENT starting at position 6, with trailing spaces
            ' trimmed. CB_30 is cleared only when rows come back, so with no rows its old items
            ' stay.
            Sql.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from cr_table15 WHERE COMPANY = '" & Replace(codempresa, "'", "''") & "'"
            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                CB_30.Items.Clear()
                While recSet.Read()
                    CB_30.Items.Add(recSet(0))
                End While
            End If
            recSet.Close()
            TB_1.Focus()

            CB_39.Items.Clear()

            ' cargados stays False while CB_39 is being filled and becomes True only after the
            ' reader is closed.
            cargados = False

            Sql.CommandText = "  select TIP_CONS,[IVA], IsNull(HAB_CysaRio, '') FROM [cr_table30] WHERE COMPANY =  '" & Replace(codempresa, "'", "''") & "' ORDER BY SEL ASC"

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                CB_39.Items.Clear()
                While recSet.Read()

                    ' Types flagged D or E are left out. Each kept row overwrites CB_39.Text and
                    ' porc_iva, so the last kept row in SEL order ends up selected.
                    If Not (recSet(2) = "D" Or recSet(2) = "E") Then
                        CB_39.Items.Add(recSet(0))
                        CB_39.Text = recSet(0)
                        porc_iva = recSet(1)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                    End If
                End While
            End If
            recSet.Close()
            ' The connection is closed here, so the follow-up query below reopens it with
            ' conexionppal.
            datConnection.Close()
            cargados = True

            ' Runs only while hab_Pos_m_fe is still empty and a type is selected. It reloads IVA,
            ' copies, the flag and the environment for that type, with 'N' and '0' as defaults for
            ' nulls. Once a non-empty flag is stored, later calls skip this block.
            If hab_Pos_m_fe = vbNullString AndAlso CB_39.Text <> "" Then
                conexionppal()

                Sql.CommandText = "select [IVA],[#COPIAS], IsNull(HAB_CysaRio, 'N'), IsNull(T_AMB, '0') FROM [cr_table30] WHERE COMPANY =  '" & Replace(codempresa, "'", "''") & "' and TIP_CONS = '" & Replace(CB_39.Text, "'", "''") & "' ORDER BY SEL ASC"

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    While recSet.Read()
                        porc_iva = recSet(0)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                        copias = recSet(1)
                        hab_Pos_m_fe = recSet(2)
                        tipo_ambiente = recSet(3)
                    End While
                End If
                recSet.Close()
                datConnection.Close()
                calcpaque()
            End If

            CB_51.Items.Clear()
            ' NDE lists debit reasons and the other modes list credit reasons. "Otros" is appended
            ' in both cases.
            If nameform = "NDE" Then
                CB_51.Items.Add("Intereses")
                CB_51.Items.Add("Gastos por cobrar")
                CB_51.Items.Add("Cambio del valor")
            Else
                CB_51.Items.Add("Devolución parcial de los bienes y/o no aceptación parcial del servicio")
                CB_51.Items.Add("Anulación de factura electrónica")
                CB_51.Items.Add("Rebaja o descuento parcial o total")
                CB_51.Items.Add("Ajuste de precio")
            End If

            CB_51.Items.Add("Otros")

            ' The caption and CB_57 are stacked directly under TB_10 with the same left edge and
            ' width.
            rLb_57.Text = "Referencia a Factura"
            rLb_57.Top = TB_10.Top + TB_10.Height
            rLb_57.Left = TB_10.Left
            rLb_57.Width = TB_10.Width
            rLb_57.Visible = True

            CB_57.Top = rLb_57.Top + rLb_57.Height
            CB_57.Left = TB_10.Left
            CB_57.Width = TB_10.Width
            CB_57.Visible = True

        Else 'si el servidor no responde o no puede entrar al Base desde el servidor
            MsgBox("la conexión se perdió")
        End If

        datConnection.Close()

        ' A "1" in the second character of ParametrosAndroid hides the IVA box and zeroes
        ' porc_iva, overriding any rate loaded above.
        If Mid(ParametrosAndroid, 2, 1) = "1" Then
            TB_7.Visible = False
            porc_iva = 0
        End If


    End Sub

    ''' <summary>
    ''' Places CB_45 right of Lb_11 and its caption right of rLb_11, then shows buttons from
    ''' permission codes 36S, 38S and 39S.
    ''' </summary>
    Private Sub combAjuste()
        CB_45.Left = Lb_11.Left + Lb_11.Width
        CB_45.Top = Lb_11.Top
        CB_45.Text = "1"
        CB_45.Visible = True
        rLb_45.Left = rLb_11.Left + rLb_11.Width
        rLb_45.Top = rLb_11.Top
        rLb_45.Visible = True
        rLb_45.Text = av_227

        If InStr(1, permisos, "36S") > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If

        If InStr(1, permisos, "38S") > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If

        If InStr(1, permisos, "39S") > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        TB_16.Focus()
    End Sub

    ''' <summary>
    ''' Loads the same invoice list as combNC, then takes the next number from cr_table17 of the
    ''' current company.
    ''' </summary>
    Private Sub combND()

        conexionppal()

        If datConnection.State = ConnectionState.Open Then
            Sql.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from cr_table15 WHERE COMPANY = '" & Replace(codempresa, "'", "''") & "'"
            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                CB_30.Items.Clear()
                While recSet.Read()
                    CB_30.Items.Add(recSet(0))
                End While
            End If
            recSet.Close()

            ' The connection is still open from the first query, so the second reader runs on it
            ' directly.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table17] WHERE COMPANY = '" & Replace(codempresa, "'", "''") & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            Lb_11.Text = consec
            recSet.Close()
            TB_1.Focus()
        Else 'si el servidor no responde o no puede entrar al Base desde el servidor
            MsgBox("la conexión se perdió")
        End If
        datConnection.Close()

    End Sub

    ''' <summary>
    ''' CB_31 sits right of the date box and offers only 1 to 4, because DropDownList rejects typed
    ''' text. CB_45 is placed 200 further right to match CB_31's width.
    ''' </summary>
    Private Sub combTrasl()
        CB_31.Left = TB_4.Left + TB_4.Width
        CB_31.Top = TB_4.Top
        CB_31.Visible = True
        CB_31.Width = 200
        CB_31.Items.Add("1")
        CB_31.Items.Add("2")
        CB_31.Items.Add("3")
        CB_31.Items.Add("4")

        CB_31.DropDownStyle = ComboBoxStyle.DropDownList
        rLb_31.Left = rLb_4.Left + rLb_4.Width
        rLb_31.Top = rLb_4.Top
        rLb_31.Visible = True
        rLb_31.Width = 200
        rLb_31.Text = av_228

        CB_45.Left = CB_31.Left + 200
        CB_45.Top = CB_31.Top
        CB_45.Visible = True
        CB_45.Width = 200

        rLb_45.Left = rLb_31.Left + 200
        rLb_45.Top = rLb_31.Top
        rLb_45.Visible = True
        rLb_45.Width = 200
        rLb_45.Text = av_229

        ' The transfer date starts at today and is shown as yyyy-MM-dd.
        fecha_pago = Date.Today
        TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")
        TB_16.Focus()
    End Sub

    Private Sub combO_Compra()

        ' Button4, Button3 and Button1 map to permission codes 40S, 42S and 43S.
        If InStr(1, permisos, "40S") > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If

        If InStr(1, permisos, "42S") > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If

        If InStr(1, permisos, "43S") > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If

        ' The rate is kept only when it is positive and TB_7 is visible, otherwise IVA is zeroed.
        ' A hidden TB_7, as set by the ParametrosAndroid rule, forces 0.
        If nameform = "O_COMPRA" And porc_iva > 0 And TB_7.Visible = True Then
            porc_iva = porc_iva
            TB_7.Text = FormatNumber(porc_iva, 2)
        Else
            porc_iva = 0
            TB_7.Text = FormatNumber(porc_iva, 2)
        End If

        ' fecha_pago keeps the current time as well, while the text box shows only the date.
        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        fecha_pago = Date.Now
        TB_14.Focus()
    End Sub

    ''' <summary>
    ''' Sets up purchases: quantity field, permission codes 32S, 34S and 35S, banks, IVA and date.
    ''' It can also load a purchase passed in through from_detalles.
    ''' </summary>
    Private Sub combCompra()

        CB_45.Left = Lb_11.Left + Lb_11.Width
        CB_45.Top = Lb_11.Top
        CB_45.Text = "1"
        CB_45.Visible = True

        rLb_45.Left = rLb_11.Left + rLb_11.Width
        rLb_45.Top = rLb_11.Top
        rLb_45.Visible = True
        rLb_45.Text = av_227
        Dim error_cargar As String = ""
        If InStr(1, permisos, "32S") > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "34S") > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "35S") > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        ' Tipo_C_G is set to "C" before the banks are loaded.
        Tipo_C_G = "C"

        error_cargar = cargar_bancos(codempresa, usuario)

        If error_cargar <> "" Then
            MessageBox.Show(error_cargar, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        If nameform = "COMPRA" And porc_iva > 0 And TB_7.Visible = True Then
            porc_iva = porc_iva
            TB_7.Text = FormatNumber(porc_iva, 2)
        Else
            porc_iva = 0
            TB_7.Text = FormatNumber(porc_iva, 2)
        End If

        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        fecha_pago = Date.Now
        TB_14.Focus()

        ' When from_detalles holds a number different from TextBox52, the number is copied and the
        ' purchase is loaded. For example, 57 against an empty box sets "57" and calls
        ' call_compra. limpiar resets from_detalles to 0, so after a reset this is skipped.
        If from_detalles > 0 And TextBox52.Text <> from_detalles.ToString Then
            TextBox52.Text = from_detalles
            If nameform = "COMPRA" Then
                call_compra()
            End If
        End If

    End Sub

End Class
