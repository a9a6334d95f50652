' These routines prepare the order form for different entry modes, each showing or hiding action
' buttons from permission tokens in permisos, loading CB_39 and stamping TB_4 and fecha_pago with
' the current date, while traerdatos_agenda fills the client and line list from two queries. The
' database routines share the form-level Sql command, DatConnection and recSet, calling
' conexionppal before each query and closing reader and connection afterwards. The cargados flag
' is held False while CB_39 is being reloaded. Option Compare Text makes every string comparison
' here, such as the checks on "0", "E" and the parameter-file prefix, case-insensitive.
Option Compare Text
Imports System.IO
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up the form for one expense mode: applies permissions, applies the ParametrosAndroid
    ''' layout, loads CB_39 from the stored procedure and, only when that leaves CB_39 with text,
    ''' lays out the full entry grid.
    ''' </summary>
    Private Sub combANE()
        ' Each button is shown only when its token appears anywhere in permisos; InStr returns 0
        ' when the token is absent, so an empty permisos hides all three.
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
        ' Only the first character of ParametrosAndroid is tested. When it is "0", the optional
        ' fields are hidden and CB_30 and the total labels are moved to fixed positions. If the
        ' grid block further down runs, several of these controls are made visible and
        ' repositioned again.
        If Mid(ParametrosAndroid, 1, 1) = "0" Then
            rLb_14.Visible = False
            TB_14.Visible = False
            rLb_11.Visible = False
            TB_40.Visible = False
            rLb_40.Visible = False
            CB_31.Visible = False
            rLb_31.Visible = False
            Lb_12.Visible = False
            rLb_12.Visible = False
            rLb_30.Left = 0
            CB_30.Left = 0
            Lb_15.Top = 124
            Lb_15.Left = 683
            rLb_15.Top = 98
            rLb_15.Left = 703
            Lb_13.Visible = False
            Lb_33.Visible = False
            Lb_18.Visible = False
            rLb_13.Visible = False
            rLb_33.Visible = False
            rLb_18.Visible = False
            TB_7.Visible = False
            TB_36.Visible = False
        End If
        ' Marks the form state as "G" for the code that reads Tipo_C_G.
        Tipo_C_G = "G"
        ' Zero-padded year-month-day text in TB_4, with the same moment kept as a Date in
        ' fecha_pago.
        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        fecha_pago = Date.Now
        TB_14.Focus()
        ' cargados stays False from here until the reader and connection are closed after the
        ' combo has been reloaded.
        cargados = False
        CB_39.Items.Clear()
        conexionppal()
        Sql.CommandText = "Exec [12CON34RES2018].[dbo].[spProcedimiento185] @empresa, @usuario"
        Sql.Connection = DatConnection
        Sql.CommandTimeout = 900
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa & "")
        Sql.Parameters.AddWithValue("@usuario", usuario & "")
        Try
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after execution so the shared Sql command carries none into
        ' its next use.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            CB_39.Items.Clear()
            While recSet.Read
                CB_39.Items.Add(recSet(0))
                ' CB_39.Text is overwritten on every row, so it ends up holding the value of the
                ' last row read.
                CB_39.Text = recSet(0)
            End While
        End If
        ' The empty entry is appended even when the procedure returns no rows, giving a blank
        ' choice at the end of the list.
        CB_39.Items.Add("")
        Finally
            ' The Finally releases the reader and connection even if ExecuteReader throws; with no
            ' Catch, the exception still propagates to the caller.
            If recSet IsNot Nothing AndAlso Not recSet.IsClosed Then recSet.Close()
            If DatConnection.State = ConnectionState.Open Then DatConnection.Close()
        End Try
        cargados = True
        ' The grid is built only when the procedure returned at least one row. Otherwise
        ' CB_39.Text stays empty and the controls keep their designer layout.
        If CB_39.Text <> "" Then
            rLb_3.Text = av_123
            rLb_3.Top = 3
            rLb_3.Left = 394
            rLb_3.Width = 188
            rLb_3.Visible = True
            ' Each caption/field pair is stacked: the field's Top is the caption's bottom, and it
            ' copies the caption's Left and Width so both line up as one column.
            Lb_3.Top = rLb_3.Top + rLb_3.Height
            Lb_3.Left = rLb_3.Left
            Lb_3.Width = rLb_3.Width
            Lb_3.Visible = True

            rLb_14.Text = av_356
            rLb_14.Top = 60
            rLb_14.Left = 0
            rLb_14.Width = 683
            rLb_14.Visible = True
            TB_14.Top = rLb_14.Top + rLb_14.Height
            TB_14.Left = rLb_14.Left
            TB_14.Width = rLb_14.Width
            TB_14.MaxLength = 80
            TB_14.Enabled = False
            TB_14.Visible = True

            rLb_12.Text = av_357
            rLb_12.Top = 60
            rLb_12.Left = rLb_14.Left + rLb_14.Width
            rLb_12.Width = 200
            rLb_12.Visible = True
            Lb_12.Top = rLb_12.Top + rLb_12.Height
            ' Because TB_14 sits at Left 0, using its width puts Lb_12 directly beside it at
            ' x=683, under rLb_12.
            Lb_12.Left = TB_14.Width
            Lb_12.Width = rLb_12.Width
            Lb_12.Visible = True
            Lb_12.TextAlign = ContentAlignment.TopCenter

            rLb_1.Text = av_387
            ' Each new row starts below the bottom of the field above it, so changing one height
            ' shifts everything under it.
            rLb_1.Top = TB_14.Top + TB_14.Height
            rLb_1.Left = 0
            rLb_1.Width = 150
            rLb_1.Visible = True
            TB_1.Top = rLb_1.Top + rLb_1.Height
            TB_1.Left = rLb_1.Left
            TB_1.Width = rLb_1.Width
            TB_1.MaxLength = 13
            ' Tab order chains from TB_1 = 1 through TB_10, TB_16, TB_5, TB_8, TB_9, TB_6 and
            ' TB_56 to TB_36 = 9, each one being the previous plus one.
            TB_1.TabIndex = 1
            TB_1.Visible = True
            TB_1.TextAlign = HorizontalAlignment.Center


            rLb_39.Text = av_276
            rLb_39.Top = rLb_1.Top
            rLb_39.Left = rLb_1.Left + rLb_1.Width
            rLb_39.Width = 100
            rLb_39.Visible = True
            CB_39.Left = TB_1.Left + TB_1.Width
            CB_39.Top = TB_1.Top
            CB_39.Width = 180
            CB_39.Visible = True

            rLb_51.Text = av_394
            rLb_51.Top = rLb_39.Top
            rLb_51.Left = rLb_39.Left + rLb_39.Width
            ' Fills the rest of the 883-pixel row: 883 − 100 − 150 = 633, starting right after
            ' rLb_39.
            rLb_51.Width = 883 - rLb_39.Width - rLb_1.Width
            rLb_51.Visible = True
            CB_51.Left = rLb_51.Left
            CB_51.Top = rLb_51.Top + rLb_51.Height
            CB_51.Width = rLb_51.Width
            CB_51.Visible = True
            ' CB_51 is rebuilt with exactly its two fixed choices on every call.
            CB_51.Items.Clear()
            CB_51.Items.Add(av_395)
            CB_51.Items.Add(av_396)

            rLb_10.Text = av_364
            rLb_10.Top = CB_51.Top + CB_51.Height
            rLb_10.Left = 0
            rLb_10.Width = 883
            rLb_10.Visible = True
            TB_10.Top = rLb_10.Top + rLb_10.Height
            TB_10.Left = rLb_10.Left
            TB_10.Width = rLb_10.Width
            TB_10.MaxLength = 200
            TB_10.Multiline = False
            TB_10.TabIndex = TB_1.TabIndex + 1
            TB_10.Visible = True
            TB_10.TextAlign = HorizontalAlignment.Center

            rLb_16.Text = av_383
            rLb_16.Top = TB_10.Top + TB_10.Height
            rLb_16.Left = 0
            rLb_16.Width = 343
            rLb_16.Visible = True
            TB_16.Top = rLb_16.Top + rLb_16.Height
            TB_16.Left = rLb_16.Left
            TB_16.Width = rLb_16.Width
            TB_16.MaxLength = 80
            TB_16.TabIndex = TB_10.TabIndex + 1
            TB_16.Visible = True

            rLb_5.Text = "%"
            rLb_5.Top = rLb_16.Top
            rLb_5.Left = 343
            rLb_5.Width = 60
            rLb_5.Visible = True
            TB_5.Top = TB_16.Top
            TB_5.Left = 343
            TB_5.Width = 60
            TB_5.TabIndex = TB_16.TabIndex + 1
            TB_5.Visible = True

            rLb_8.Text = "Cant"
            rLb_8.Top = rLb_5.Top
            rLb_8.Left = 403
            rLb_8.Width = 80
            rLb_8.Visible = True
            TB_8.Top = TB_5.Top
            TB_8.Left = 403
            TB_8.Width = 80
            TB_8.TabIndex = TB_5.TabIndex + 1
            TB_8.Visible = True

            rLb_9.Text = "Vr Und"
            rLb_9.Top = rLb_8.Top
            rLb_9.Left = 483
            rLb_9.Width = 120
            rLb_9.Visible = True
            TB_9.Top = TB_8.Top
            TB_9.Left = 483
            TB_9.Width = 120
            TB_9.TabIndex = TB_8.TabIndex + 1
            TB_9.Visible = True

            rLb_6.Text = "Fecha Inicia"
            rLb_6.Top = rLb_9.Top
            rLb_6.Left = 603
            rLb_6.Width = 140
            rLb_6.Visible = True
            TB_6.Top = TB_9.Top
            TB_6.Left = 603
            TB_6.Width = 140
            TB_6.TabIndex = TB_9.TabIndex + 1
            TB_6.Visible = True

            rLb_56.Text = "Fecha Fin"
            rLb_56.Top = rLb_6.Top
            rLb_56.Left = 743
            rLb_56.Width = 140
            rLb_56.Visible = True
            TB_56.Top = TB_6.Top
            TB_56.Left = 743
            TB_56.Width = 140
            TB_56.TabIndex = TB_6.TabIndex + 1
            TB_56.Visible = True

            ' The list box spans the full 883-pixel left area under the date row and takes a fixed
            ' height of 322.
            rrLbx_5.Top = TB_56.Top + TB_56.Height
            rrLbx_5.Left = 0
            rrLbx_5.Width = TB_10.Width
            rrLbx_5.Height = 322
            rrLbx_5.Visible = True


            ' The totals column starts at x=883, just right of the entry area. Values start at 883
            ' + 116 = 999.
            rLb_13.Text = av_143
            rLb_13.Top = 98
            rLb_13.Left = 883
            rLb_13.Width = 116
            rLb_13.TextAlign = ContentAlignment.MiddleRight
            rLb_13.Visible = True
            Lb_13.Top = rLb_13.Top
            Lb_13.Left = rLb_13.Left + rLb_13.Width
            Lb_13.Width = 200
            Lb_13.TextAlign = ContentAlignment.MiddleRight
            Lb_13.Visible = True

            rLb_33.Text = av_397
            rLb_33.Top = Lb_13.Top + Lb_13.Height
            rLb_33.Left = 883
            rLb_33.Width = 66
            rLb_33.TextAlign = ContentAlignment.MiddleRight
            rLb_33.Visible = True

            TB_36.Top = rLb_33.Top
            TB_36.Left = rLb_33.Left + rLb_33.Width
            TB_36.Width = 50
            TB_36.TabIndex = TB_56.TabIndex + 1
            TB_36.TextAlign = HorizontalAlignment.Right
            TB_36.Visible = True
            Lb_33.Top = TB_36.Top
            Lb_33.Height = TB_36.Height
            ' 883 + 66 + 50 = 999, so Lb_33 lines up with Lb_13 and Lb_15 in the value column.
            Lb_33.Left = rLb_33.Left + rLb_33.Width + TB_36.Width
            Lb_33.Width = 200
            Lb_33.TextAlign = ContentAlignment.MiddleRight
            Lb_33.Visible = True
            rLb_15.Text = "Total:"
            rLb_15.Top = TB_36.Top + TB_36.Height
            rLb_15.Left = rLb_13.Left
            rLb_15.Width = rLb_13.Width
            rLb_15.TextAlign = ContentAlignment.MiddleRight
            rLb_15.Visible = True
            Lb_15.Top = rLb_15.Top
            Lb_15.Left = Lb_13.Left
            Lb_15.Width = Lb_13.Width
            Lb_15.TextAlign = ContentAlignment.MiddleRight
            Lb_15.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Variant for a new expense. It loads banks, sets the tax rate, reloads CB_39 and picks one of
    ''' two line layouts from column 16 of the procedure result.
    ''' </summary>
    Private Sub combNuevoGasto()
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
        If Mid(ParametrosAndroid, 1, 1) = "0" Then
            rLb_14.Visible = False
            TB_14.Visible = False
            rLb_11.Visible = False
            TB_40.Visible = False
            rLb_40.Visible = False
            CB_31.Visible = False
            rLb_31.Visible = False
            Lb_12.Visible = False
            rLb_12.Visible = False
            rLb_30.Left = 0
            CB_30.Left = 0
            Lb_15.Top = 124
            Lb_15.Left = 683
            rLb_15.Top = 98
            rLb_15.Left = 703
            Lb_13.Visible = False
            Lb_33.Visible = False
            Lb_18.Visible = False
            rLb_13.Visible = False
            rLb_33.Visible = False
            rLb_18.Visible = False
            TB_7.Visible = False
            TB_36.Visible = False
        End If

        ' Errorr is empty on success. A non-empty message is shown, but setup continues anyway.
        Tipo_C_G = "G"
        Dim Errorr As String
        Errorr = cargar_bancos(codempresa, usuario)

        If Errorr <> "" Then
            MessageBox.Show(Errorr, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' The rate is kept only for NUEVO_GASTO with a positive rate and a visible TB_7. When
        ' ParametrosAndroid starts with "0", TB_7 was hidden above, so the rate becomes 0 and TB_7
        ' shows 0.00.
        If nameform = "NUEVO_GASTO" And porc_iva > 0 And TB_7.Visible = True Then
            porc_iva = porc_iva
            TB_7.Text = FormatNumber(porc_iva, 2)
        Else
            porc_iva = 0
            TB_7.Text = FormatNumber(porc_iva, 2)
        End If
        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        fecha_pago = Date.Now
        TB_14.Focus()
        cargados = False
        CB_39.Items.Clear()
        conexionppal()
        Sql.CommandText = "Exec [12CON34RES2018].[dbo].[spProcedimiento185] @empresa, @usuario"
        Sql.Connection = DatConnection
        Sql.CommandTimeout = 900
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa & "")
        Sql.Parameters.AddWithValue("@usuario", usuario & "")
        Try
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            CB_39.Items.Clear()
            While recSet.Read
                CB_39.Items.Add(recSet(0))
                CB_39.Text = recSet(0)
                ' Column 16 of each row is copied to both flags, so the last row's value decides
                ' the layout below.
                hab_Pos_m_fe = recSet(16)
                hpm2 = recSet(16)
            End While
        End If
        CB_39.Items.Add("")
        Finally
            If recSet IsNot Nothing AndAlso Not recSet.IsClosed Then recSet.Close()
            If DatConnection.State = ConnectionState.Open Then DatConnection.Close()
        End Try
        cargados = True
        ' The "E" layout swaps rLbx_2 for rrLbx_5 in the same bounds and shows the per-line
        ' fields. They fit across 883 pixels: 0–343 text, 343–403 %, 403–483 quantity, 483–603
        ' unit value, 603–743 start, 743–883 end.
        If hpm2 = "E" Then
            rrLbx_5.Top = rLbx_2.Top
            rrLbx_5.Left = rLbx_2.Left
            rrLbx_5.Width = rLbx_2.Width
            rrLbx_5.Height = rLbx_2.Height
            rLbx_2.Visible = False
            rrLbx_5.Visible = True
            TB_16.Width = 343
            rLb_16.Width = 343
            TB_5.Top = TB_16.Top
            rLb_5.Top = rLb_16.Top
            TB_5.Left = 343
            rLb_5.Left = 343
            TB_5.Width = 60
            rLb_5.Width = 60
            rLb_5.Text = "%"
            TB_8.Top = TB_5.Top
            rLb_8.Top = rLb_5.Top
            TB_8.Left = 403
            rLb_8.Left = 403
            TB_8.Width = 80
            rLb_8.Width = 80
            rLb_8.Text = "Cant"
            TB_9.Left = 483
            rLb_9.Left = 483
            TB_9.Width = 120
            rLb_9.Width = 120
            rLb_9.Text = "Vr Und"
            TB_6.Top = TB_9.Top
            rLb_6.Top = rLb_9.Top
            TB_6.Left = 603
            rLb_6.Left = 603
            TB_6.Width = 140
            rLb_6.Width = 140
            rLb_6.Text = "Fecha Inicia"
            TB_56.Top = TB_6.Top
            rLb_56.Top = rLb_6.Top
            TB_56.Left = 743
            rLb_56.Left = 743
            TB_56.Width = 140
            rLb_56.Width = 140
            rLb_56.Text = "Fecha Fin"
            TB_56.Visible = True
            rLb_56.Visible = True
            TB_5.Visible = True
            rLb_5.Visible = True
            TB_6.Visible = True
            rLb_6.Visible = True
            TB_8.Visible = True
            rLb_8.Visible = True
            Label1.Top = Lb_15.Top + Lb_15.Height + 50
            Label1.Visible = True
            Label1.Font = New Font(tip_font, 16)
            Label1.ForeColor = Color.OrangeRed
            Label1.Text = av_399
        Else
            rrLbx_5.Visible = False
            rLbx_2.Visible = True
            TB_16.Width = 583
            TB_9.Width = 300
            rLb_9.Width = 300
            TB_9.Left = 583
            rLb_9.Left = 583
            TB_56.Visible = False
            rLb_56.Visible = False
            TB_5.Visible = False
            rLb_5.Visible = False
            TB_6.Visible = False
            rLb_6.Visible = False
            TB_8.Visible = False
            rLb_8.Visible = False
        End If

        ' CB_39 and its caption are placed directly right of the Lb_11/rLb_11 pair, whatever their
        ' current position.
        rLb_39.Text = av_276
        rLb_39.Top = rLb_11.Top
        rLb_39.Left = rLb_11.Left + rLb_11.Width
        rLb_39.Width = 180
        rLb_39.Visible = True
        CB_39.Left = Lb_11.Left + Lb_11.Width
        CB_39.Top = Lb_11.Top
        CB_39.Width = 180
        CB_39.Visible = True

        TB_10.Multiline = False
        TB_10.MaxLength = 200
    End Sub
    ''' <summary>
    ''' Payment setup loads banks, then fills CB_39 from a per-company parameters text file instead
    ''' of the database.
    ''' </summary>
    Private Sub combPago()
        Dim Errorr As String
        Errorr = cargar_bancos(codempresa, usuario)

        If Errorr <> "" Then
            MessageBox.Show(Errorr, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        CB_39.Items.Clear()
        ' The file name is built from codempresa. If the file is missing, CB_39 stays empty.
        exists = IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")

        If exists Then
            Using sw As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                LineaLeida = sw.ReadLine
                Do Until LineaLeida Is Nothing
                    LineaLeida = sw.ReadLine
                    miArray = Split(LineaLeida, ",")
                    ' The prefix length is the combined length of codempresa and nameform plus the
                    ' 8 characters of "DLCB_39_". For example, "01" and "PAGO" compare the first
                    ' 14 characters of the first field with "01PAGODLCB_39_".
                    letras_text = Len(codempresa & nameform)
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_39_" Then
                        etiqueta = miArray(2)
                        CB_39.Items.Add(etiqueta)
                        CB_39.Items.Add("")
                        ' For each matching line, the label from the third comma-separated field
                        ' is added, then a blank entry, and the combo text is set to tip_consec.
                        CB_39.Text = tip_consec
                    End If
                Loop
                sw.Close()
            End Using
        End If

        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        fecha_pago = Date.Now
        TB_1.Focus()
    End Sub
    ''' <summary>
    ''' Collection setup uses permission tokens 14S to 16S for the same three buttons, loads banks
    ''' and stamps today's date, without touching CB_39.
    ''' </summary>
    Private Sub combCobro()
        If InStr(1, permisos, "14S", CompareMethod.Text) > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "15S", CompareMethod.Text) > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "16S", CompareMethod.Text) > 0 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
        Dim Errorr As String
        Errorr = cargar_bancos(codempresa, usuario)
        If Errorr <> "" Then
            MessageBox.Show(Errorr, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        TB_4.Text = Format(Date.Now, "yyyy-MM-dd")
        fecha_pago = Date.Now
        TB_1.Focus()
    End Sub
    ''' <summary>
    ''' Loads the client booked for code_Empleado at fecha_sel and hora, then appends that client's
    ''' items for the same date to rLbx_2 and recalculates.
    ''' </summary>
    Private Sub traerdatos_agenda()
        ' Any runtime error jumps to err_lebantar, which closes the open reader and connection
        ' before showing the message.
        On Error GoTo err_lebantar
        conexionppal()
        Sql.CommandText = "Select A2.NAME, B.CLIENTE From cr_table25 B, cr_table2 A2 Where B.COMPANY = @empresa AND A2.DOCUMENT = B.CLIENTE AND B.EMPLEADO = @empleado AND B.FECHA = @fecha AND B.HORA = @hora"
        Sql.Connection = DatConnection
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa & "")
        Sql.Parameters.AddWithValue("@empleado", code_Empleado & "")
        Sql.Parameters.AddWithValue("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
        ' The hour parameter is prefixed with codempresa, so the match is against the company code
        ' followed by hora.
        Sql.Parameters.AddWithValue("@hora", codempresa & hora)
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            code_client = recSet(1)
            ' Characters 7 through 16 of the client code are shown after trimming. For example, a
            ' 16-character code shows its last 10 characters.
            Lb_12.Text = Trim(Mid(code_client, 7, 10))
            TB_14.Text = recSet(0)
        End If
        recSet.Close()
        ' The price comes from the client-specific row in cr_table5det2 when one exists; IsNull
        ' falls back to the general VALOR1.
        Sql.CommandText = "Select SUBSTRING(B.PTO,6,10), A5.DESCR, IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = B.COMPANY AND C5.DOCUMENT = B.PTO AND C5.CODE_CLIENTE = B.CLIENTE), A5.VALOR1), B.EMPLEADO From cr_table25 B, cr_table5 A5 Where B.COMPANY = @empresa AND A5.DOCUMENT = B.PTO AND B.CLIENTE = @cliente AND B.FECHA = @fecha"
        Sql.Connection = DatConnection
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa & "")
        Sql.Parameters.AddWithValue("@cliente", code_client & "")
        Sql.Parameters.AddWithValue("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            While recSet.Read
                ' The item text is the running row number: with 3 rows already in the list, the
                ' new row shows 4.
                Dim lies As New ListViewItem(rLbx_2.Items.Count + 1)
                c2 = recSet(0)
                lies.SubItems.Add(c2)
                lies.SubItems.Add(recSet(1))
                ' Quantity is fixed at 1, so the total column always equals the unit value. For
                ' example, 1500 gives both values as 1,500.00 in the current culture's number
                ' format.
                val4 = 1
                val5 = recSet(2)
                lies.SubItems.Add(FormatNumber(val4, 2))
                lies.SubItems.Add(FormatNumber(val5, 2))
                lies.SubItems.Add(FormatNumber(val4 * val5, 2))
                lies.SubItems.Add(recSet(3))
                rLbx_2.Items.Add(lies)

            End While
        End If
        recSet.Close()
        DatConnection.Close()
        ' calcpaque runs only after every row is appended and the connection is closed.
        calcpaque()
        CB_31.Focus()
        Exit Sub
err_lebantar:
        If recSet.IsClosed = False Then recSet.Close()
        If DatConnection.State = ConnectionState.Open Then DatConnection.Close()
        Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub
End Class
