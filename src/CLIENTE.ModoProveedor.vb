' Builds a supplier data-entry layout on the CLIENTE form, then adapts it by permission and by
' mode. combProveedor places every label and input in code: each input sits directly under its
' label with the same Left and Width, each label sits to the right of the previous one, and tab
' order chains from input to input. combnovedad then sets button visibility from permisos and
' nameform and reloads CB_30, CB_31 and CB_32 from a per-company settings file. In CONSECUTIVO
' mode it also fills rLbx_2 from cr_table30 through the shared Sql, datConnection and recSet
' objects. combnovedad reads positions that combProveedor sets, such as rLb_8, TB_9 and TB_10, so
' its layout only lines up once that method has run. Option Compare Text makes every "=" string
' test below case-insensitive, including the nameform and prefix checks.
Option Compare Text

Imports System.Data.SqlClient
Imports ClosedXML.Excel

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Item lists are cleared first so that calling this again does not stack duplicate choices or
    ''' rows.
    ''' </summary>
    Private Sub combProveedor()
        CB_30.Items.Clear()
        CB_42.Items.Clear()
        CB_33.Items.Clear()
        rLbx_2.Items.Clear()

        ' The rLb_3/Lb_3 pair sits at fixed coordinates in the top right, apart from the grid of
        ' rows below, with Lb_3 directly under its caption and just as wide.
        rLb_3.Text = av_123
        rLb_3.Top = 3
        rLb_3.Left = 394
        rLb_3.Width = 188
        rLb_3.Visible = True

        Lb_3.Top = rLb_3.Top + rLb_3.Height
        Lb_3.Left = rLb_3.Left
        Lb_3.Width = rLb_3.Width
        Lb_3.Visible = True

        rLb_14.Text = av_356
        rLb_14.Top = 60
        rLb_14.Left = 0
        rLb_14.Width = 400
        rLb_14.Visible = True

        ' Each input below its label follows this pattern: Top = label Top + label Height, with
        ' the label's Left and Width. Every pair further down repeats it.
        TB_14.Top = rLb_14.Top + rLb_14.Height
        TB_14.Left = rLb_14.Left
        TB_14.Width = rLb_14.Width
        TB_14.MaxLength = 80
        TB_14.TabIndex = 1
        TB_14.Visible = True

        rLb_1.Text = av_357
        rLb_1.Top = 60
        rLb_1.Left = rLb_14.Left + rLb_14.Width
        rLb_1.Width = 150
        rLb_1.Visible = True

        TB_1.Top = rLb_1.Top + rLb_1.Height
        ' TB_1.Left uses TB_14.Width rather than rLb_1.Left. Both equal 400 because TB_14 starts
        ' at Left 0.
        TB_1.Left = TB_14.Width
        TB_1.Width = rLb_1.Width
        TB_1.MaxLength = 13
        ' Tab order runs TB_14=1, TB_1=2, CB_30=3 (set outright), then +1 per input: TB_5=4,
        ' CB_42=5, TB_7=6 … TB_10=19, TB_37=20, TB_6=21.
        TB_1.TabIndex = TB_14.TabIndex + 1
        TB_1.Visible = True
        TB_1.TextAlign = HorizontalAlignment.Center

        rLb_30.Text = av_358
        rLb_30.Top = rLb_1.Top
        rLb_30.Left = rLb_1.Left + rLb_1.Width
        rLb_30.Width = 150
        rLb_30.Visible = True

        CB_30.Top = rLb_30.Top + rLb_30.Height
        CB_30.Left = rLb_30.Left
        CB_30.Width = rLb_30.Width
        CB_30.Items.Add(av_365)
        CB_30.Items.Add(av_366)
        ' av_365 is already in the list, so setting Text selects it as the default once the box
        ' becomes a drop-down list.
        CB_30.Text = av_365
        CB_30.DropDownStyle = ComboBoxStyle.DropDownList
        CB_30.TabIndex = 3
        CB_30.Visible = True

        rLb_5.Text = av_359
        ' A new row starts below TB_14 and its Left resets to 0. Later rows chain off the input
        ' above in the same way.
        rLb_5.Top = TB_14.Top + TB_14.Height
        rLb_5.Left = 0
        rLb_5.Width = 550
        rLb_5.Visible = True

        TB_5.Top = rLb_5.Top + rLb_5.Height
        TB_5.Left = rLb_5.Left
        TB_5.Width = rLb_5.Width
        TB_5.MaxLength = 80
        TB_5.TabIndex = CB_30.TabIndex + 1
        TB_5.Visible = True

        rLb_42.Text = av_368
        rLb_42.Top = rLb_5.Top
        rLb_42.Left = rLb_5.Left + rLb_5.Width
        rLb_42.Width = 150
        rLb_42.Visible = True

        CB_42.Top = rLb_42.Top + rLb_42.Height
        CB_42.Left = rLb_42.Left
        CB_42.Width = rLb_42.Width
        CB_42.Items.Add(av_367)
        ' The second CB_42 option reuses av_356, the same text shown as rLb_14's caption.
        CB_42.Items.Add(av_356)
        CB_42.Text = av_367
        CB_42.DropDownStyle = ComboBoxStyle.DropDownList
        CB_42.TabIndex = TB_5.TabIndex + 1
        CB_42.Visible = True

        rLb_7.Text = av_360
        rLb_7.Top = TB_5.Top + TB_5.Height
        rLb_7.Left = 0
        rLb_7.Width = 200
        rLb_7.Visible = True

        TB_7.Top = rLb_7.Top + rLb_7.Height
        TB_7.Left = rLb_7.Left
        TB_7.Width = rLb_7.Width
        TB_7.MaxLength = 25
        TB_7.TabIndex = CB_42.TabIndex + 1
        TB_7.TextAlign = HorizontalAlignment.Center
        TB_7.Visible = True

        rLb_8.Text = av_361
        rLb_8.Top = rLb_7.Top
        rLb_8.Left = rLb_7.Left + rLb_7.Width
        rLb_8.Width = 200
        rLb_8.Visible = True

        TB_8.MaxLength = 25
        TB_8.TabIndex = TB_7.TabIndex + 1
        TB_8.Top = rLb_8.Top + rLb_8.Height
        TB_8.Left = rLb_8.Left
        TB_8.Width = rLb_8.Width
        TB_8.TextAlign = HorizontalAlignment.Center
        TB_8.Visible = True

        rLb_9.Text = av_369
        rLb_9.Top = rLb_8.Top
        rLb_9.Left = rLb_8.Left + rLb_8.Width
        rLb_9.Width = 140
        rLb_9.Visible = True

        TB_9.Top = rLb_9.Top + rLb_9.Height
        TB_9.Left = rLb_9.Left
        TB_9.Width = rLb_9.Width
        TB_9.MaxLength = 20
        TB_9.TabIndex = TB_8.TabIndex + 1
        TB_9.TextAlign = HorizontalAlignment.Right
        TB_9.Visible = True

        rLb_33.Text = av_370
        rLb_33.Top = rLb_9.Top
        rLb_33.Left = rLb_9.Left + rLb_9.Width
        rLb_33.Width = 160
        rLb_33.Visible = True

        CB_33.Top = rLb_33.Top + rLb_33.Height
        CB_33.Left = rLb_33.Left
        CB_33.Width = rLb_33.Width
        CB_33.Items.Add(av_371)
        CB_33.Items.Add(av_372)
        CB_33.Items.Add(av_373)
        CB_33.Items.Add(av_374)
        CB_33.Items.Add(av_375)
        ' The empty item lets the blank Text set next stay a valid selection in DropDownList mode,
        ' so CB_33 starts with nothing chosen.
        CB_33.Items.Add("")
        CB_33.Text = ""
        CB_33.DropDownStyle = ComboBoxStyle.DropDownList
        CB_33.TabIndex = TB_9.TabIndex + 1
        CB_33.Visible = True

        rLb_38.Text = av_376
        rLb_38.Top = TB_9.Top + TB_9.Height
        rLb_38.Left = 0
        rLb_38.Width = 175
        rLb_38.Visible = True

        TB_38.Top = rLb_38.Top + rLb_38.Height
        TB_38.Left = rLb_38.Left
        TB_38.Width = rLb_38.Width
        TB_38.MaxLength = 30
        TB_38.TabIndex = CB_33.TabIndex + 1
        TB_38.Visible = True

        rLb_39.Text = av_377
        rLb_39.Top = rLb_38.Top
        rLb_39.Left = rLb_38.Left + rLb_38.Width
        rLb_39.Width = 175
        rLb_39.Visible = True

        TB_39.Top = TB_38.Top
        TB_39.Left = rLb_39.Left
        TB_39.Width = rLb_39.Width
        TB_39.MaxLength = 30
        TB_39.TabIndex = TB_38.TabIndex + 1
        TB_39.Visible = True

        rLb_40.Text = av_378
        rLb_40.Top = rLb_39.Top
        rLb_40.Left = rLb_39.Left + rLb_39.Width
        rLb_40.Width = 175
        rLb_40.Visible = True

        TB_40.Top = rLb_40.Top + rLb_40.Height
        ' TB_40.Left is taken from TB_39's right edge: 175 + 175 = 350, which equals rLb_40.Left,
        ' so the input still lines up under its label.
        TB_40.Left = TB_39.Left + TB_39.Width
        TB_40.Width = rLb_40.Width
        TB_40.MaxLength = 30
        TB_40.TabIndex = TB_39.TabIndex + 1
        TB_40.Visible = True

        rLb_41.Text = av_379
        rLb_41.Top = rLb_40.Top
        rLb_41.Left = rLb_40.Left + rLb_40.Width
        rLb_41.Width = 175
        rLb_41.Visible = True

        TB_41.Top = TB_40.Top
        TB_41.Left = rLb_41.Left
        TB_41.Width = rLb_41.Width
        TB_41.MaxLength = 30
        TB_41.TabIndex = TB_40.TabIndex + 1
        TB_41.Visible = True

        rLb_35.Text = av_380
        rLb_35.Top = TB_41.Top + TB_41.Height
        rLb_35.Left = 0
        rLb_35.Width = 175
        rLb_35.Visible = True

        TB_35.Top = rLb_35.Top + rLb_35.Height
        TB_35.Left = rLb_35.Left
        TB_35.Width = rLb_35.Width
        TB_35.MaxLength = 10
        TB_35.TabIndex = TB_41.TabIndex + 1
        TB_35.TextAlign = HorizontalAlignment.Center
        TB_35.Visible = True

        rLb_36.Text = av_381
        rLb_36.Top = rLb_35.Top
        rLb_36.Left = rLb_35.Left + rLb_35.Width
        rLb_36.Width = 175
        rLb_36.Visible = True

        TB_36.Top = TB_35.Top
        TB_36.Left = rLb_36.Left
        TB_36.Width = rLb_36.Width
        TB_36.MaxLength = 10
        TB_36.TabIndex = TB_35.TabIndex + 1
        TB_36.TextAlign = HorizontalAlignment.Center
        TB_36.Visible = True

        rLb_19.Text = av_382
        rLb_19.Top = rLb_36.Top
        rLb_19.Left = rLb_36.Left + rLb_36.Width
        rLb_19.Width = 175
        rLb_19.Visible = True

        TB_19.Top = TB_36.Top
        TB_19.Left = rLb_19.Left
        TB_19.Width = rLb_19.Width
        TB_19.MaxLength = 10
        TB_19.TabIndex = TB_36.TabIndex + 1
        TB_19.TextAlign = HorizontalAlignment.Right
        TB_19.Visible = True

        rLb_17.Text = av_363
        rLb_17.Top = TB_36.Top + TB_36.Height
        rLb_17.Left = 0
        rLb_17.Width = 175
        rLb_17.Visible = True

        TB_17.Top = rLb_17.Top + rLb_17.Height
        TB_17.Left = rLb_17.Left
        TB_17.Width = rLb_17.Width
        TB_17.MaxLength = 30
        TB_17.TabIndex = TB_19.TabIndex + 1
        TB_17.Visible = True

        rLb_16.Text = av_362
        rLb_16.Top = rLb_17.Top
        ' rLb_16.Left uses TB_17.Width (175). This matches rLb_17's right edge only because rLb_17
        ' starts at Left 0.
        rLb_16.Left = TB_17.Width
        rLb_16.Width = 525
        rLb_16.Visible = True

        TB_16.Top = TB_17.Top
        TB_16.Left = rLb_16.Left
        TB_16.Width = rLb_16.Width
        TB_16.MaxLength = 80
        TB_16.TabIndex = TB_17.TabIndex + 1
        TB_16.Visible = True

        rLb_10.Text = av_364
        rLb_10.Top = TB_17.Top + TB_17.Height
        rLb_10.Left = 0
        rLb_10.Width = 700
        rLb_10.Visible = True

        TB_10.Top = rLb_10.Top + rLb_10.Height
        TB_10.Left = rLb_10.Left
        TB_10.Width = rLb_10.Width
        TB_10.MaxLength = 150
        ' The taller TB_10 (60) pushes the rLb_37 row down by that height.
        TB_10.Height = 60
        TB_10.TabIndex = TB_16.TabIndex + 1
        TB_10.Visible = True

        rLb_37.Text = av_383
        rLb_37.Top = TB_10.Top + TB_10.Height
        rLb_37.Left = 0
        rLb_37.Width = 500
        rLb_37.Visible = True

        TB_37.Top = rLb_37.Top + rLb_37.Height
        TB_37.Left = rLb_37.Left
        TB_37.Width = rLb_37.Width
        TB_37.MaxLength = 80
        TB_37.TabIndex = TB_10.TabIndex + 1
        TB_37.Visible = True

        rLb_6.Text = av_384
        rLb_6.Top = rLb_37.Top
        rLb_6.Left = rLb_37.Left + rLb_37.Width
        rLb_6.Width = 200
        rLb_6.Visible = True

        TB_6.Top = TB_37.Top
        ' TB_6.Left = 0 + 500 = 500, the same as rLb_6.Left.
        TB_6.Left = TB_37.Left + TB_37.Width
        TB_6.Width = rLb_6.Width
        TB_6.MaxLength = 7
        TB_6.TabIndex = TB_37.TabIndex + 1
        TB_6.TextAlign = HorizontalAlignment.Right
        TB_6.Visible = True

        rLbx_2.Top = TB_37.Top + TB_37.Height
        rLbx_2.Left = 0
        rLbx_2.Width = 700
        ' The first three columns have zero width, so they are hidden but still hold values. The
        ' five visible columns total 220+200+100+50+90 = 660, inside the 700-wide list.
        rLbx_2.Columns.Add("Item", 0, HorizontalAlignment.Center)
        rLbx_2.Columns.Add("Code", 0, HorizontalAlignment.Center)
        rLbx_2.Columns.Add("Type", 0, HorizontalAlignment.Center)
        rLbx_2.Columns.Add(av_383, 220, HorizontalAlignment.Center)
        rLbx_2.Columns.Add(av_364, 200, HorizontalAlignment.Center)
        rLbx_2.Columns.Add(av_384, 100, HorizontalAlignment.Center)
        rLbx_2.Columns.Add("QTY", 50, HorizontalAlignment.Center)
        rLbx_2.Columns.Add("TOTAL", 90, HorizontalAlignment.Center)
        rLbx_2.Visible = True

        rLb_52.Text = "TOTAL"
        ' The TOTAL caption sits under the list at Left 450, and Lb_52 follows at 550 with width
        ' 150, ending at the list's right edge of 700.
        rLb_52.Top = rLbx_2.Top + rLbx_2.Height
        rLb_52.Left = 450
        rLb_52.Width = 100
        rLb_52.Visible = True

        Lb_52.Top = rLb_52.Top
        Lb_52.Left = rLb_52.Left + rLb_52.Width
        Lb_52.Width = 150
        Lb_52.Visible = True

        TB_14.Focus()
    End Sub

    Private Sub combnovedad()
        ' Both buttons depend on the same code. InStr finds "08S" anywhere in permisos, without
        ' regard to case, so any permission string containing it shows them.
        If InStr(1, permisos, "08S", CompareMethod.Text) > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "08S", CompareMethod.Text) > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If

        ' Button9 is only ever shown here, never hidden, so outside NOVEDAD mode it keeps whatever
        ' visibility it already had.
        If nameform = "NOVEDAD" Then
            Button9.Visible = True
        End If

        If nameform = "CONSECUTIVO" Then

            TB_9.Multiline = True

            ' rLb_31 takes the slot to the right of rLb_8, the same Left that combProveedor gives
            ' rLb_9. It is 20 wider than rLb_8, and CB_31 is 20 wider again.
            rLb_31.Visible = True
            rLb_31.Left = rLb_8.Left + rLb_8.Width
            rLb_31.Top = rLb_8.Top
            rLb_31.Width = rLb_8.Width + 20
            rLb_31.Text = av_432

            CB_31.Visible = True
            CB_31.Left = rLb_31.Left
            CB_31.Top = TB_8.Top
            CB_31.Width = rLb_31.Width + 20
            CB_31.DropDownStyle = ComboBoxStyle.DropDownList
        End If

        ' Clearing drops CB_30's two fixed choices from combProveedor, so in this mode CB_30 holds
        ' only labels from the settings file.
        CB_30.Items.Clear()
        CB_31.Items.Clear()
        CB_32.Items.Clear()

        ' There is one settings file per company; a code CR01 gives C:\CalvaTo\ParametrosCR01.txt.
        ' A missing file leaves the lists empty without an error.
        exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")

        If exists = True Then
            Using reader As System.IO.StreamReader = System.IO.File.OpenText(
                    "C:\CalvaTo\Parametros" & codempresa & ".txt")
                ' This first line is read but never split or matched. The loop reads a new line
                ' before each test, so matching starts at the second line.
                LineaLeida = reader.ReadLine()
                Do Until LineaLeida Is Nothing
                    LineaLeida = reader.ReadLine
                    miArray = Split(LineaLeida, ",")
                    ' Example: codempresa "CR01" and nameform "NOVEDAD" give 11 characters. The
                    ' first 19 characters of field 0 must then equal "CR01NOVEDADDLCB_30_", and
                    ' field 2 becomes the added label.
                    letras_text = Len(codempresa & nameform)
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa + nameform & "DLCB_30_" Then
                        etiqueta = miArray(2)
                        CB_30.Items.Add(etiqueta)
                        ' Text is set after each add, so the last matching line of the file is
                        ' left selected.
                        CB_30.Text = etiqueta
                        CB_32.Items.Add(etiqueta)
                        CB_32.Text = etiqueta
                        CB_31.Items.Add(etiqueta)
                        CB_31.Text = etiqueta
                    End If
                    ' DLCB_32 lines feed only CB_32, while DLCB_30 lines feed all three combos.
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa + nameform & "DLCB_32_" Then
                        etiqueta = miArray(2)
                        CB_32.Items.Add(etiqueta)
                        CB_32.Text = etiqueta
                    End If
                Loop
                reader.Close()
            End Using
            TB_14.Focus()
        End If

        If nameform = "CONSECUTIVO" Then
            ' Button13 appears only for company codes starting with "CR", in any letter case.
            If Mid(codempresa, 1, 2) = "CR" Then
                Button13.Visible = True
            End If
            ' When bandera is False, conexionppal is called before the query. Otherwise
            ' datConnection is used as it already stands.
            If bandera = False Then
                conexionppal()
            End If

            ' The query filters on @company. isnull turns NULL text columns into empty strings and
            ' the last two flags into 'N', so every cell gets a non-null value.
            Sql.CommandText = "SELECT [TIP_CONS],[DESDE#],[HASTA#],[RESOLUCION],[#COPIAS],[IVA],[SEL], " &
                "[VIGENCIA],isnull([TEXTO1],''),isnull([TEXTO2],''),isnull([TEXTO3],''),isnull([TITULO],''), " &
                "ISNULL([NEIFRA],''), IsNull(HAB_CysaRio, 'N'),IsNull(CONTABILIDAD, 'N') from cr_table30 WHERE COMPANY = @company"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                Do While recSet.Read = True

                    ' The first cell is a running number taken from the current row count, so rows
                    ' read from the table show 1, 2, 3 … in read order.
                    Dim lm = New ListViewItem(rLbx_2.Items.Count + 1)
                    lm.SubItems.Add(recSet(0))
                    lm.SubItems.Add(recSet(1))
                    lm.SubItems.Add(recSet(2))
                    lm.SubItems.Add(recSet(3))
                    lm.SubItems.Add(recSet(4))
                    lm.SubItems.Add(recSet(5))

                    ' SEL "0" shows as "N" and "1" as "S". Any other value adds no cell here, so
                    ' later values land one column earlier.
                    If recSet(6) = "0" Then
                        lm.SubItems.Add("N")
                    ElseIf recSet(6) = "1" Then
                        lm.SubItems.Add("S")
                    End If
                    lm.SubItems.Add(recSet(7))
                    lm.SubItems.Add(recSet(8))
                    lm.SubItems.Add(recSet(9))
                    lm.SubItems.Add(recSet(10))
                    lm.SubItems.Add(recSet(11))
                    lm.SubItems.Add(recSet(12))
                    ' HAB_CysaRio is not added to the list; it only raises solicita_correo.
                    If recSet(13) = "S" Then
                        solicita_correo = "S"
                    End If
                    lm.SubItems.Add(recSet(14))
                    rLbx_2.Items.Add(lm)
                Loop
            End If
            ' The reader is closed before the connection. Clearing the parameters lets the shared
            ' Sql command take a fresh @company on its next use.
            recSet.Close()
            Sql.Parameters.Clear()
            datConnection.Close()

            ' Button11 and Button12 get their captions and become visible only in CONSECUTIVO
            ' mode.
            Button11.Visible = True
            Button12.Visible = True
            Button11.Text = av_304
            Button12.Text = av_305
        End If

        ' TB_25's visibility is set outside this method. When it is showing, rLb_25/TB_25 move
        ' onto the rLb_10/TB_10 row, and CB_46, TB_48 and TB_49 stack in a 200-wide column to the
        ' right of TB_25.
        If TB_25.Visible = True Then
            rLb_25.Top = rLb_10.Top
            TB_25.Top = TB_10.Top

            rLb_46.Width = 200
            rLb_46.Visible = True
            rLb_46.Text = av_296
            rLb_46.Left = rLb_25.Left + rLb_25.Width
            rLb_46.Top = rLb_25.Top

            CB_46.Visible = True
            CB_46.Left = TB_25.Left + TB_25.Width
            CB_46.Top = TB_25.Top
            CB_46.Width = 200
            CB_46.Items.Add(av_294)
            CB_46.Items.Add(av_295)
            CB_46.Items.Add(av_327)
            ' A blank Text means no option is preselected. The style is not changed here, so CB_46
            ' keeps whatever DropDownStyle it already had.
            CB_46.Text = ""

            rLb_48.Width = 200
            rLb_48.Visible = True
            rLb_48.Text = av_321
            rLb_48.Left = CB_46.Left
            rLb_48.Top = CB_46.Top + CB_46.Height

            TB_48.Visible = True
            TB_48.Left = CB_46.Left
            TB_48.Top = rLb_48.Top + rLb_48.Height
            TB_48.Width = 200

            rLb_49.Width = 200
            rLb_49.Visible = True
            rLb_49.Text = av_322
            rLb_49.Left = TB_48.Left
            rLb_49.Top = TB_48.Top + TB_48.Height

            TB_49.Visible = True
            TB_49.Left = TB_48.Left
            TB_49.Top = rLb_49.Top + rLb_49.Height
            TB_49.Width = 200

            rLb_50.Width = 150
            rLb_50.Visible = True
            rLb_50.Text = av_340
            ' rLb_50 and TB_50 start at the right edge of rLb_9 and TB_9, and rLb_51 and TB_51
            ' follow 150 further right.
            rLb_50.Left = rLb_9.Left + rLb_9.Width
            rLb_50.Top = rLb_9.Top

            TB_50.Visible = True
            TB_50.Left = TB_9.Left + TB_9.Width
            TB_50.Top = TB_9.Top
            TB_50.Width = 150

            rLb_51.Width = 150
            rLb_51.Visible = True
            rLb_51.Text = av_341
            rLb_51.Left = rLb_50.Left + rLb_50.Width
            rLb_51.Top = rLb_50.Top

            TB_51.Visible = True
            TB_51.Left = TB_50.Left + TB_50.Width
            TB_51.Top = TB_50.Top
            TB_51.Width = 150
        End If
    End Sub

End Class
