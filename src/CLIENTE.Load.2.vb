' Builds the CLIENTE form's fields at load time from a comma-separated parameters file for each
' company, with layouts fixed in code for the PARAMETRO and CUENTA screens. CLIENTE_Load styles
' and shows each prefixed control whose file key is codempresa + nameform + control name. It then
' sets button tooltips and today's date, calls the one comb routine that nameform selects, and
' adds list columns from CLV2_ lines. combCuenta places its controls in code, and combBanco fills
' CB_30 from DLCB_30_ lines of the same file. Option Compare Text makes every string comparison
' here case-insensitive, including the key matches and the nameform tests.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' nameform must be set before the form loads, and codempresa selects which parameters file is
    ''' read. The comb routines run after the layout pass, so any property they set replaces the
    ''' value the file gave.
    ''' </summary>
    Private Sub CLIENTE_Load(sender As Object, e As EventArgs)
        ' PARAMETRO uses a fixed row of three label and text box pairs at Left 0, 200 and 400,
        ' each 200 wide with centered text, and reads no file for that layout.
        If nameform = "PARAMETRO" Then
            rLb_1.Visible = True
            rLb_1.Left = 0
            rLb_1.Width = 200
            rLb_1.TextAlign = ContentAlignment.MiddleCenter
            rLb_1.Text = av_291

            rLb_5.Visible = True
            rLb_5.Left = 200
            rLb_5.Width = 200
            rLb_5.TextAlign = ContentAlignment.MiddleCenter
            rLb_5.Text = av_292

            rLb_6.Visible = True
            rLb_6.Left = 400
            rLb_6.Width = 200
            rLb_6.TextAlign = ContentAlignment.MiddleCenter
            rLb_6.Text = av_293

            TB_1.Visible = True
            TB_1.Left = 0
            TB_1.Width = 200
            TB_1.TextAlign = HorizontalAlignment.Center

            TB_5.Visible = True
            TB_5.Left = 200
            TB_5.Width = 200
            TB_5.TextAlign = HorizontalAlignment.Center

            TB_6.Visible = True
            TB_6.Left = 400
            TB_6.Width = 200
            TB_6.TextAlign = HorizontalAlignment.Center

        Else
            ' For PROVEEDOR and CUENTA the inner test fails for every control, so nothing is
            ' styled here and their layout is left to the routines called further down.
            For Each Var In Me.Controls
                If nameform <> "PROVEEDOR" AndAlso nameform <> "CUENTA" Then
                    ' Only labels, combo boxes, text boxes and rLbx_ or rChB_ controls can be
                    ' configured; Mid is 1-based, so these compare the leading characters of the
                    ' name.
                    If Mid(Var.Name, 1, 4) = "rLb_" Or Mid(Var.Name, 1, 3) = "CB_" Or Mid(Var.Name, 1, 3) = "TB_" Or
                    Mid(Var.Name, 1, 3) = "Lb_" Or Mid(Var.Name, 1, 5) = "rLbx_" Or Mid(Var.Name, 1, 5) = "rChB_" Then
                        ' The whole parameters file is opened and scanned once for each matching
                        ' control, so a screen with n configurable controls reads it n times.
                        exists = System.IO.File.Exists("C:\CalvaTo\Parametros" + codempresa + ".txt")
                        If exists = True Then
                            Using sr As System.IO.StreamReader = System.IO.File.OpenText("C:\CalvaTo\Parametros" + codempresa + ".txt")
                                ' The first line is read before the loop and never matched. Each
                                ' pass then reads and processes the next line, including the read
                                ' that returns Nothing, and the loop test only ends it after that.
                                LineaLeida = sr.ReadLine()
                                Do Until LineaLeida Is Nothing
                                    LineaLeida = sr.ReadLine
                                    ' Fields are split on commas with no quoting, so a label or
                                    ' help text cannot contain a comma; field 0 is the key, and
                                    ' fields 1 and 13 are not read here.
                                    miArray = Split(LineaLeida, ",")
                                    control_name = miArray(0)
                                    ' Example: company 01, screen USUARIOS and control TB_5 match
                                    ' only the key 01USUARIOSTB_5, in any letter case. A matching
                                    ' line needs at least 16 fields, because index 15 is read.
                                    If codempresa + nameform + Var.Name = miArray(0) Then
                                        etiqueta = miArray(2)
                                        alto = miArray(3)
                                        izquierda = miArray(4)
                                        arriba = miArray(5)
                                        ancho = miArray(6)
                                        max_caract = miArray(7)
                                        tam_letra = miArray(8)
                                        tip_font = miArray(9)
                                        align_c = miArray(10)
                                        color_text = miArray(11)
                                        color_back = miArray(12)
                                        index_c = miArray(14)
                                        texthelp = miArray(15)

                                        ' Fields 3 to 6 give height, left, top and width, and
                                        ' field 8 gives the font size, so they must hold numeric
                                        ' text; field 9 is a font family name.
                                        Var.Location = New Point(izquierda, CInt(arriba))
                                        Var.Size = New Point(ancho, alto)
                                        Var.Text = etiqueta
                                        Var.Font = New Font(tip_font, CSng(tam_letra))
                                        ' The character limit in field 7 is applied only to combo
                                        ' boxes and text boxes.
                                        If Mid(Var.Name, 1, 3) = "CB_" Or Mid(Var.Name, 1, 3) = "TB_" Then
                                            Var.MaxLength = max_caract
                                        End If

                                        ' Alignment code in field 10: 1 is left, 2 is centered,
                                        ' and any other value, blank included, is right. Labels
                                        ' take ContentAlignment, text boxes take
                                        ' HorizontalAlignment, and other prefixes keep their
                                        ' alignment.
                                        If Mid(Var.Name, 1, 4) = "rLb_" Or Mid(Var.Name, 1, 3) = "Lb_" Then
                                            If align_c = ("1") Then
                                                Var.TextAlign = ContentAlignment.MiddleLeft
                                            ElseIf align_c = ("2") Then
                                                Var.TextAlign = ContentAlignment.MiddleCenter
                                            Else
                                                Var.TextAlign = ContentAlignment.MiddleRight
                                            End If
                                        ElseIf Mid(Var.Name, 1, 3) = "TB_" Then
                                            If align_c = ("1") Then
                                                Var.TextAlign = HorizontalAlignment.Left
                                            ElseIf align_c = ("2") Then
                                                Var.TextAlign = HorizontalAlignment.Center
                                            Else
                                                Var.TextAlign = HorizontalAlignment.Right
                                            End If
                                        End If

                                        ' Colors are color names resolved with Color.FromName. The
                                        ' value Transp leaves the back color unchanged, while the
                                        ' fore color is always applied.
                                        If color_back <> "Transp" Then
                                            Var.BackColor = Color.FromName(color_back)

                                        End If
                                        Var.ForeColor = Color.FromName(color_text)

                                        ' Field 14 sets the tab order and field 15 the tooltip,
                                        ' where N or an empty value means no tooltip. Only matched
                                        ' controls are made visible here, so the others keep their
                                        ' designer visibility.
                                        Var.TabIndex = index_c
                                        ToolTip1.IsBalloon = True
                                        If texthelp = "N" Or texthelp = "" Then
                                        Else
                                            ToolTip1.SetToolTip(CType(Var, Control), texthelp)
                                        End If
                                        Var.Visible = True
                                    End If
                                Loop
                                sr.Close()
                            End Using
                        End If
                    End If
                End If
            Next
        End If
        ' These button tooltips and the date in Lb_3 are set for every screen, after the layout
        ' pass.
        Me.ToolTip1.SetToolTip(Me.Button1, av_46)
        Me.ToolTip1.SetToolTip(Me.Button2, av_47)
        Me.ToolTip1.SetToolTip(Me.Button3, av_48)
        Me.ToolTip1.SetToolTip(Me.Button4, av_49)
        Me.ToolTip1.SetToolTip(Me.Button10, av_50)
        Me.ToolTip1.SetToolTip(Me.Button5, av_51)
        Lb_3.Text = Date.Today
        ' One fill routine runs for each screen name: NOVEDAD and CONSECUTIVO share combnovedad,
        ' and any other name runs none.
        If nameform = "PARAMETRO" Then
            combParametro()
        ElseIf nameform = "USUARIOS" Then
            combcliente()
        ElseIf nameform = "NOVEDAD" Or nameform = "CONSECUTIVO" Then
            combnovedad()
        ElseIf nameform = "BANCO" Then
            combBanco()
        ElseIf nameform = "PROVEEDOR" Then
            combProveedor()
        ElseIf nameform = "CUENTA" Then
            combCuenta()
        End If

        ' Columns are read from the file only when rLbx_2 is already visible, for example after a
        ' matching rLbx_2 line in the layout pass.
        If nameform <> "PROVEEDOR" AndAlso nameform <> "CUENTA" Then

            If rLbx_2.Visible Then
                exists = System.IO.File.Exists("C:\CalvaTo\Parametros" + codempresa + ".txt")
                If exists = True Then
                    Using sr As System.IO.StreamReader = System.IO.File.OpenText("C:\CalvaTo\Parametros" + codempresa + ".txt")
                        LineaLeida = sr.ReadLine()
                        Do Until LineaLeida Is Nothing
                            LineaLeida = sr.ReadLine
                            miArray = Split(LineaLeida, ",")
                            ' Example: with company 01 and screen BANCO, letras_text is 7, so the
                            ' first 12 characters must equal 01BANCOCLV2_. Each matching line adds
                            ' one column in file order, taking its heading from field 2, its width
                            ' from field 6 and its alignment code from field 10.
                            letras_text = Len(codempresa + nameform)
                            If Mid(miArray(0), 1, letras_text + 5) = codempresa + nameform + "CLV2_" And rLbx_2.Visible = True Then
                                etiqueta = miArray(2)
                                arriba = miArray(10)
                                ancho = miArray(6)
                                ' arriba is reused to hold the alignment: 1 maps to left, 2 to
                                ' center and anything else to right, and the numeric value is cast
                                ' back to HorizontalAlignment when the column is added.
                                If arriba = 1 Then
                                    arriba = HorizontalAlignment.Left
                                ElseIf arriba = 2 Then
                                    arriba = HorizontalAlignment.Center
                                Else
                                    arriba = HorizontalAlignment.Right
                                End If
                                rLbx_2.Columns.Add(CStr(etiqueta), ancho, CType(CInt(arriba), HorizontalAlignment))
                            End If
                        Loop
                        ' CONSECUTIVO gets two fixed 100-pixel columns after the columns defined
                        ' in the file.
                        If nameform = "CONSECUTIVO" Then
                            rLbx_2.Columns.Add(av_435, 100, HorizontalAlignment.Left)
                            rLbx_2.Columns.Add(av_432, 100, HorizontalAlignment.Center)
                        End If

                        sr.Close()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lays out the CUENTA screen in code, since the file pass skips this screen. Each field sits
    ''' under its label at the label's Top plus Height and takes the label's Left and Width, so
    ''' moving or resizing a label moves its field. Both combo lists are cleared first, so a
    ''' repeated call does not duplicate their items.
    ''' </summary>
    Private Sub combCuenta()
        CB_30.Items.Clear()
        CB_42.Items.Clear()
        rLb_3.Text = av_123
        rLb_3.Top = 3
        ' The date block sits at Left 512, to the right of the code field, which spans 260 to 410.
        rLb_3.Left = 384 + 128
        rLb_3.Width = 188
        rLb_3.Visible = True
        Lb_3.Top = rLb_3.Top + rLb_3.Height
        Lb_3.Left = rLb_3.Left
        Lb_3.Width = rLb_3.Width
        Lb_3.Visible = True

        rLb_1.Text = av_390
        rLb_1.Top = 3
        rLb_1.Left = 260
        rLb_1.Width = 150
        rLb_1.Visible = True
        Me.ToolTip1.SetToolTip(Me.rLb_1, av_391)
        TB_1.Top = rLb_1.Top + rLb_1.Height
        TB_1.Left = rLb_1.Left
        TB_1.Width = rLb_1.Width
        ' The code field accepts at most 13 characters and comes first in tab order.
        TB_1.MaxLength = 13
        TB_1.TabIndex = 0
        TB_1.TextAlign = HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TB_1, av_391)
        TB_1.Visible = True

        rLb_14.Text = av_389
        rLb_14.Top = 60
        rLb_14.Left = 0
        rLb_14.Width = 550
        rLb_14.Visible = True
        TB_14.Top = rLb_14.Top + rLb_14.Height
        TB_14.Left = rLb_14.Left
        TB_14.Width = rLb_14.Width
        TB_14.MaxLength = 80
        TB_14.TabIndex = 1
        TB_14.Visible = True

        rLb_30.Text = av_358
        rLb_30.Top = rLb_14.Top
        rLb_30.Left = rLb_14.Left + rLb_14.Width
        rLb_30.Width = 150
        rLb_30.Visible = True
        CB_30.Top = rLb_30.Top + rLb_30.Height
        CB_30.Left = rLb_30.Left
        CB_30.Width = rLb_30.Width
        CB_30.Items.Add(av_365)
        CB_30.Items.Add(av_366)
        ' CB_30 starts on its first item and CB_42 on its second, and DropDownList limits each to
        ' its two items.
        CB_30.Text = av_365
        CB_30.DropDownStyle = ComboBoxStyle.DropDownList
        CB_30.TabIndex = 3
        CB_30.Visible = True

        rLb_5.Text = av_388
        rLb_5.Top = TB_14.Top + TB_14.Height
        rLb_5.Left = 0
        rLb_5.Width = 550
        rLb_5.Visible = True
        TB_5.Top = rLb_5.Top + rLb_5.Height
        TB_5.Left = rLb_5.Left
        TB_5.Width = rLb_5.Width
        TB_5.MaxLength = 10
        ' Tab order runs TB_1 0, TB_14 1, CB_30 3, then each next field one higher: TB_5 4, CB_42
        ' 5, TB_10 6.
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
        CB_42.Items.Add(av_386)
        CB_42.Items.Add(av_387)
        CB_42.Text = av_387
        CB_42.DropDownStyle = ComboBoxStyle.DropDownList
        CB_42.TabIndex = TB_5.TabIndex + 1
        CB_42.Visible = True

        rLb_10.Text = av_364
        ' The notes field spans 700 pixels under the two 550-pixel rows and is given a height of
        ' 60 for up to 150 characters.
        rLb_10.Top = TB_5.Top + TB_5.Height
        rLb_10.Left = 0
        rLb_10.Width = 700
        rLb_10.Visible = True
        TB_10.Top = rLb_10.Top + rLb_10.Height
        TB_10.Left = rLb_10.Left
        TB_10.Width = rLb_10.Width
        TB_10.MaxLength = 150
        TB_10.Height = 60
        TB_10.TabIndex = CB_42.TabIndex + 1
        TB_10.Visible = True
        TB_14.Focus()
    End Sub

    ''' <summary>
    ''' Fills CB_30 for the BANCO screen from the parameters file, skipping its first line as the
    ''' load routine does. Each later line whose key starts with codempresa + nameform + DLCB_30_
    ''' adds its field 2 as an item, in file order.
    ''' </summary>
    Private Sub combBanco()
        CB_30.Items.Clear()

        exists = System.IO.File.Exists("C:\CalvaTo\Parametros" + codempresa + ".txt")
        If exists = True Then
            Using sr As System.IO.StreamReader = System.IO.File.OpenText("C:\CalvaTo\Parametros" + codempresa + ".txt")
                LineaLeida = sr.ReadLine()
                Do Until LineaLeida Is Nothing
                    LineaLeida = sr.ReadLine
                    miArray = Split(LineaLeida, ",")
                    letras_text = Len(codempresa + nameform)
                    ' Example: company 01 and screen BANCO give letras_text 7, so the first 15
                    ' characters are compared with 01BANCODLCB_30_.
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa + nameform + "DLCB_30_" Then
                        etiqueta = miArray(2)
                        CB_30.Items.Add(etiqueta)
                        ' Text is set on every match, so the last item found is the one shown;
                        ' with no matching lines the list stays empty.
                        CB_30.Text = etiqueta
                    End If
                Loop
                sr.Close()
            End Using
            ' Focus moves to TB_1 only when the file exists.
            TB_1.Focus()
        End If
    End Sub

End Class
