' Sets up the PEDIDO form for each document mode held in nameform. limpiar resets the fields and
' shared values to their defaults, and each comb* routine does the setup for one mode: button
' visibility from the permisos string, bank loading, combo lists, layout and the next consecutive
' number. Every database read uses the shared datConnection, Sql and recSet in a fixed order:
' conexionppal, check the state, set CommandText and Connection, call parametroEmpresa,
' ExecuteReader, clear the parameters, read, close the reader, close the connection. With Option
' Compare Text, every string "=", "<>" and Mid comparison here ignores case, so "pedido" matches
' "PEDIDO".
Option Compare Text
Option Explicit On

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the form for a new document. It only walks Me.Controls, which holds the form's direct
    ''' children, so controls nested inside containers are not cleared by the loop. After the loop
    ''' it zeroes the module totals and restores the default VAT and tip rates. It then applies the
    ''' layout for the current mode and ends by calling mostrar_controles_export and calcpaque.
    ''' </summary>
    Sub limpiar()
        modificando = ""
        For Each Control In Me.Controls
            ' Controls whose names begin with "r" (or "R", since comparison is case-insensitive)
            ' keep their text. CB_39 keeps its text too, so the chosen document type is still
            ' there for the NUEVO_GASTO check at the end of this routine.
            If Mid(Control.Name, 1, 1) <> "r" And Control.Name <> "CB_39" Then

                Control.Text = ""
                ' Clearing Text alone does not drop the combo's selected item, so CB_30 also has
                ' its index reset to -1.
                If Control.Name = "CB_30" Then
                    CB_30.SelectedIndex = -1
                End If


            End If
        Next

        numero1 = 0
        val1 = 0

        CB_45.Text = "1"
        contadorItems = 0 ' contador de items cuando no esta en modifica debe ser siempre 0
        ' The VAT rate is copied into val3 only in FACTURA or PEDIDO mode with a positive
        ' porc_iva. For example, 19 is shown in TB_7 as 19 with two decimals in the current
        ' culture's number format. Every other case shows zero.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And porc_iva > 0 Then
            val3 = porc_iva
            TB_7.Text = FormatNumber(val3, 2)
        Else
            val3 = 0
            TB_7.Text = FormatNumber(val3, 2)
        End If

        ' The else branch zeroes val2 but does not write TB_6. TB_6 keeps the empty text the
        ' clearing loop left in it.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And porc_propina > 0 Then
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
        ' In these payment and transfer modes the payment date defaults to today, shown in ISO
        ' form such as 2024-01-31.
        If (nameform = "TRASLADO" Or nameform = "COBRO" Or nameform = "PAGO" Or nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Or nameform = "GASTO" Or nameform = "TRASLADO_C_B") Then
            fecha_pago = Date.Today
            TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")

        End If
        ' Both crossing modes rebuild the same seven columns. "Item" and "Consecutivo" have width
        ' 0, so they carry values without being visible.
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
        ' TB_14 is switched back on so a new document always starts with it editable.
        If TB_14.Enabled = False Then TB_14.Enabled = True
        If nameform = "TRASLADO_C_B" Then
            CB_39.SelectedIndex = -1
        End If
        from_detalles = 0

        ' consec is the value the comb* routines set to the table maximum plus one.
        Lb_11.Text = consec
        rChB_1.Checked = False
        rChB_2.Checked = False

        rrLbx_3.Visible = False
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
        ' These calls run only after every field and value above has been reset.
        mostrar_controles_export()
        calcpaque()
        ' Label1 is set only in NUEVO_GASTO mode when CB_39, which the clearing loop skipped,
        ' still has a value and hpm2 is "E".
        If nameform = "NUEVO_GASTO" And CB_39.Text <> "" And hpm2 = "E" Then
            Label1.Text = av_399
        End If

    End Sub

    ''' <summary>
    ''' Computes the next consecutive as MAX(DOC_COMP) + 1 for the current company in cr_table6.
    ''' IsNull turns an empty table into 0, so the first document gets 1; a maximum of 57 gives 58.
    ''' If the connection is not open, a message is shown and consec stays unchanged.
    ''' </summary>
    Private Sub combAsigN()
        conexionppal()
        If datConnection.State = ConnectionState.Open Then
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table6] WHERE COMPANY = @empresa"
            Sql.Connection = datConnection
            parametroEmpresa()
            recSet = Sql.ExecuteReader
            ' Parameters are cleared right after execution so the shared Sql command carries
            ' nothing into the next query.
            Sql.Parameters.Clear()
            ' An aggregate query without GROUP BY always returns exactly one row, so Read is not
            ' tested.
            recSet.Read()
            consec = recSet.Item(0) + 1
            Lb_11.Text = consec
            recSet.Close()
            TB_14.Focus()
        Else
            MsgBox("la conexión se perdió")

        End If
        datConnection.Close()
    End Sub

    Private Sub combGest()
        TB_1.Focus()
    End Sub

    Private Sub parametroEmpresa()
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa)
    End Sub

    ''' <summary>
    ''' Each permission code found anywhere in permisos (case-insensitive) shows one button: 17S
    ''' shows Button4, 18S Button3 and 19S Button1. The routine then loads banks and reads the next
    ''' consecutive from cr_table14.
    ''' </summary>
    Private Sub combGasto()
        If InStr(1, permisos, "17S", CompareMethod.Text) > 0 Then

            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "18S", CompareMethod.Text) > 0 Then

            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "19S", CompareMethod.Text) > 0 Then

            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        Dim cadena As String
        ' cargar_bancos returns text to report; any non-empty result is shown as an error box, and
        ' the routine carries on either way.
        cadena = cargar_bancos(codempresa, usuario)
        If cadena <> "" Then
            MessageBox.Show(cadena, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If


        conexionppal()
        If datConnection.State = ConnectionState.Open Then
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table14] WHERE COMPANY = @empresa"
            Sql.Connection = datConnection
            parametroEmpresa()
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet.Item(0) + 1
            Lb_11.Text = consec
            recSet.Close()
            TB_1.Focus()
        Else
            MsgBox("la conexión se perdió")

        End If
        datConnection.Close()
    End Sub

    ''' <summary>
    ''' Transfer mode between cash and bank only needs the bank list, so no consecutive is read
    ''' here.
    ''' </summary>
    Private Sub combTrasCajaBanco()
        Dim cadena As String
        cadena = cargar_bancos(codempresa, usuario)
        If cadena <> "" Then
            MessageBox.Show(cadena, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Fills CB_30 with characters 6 through 19 of each cr_table15 DOCUMENT, right-trimmed, so the
    ''' first five characters never appear. If the query returns no rows, CB_30 is not cleared and
    ''' keeps its earlier items.
    ''' </summary>
    Private Sub combNC()
        conexionppal()
        If datConnection.State = ConnectionState.Open Then
            Sql.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from cr_table15 WHERE COMPANY = @empresa"
            Sql.Connection = datConnection
            parametroEmpresa()
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then
                CB_30.Items.Clear()
                While recSet.Read
                    CB_30.Items.Add(recSet.Item(0))
                End While
            End If
            recSet.Close()
            TB_1.Focus()


            ' cargados stays False for the whole CB_39 fill, including each Text assignment inside
            ' the loop, and becomes True only after the reader closes.
            CB_39.Items.Clear()

            cargados = False
            Sql.CommandText = "  select TIP_CONS,[IVA], IsNull(HAB_CysaRio, '') FROM [cr_table30] WHERE COMPANY =  @empresa ORDER BY SEL ASC"
            Sql.Connection = datConnection
            parametroEmpresa()
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                CB_39.Items.Clear()
                While recSet.Read
                    ' Document types whose HAB_CysaRio is "D" or "E" are left out. CB_39.Text
                    ' and porc_iva end up holding the last qualifying row in SEL order.
                    If Not (recSet.Item(2) = "D" Or recSet.Item(2) = "E") Then
                        CB_39.Items.Add(recSet.Item(0))
                        CB_39.Text = recSet.Item(0)
                        porc_iva = recSet.Item(1)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                    End If
                End While
            End If
            recSet.Close()
            datConnection.Close()
            cargados = True

            ' For a String, "= Nothing" is also true when the value is "", so this also runs when
            ' the flag is empty. The connection was closed just above, so it is reopened. The
            ' query reads VAT, copies, the flag (default 'N') and T_AMB (default '0') for the
            ' selected TIP_CONS; if several rows match, the last one in SEL order wins.
            If hab_Pos_m_fe = Nothing AndAlso CB_39.Text <> "" Then
                conexionppal()
                Sql.CommandText = "select [IVA],[#COPIAS], IsNull(HAB_CysaRio, 'N'), IsNull(T_AMB, '0') FROM [cr_table30] WHERE COMPANY =  @empresa and TIP_CONS = @tipcons ORDER BY SEL ASC"
                Sql.Connection = datConnection
                parametroEmpresa()
                Sql.Parameters.AddWithValue("@tipcons", CB_39.Text)
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    While recSet.Read
                        porc_iva = recSet.Item(0)
                        TB_7.Text = FormatNumber(porc_iva, 2)
                        copias = recSet.Item(1)
                        hab_Pos_m_fe = recSet.Item(2)
                        tipo_ambiente = recSet.Item(3)
                    End While
                End If
                recSet.Close()
                datConnection.Close()
                calcpaque()
            End If

            ' NDE mode gets three reasons and every other mode four; "Otros" is appended last in
            ' both cases.
            CB_51.Items.Clear()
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
            ' The label and combo are stacked directly under TB_10 at the same left edge and
            ' width. For example, TB_10 at Top 100 with Height 20 puts the label at 120 and the
            ' combo at 120 plus the label's height.
            rLb_57.Text = "Referencia a Factura"
            rLb_57.Top = TB_10.Top + TB_10.Height
            rLb_57.Left = TB_10.Left
            rLb_57.Width = TB_10.Width
            rLb_57.Visible = True
            CB_57.Top = rLb_57.Top + rLb_57.Height
            CB_57.Left = TB_10.Left
            CB_57.Width = TB_10.Width
            CB_57.Visible = True


        Else
            MsgBox("la conexión se perdió")

        End If
        datConnection.Close()
        ' Mid is 1-based, so this tests the second character of ParametrosAndroid. When it is "1",
        ' the VAT field is hidden and porc_iva is zeroed after everything above, overriding the
        ' rates loaded from cr_table30.
        If Mid(ParametrosAndroid, 2, 1) = "1" Then
            TB_7.Visible = False
            porc_iva = 0
        End If
    End Sub

    ''' <summary>
    ''' Places CB_45 immediately to the right of Lb_11 and rLb_45 to the right of rLb_11, with CB_45
    ''' defaulting to "1". Permission codes 36S, 38S and 39S control the three buttons.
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


        If InStr(1, permisos, "36S", CompareMethod.Text) > 0 Then

            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "38S", CompareMethod.Text) > 0 Then

            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "39S", CompareMethod.Text) > 0 Then

            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        TB_16.Focus()
    End Sub

    ''' <summary>
    ''' Fills CB_30 the same way as the note-credit setup, then reads the next consecutive from
    ''' cr_table17 on the same open connection.
    ''' </summary>
    Private Sub combND()
        conexionppal()
        If datConnection.State = ConnectionState.Open Then
            Sql.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from cr_table15 WHERE COMPANY = @empresa"
            Sql.Connection = datConnection
            parametroEmpresa()
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then
                CB_30.Items.Clear()
                While recSet.Read
                    CB_30.Items.Add(recSet.Item(0))
                End While
            End If
            ' The reader is closed before the next ExecuteReader on the same connection.
            recSet.Close()

            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table17] WHERE COMPANY = @empresa"
            Sql.Connection = datConnection
            parametroEmpresa()
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet.Item(0) + 1
            Lb_11.Text = consec
            recSet.Close()
            TB_1.Focus()
        Else
            MsgBox("la conexión se perdió")

        End If
        datConnection.Close()
    End Sub

    ''' <summary>
    ''' CB_31 sits to the right of TB_4 and holds the fixed choices "1" to "4". Its DropDownList
    ''' style means only those values can be picked, not typed.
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
        'DropDownStyle
        CB_31.DropDownStyle = ComboBoxStyle.DropDownList

        rLb_31.Left = rLb_4.Left + rLb_4.Width
        rLb_31.Top = rLb_4.Top
        rLb_31.Visible = True
        rLb_31.Width = 200
        rLb_31.Text = av_228

        ' Each added control is 200 wide and starts 200 to the right of the previous one, so they
        ' sit side by side without overlapping.
        CB_45.Left = CB_31.Left + 200
        CB_45.Top = CB_31.Top
        CB_45.Visible = True
        CB_45.Width = 200


        rLb_45.Left = rLb_31.Left + 200
        rLb_45.Top = rLb_31.Top
        rLb_45.Visible = True
        rLb_45.Width = 200
        rLb_45.Text = av_229
        fecha_pago = Date.Today
        TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")

        TB_16.Focus()
    End Sub

    ''' <summary>
    ''' Permission codes 40S, 42S and 43S control the buttons. VAT is kept only in O_COMPRA mode
    ''' with a positive rate and a visible TB_7; otherwise it is forced to zero and shown as such.
    ''' </summary>
    Private Sub combO_Compra()

        If InStr(1, permisos, "40S", CompareMethod.Text) > 0 Then

            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "42S", CompareMethod.Text) > 0 Then

            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "43S", CompareMethod.Text) > 0 Then

            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        If nameform = "O_COMPRA" And porc_iva > 0 And TB_7.Visible = True Then
            porc_iva = porc_iva
            TB_7.Text = FormatNumber(porc_iva, 2)
        Else
            porc_iva = 0
            TB_7.Text = FormatNumber(porc_iva, 2)
        End If

        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        TB_14.Focus()


    End Sub
    ''' <summary>
    ''' Uses the same header placement as combAjuste, permission codes 32S, 34S and 35S, and sets
    ''' Tipo_C_G to "C". It then loads banks and applies the same VAT rule for COMPRA mode.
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


        If InStr(1, permisos, "32S", CompareMethod.Text) > 0 Then

            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "34S", CompareMethod.Text) > 0 Then

            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "35S", CompareMethod.Text) > 0 Then

            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        Tipo_C_G = "C"
        Dim cadena As String
        cadena = cargar_bancos(codempresa, usuario)
        If cadena <> "" Then
            MessageBox.Show(cadena, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        If nameform = "COMPRA" And porc_iva > 0 And TB_7.Visible = True Then
            porc_iva = porc_iva
            TB_7.Text = FormatNumber(porc_iva, 2)
        Else
            porc_iva = 0
            TB_7.Text = FormatNumber(porc_iva, 2)
        End If

        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        ' fecha_pago takes Date.Now and so includes the time of day, while TB_4 shows only the
        ' date part.
        fecha_pago = Date.Now
        TB_14.Focus()

        ' The text comparison stops a repeat load when TextBox52 already shows the value; for
        ' example, from_detalles 12 with TextBox52 showing "12" skips the call. A zero value never
        ' triggers it.
        If from_detalles > 0 And TextBox52.Text <> from_detalles.ToString Then
            TextBox52.Text = from_detalles
            If nameform = "COMPRA" Then call_compra()

        End If


    End Sub


End Class
