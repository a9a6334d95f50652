' Lays out the form's controls from a per-company comma-separated parameter file, sets button
' tooltips, runs a setup routine chosen by the mode string nameform, then adds list columns from
' the same file. In invoice mode with a local server enabled, it also sends every locally stored
' invoice through sic_off_line and deletes each local row that call reports as handled. State
' passes through shared variables such as codempresa, nameform, etiqueta and arriba. The order
' matters: the layout pass can make rLbx_1 and rLbx_2 visible, and the column pass only runs for
' lists that are visible by then. Option Compare Text makes every string comparison below
' case-insensitive, including the mode checks and control-name prefixes.
Option Compare Text

Imports System.IO

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub PEDIDO_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' In AJUSTE_ANE mode no control is repositioned from the file, so the designer layout
        ' stays and only combANE runs later.
        If nameform <> "AJUSTE_ANE" Then
            ' Only direct children of the form are visited; controls inside containers are not.
            ' Because c is typed Object, properties such as MaxLength and TextAlign are resolved
            ' at run time.
            For Each c As Object In Me.Controls
                If Mid(c.Name, 1, 4) = "rLb_" Or Mid(c.Name, 1, 3) = "CB_" Or Mid(c.Name, 1, 3) = "TB_" Or Mid(c.Name, 1, 3) = "Lb_" Or Mid(c.Name, 1, 5) = "rLbx_" Or Mid(c.Name, 1, 5) = "rChB_" Then
                    ' The file is checked and re-read from the start for each control with a
                    ' matching prefix, so it is scanned once per such control.
                    exists = File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
                    If exists Then 'SI EXISTE
                        Using sr As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                            ' This first read is discarded, because the loop reads again before
                            ' testing, so the file's first line is never matched. On the last pass
                            ' ReadLine returns Nothing, and Split yields a single empty field that
                            ' matches no key.
                            LineaLeida = sr.ReadLine
                            Do While LineaLeida IsNot Nothing
                                LineaLeida = sr.ReadLine
                                ' Each row is one record; field 0 is the key, fields 2–12 and
                                ' 14–15 are used here. A field value cannot itself contain a
                                ' comma.
                                miArray = Split(LineaLeida, ",")
                                control_name = miArray(0)
                                ' The key is company code, mode and control name run together; for
                                ' example, company "01", mode "PEDIDO" and control "TB_5" match
                                ' key "01PEDIDOTB_5". If several rows match, each is applied in
                                ' turn and the last one wins.
                                If codempresa + nameform + c.Name = miArray(0) Then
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
                                    ' The numeric fields are converted implicitly from text, so a
                                    ' non-numeric value in fields 3–8 or 14 throws here or below.
                                    ' Left and top come from fields 4 and 5; width and height come
                                    ' from fields 6 and 3.
                                    c.Location = New Point(izquierda, arriba)
                                    c.Size = New Point(ancho, alto)
                                    c.Text = etiqueta
                                    c.Font = New Font(tip_font, tam_letra)
                                    ' The text read for CB_39 is also kept in tip_consec for use
                                    ' outside this handler.
                                    If c.Name = "CB_39" Then
                                        'CONSECUTIVO
                                        tip_consec = etiqueta
                                    End If
                                    ' Only CB_ and TB_ controls get a length limit from field 7.
                                    If Mid(c.Name, 1, 3) = "CB_" Or Mid(c.Name, 1, 3) = "TB_" Then
                                        c.MaxLength = max_caract
                                    End If
                                    ' Field 10 is an alignment code: "1" means left, "2" means
                                    ' centre, and any other value means right. Labels take a
                                    ' vertically centred ContentAlignment, text boxes take a
                                    ' HorizontalAlignment, and rLbx_ and rChB_ controls keep their
                                    ' own alignment.
                                    If Mid(c.Name, 1, 4) = "rLb_" Or Mid(c.Name, 1, 3) = "Lb_" Then
                                        If align_c = "1" Then
                                            c.TextAlign = ContentAlignment.MiddleLeft
                                        ElseIf align_c = "2" Then
                                            c.TextAlign = ContentAlignment.MiddleCenter
                                        Else
                                            c.TextAlign = ContentAlignment.MiddleRight
                                        End If
                                    ElseIf Mid(c.Name, 1, 3) = "TB_" Then
                                        If align_c = "1" Then
                                            c.TextAlign = HorizontalAlignment.Left
                                        ElseIf align_c = "2" Then
                                            c.TextAlign = HorizontalAlignment.Center
                                        Else
                                            c.TextAlign = HorizontalAlignment.Right
                                        End If
                                    End If
                                    ' The value "Transp" in field 12 leaves the control's existing
                                    ' back colour untouched; any other value is looked up as a
                                    ' colour name.
                                    If color_back <> "Transp" Then
                                        c.BackColor = Color.FromName(color_back)
                                    End If
                                    c.ForeColor = Color.FromName(color_text)
                                    c.TabIndex = index_c
                                    ToolTip1.IsBalloon = True
                                    ' In field 15, "N" or empty means no tooltip and "BLOQUEO"
                                    ' disables the control; any other text becomes the tooltip.
                                    If Not (texthelp = "N" Or texthelp = "") Then
                                        If texthelp = "BLOQUEO" Then
                                            c.Enabled = False
                                        Else
                                            ToolTip1.SetToolTip(c, texthelp)
                                        End If
                                    End If
                                    ' Only controls with a matching row are forced visible. Any
                                    ' other control keeps its designer visibility, which is what
                                    ' the column pass below tests.
                                    c.Visible = True
                                End If
                            Loop
                            sr.Close()
                        End Using
                    End If
                End If
            Next
        End If

        ' These button tooltips are set in every mode, including AJUSTE_ANE.
        ToolTip1.SetToolTip(Button1, av_46)
        ToolTip1.SetToolTip(Button2, av_47)
        ToolTip1.SetToolTip(Button3, av_48)
        ToolTip1.SetToolTip(Button4, av_49)
        ToolTip1.SetToolTip(Button10, av_50)
        ToolTip1.SetToolTip(Button5, av_51)

        ' This runs after the layout pass, so it overrides any text the file gave Lb_3.
        Lb_3.Text = Date.Today

        ' Each mode runs its own setup routine; a mode not listed here gets none. The
        ' cross-payment modes only disable rLb_5 and TB_5, which overrides any enabling the layout
        ' pass did.
        If nameform = "FACTURA" Then
            combFra()
            ' Agenda data is loaded only after combFra has prepared the invoice form.
            If from_agenda = "S" Then
                traerdatos_agenda()
            End If

        ElseIf nameform = "COBRO" Or nameform = "ANTICIPO_CL" Then
            combCobro()

        ElseIf nameform = "NC" Or nameform = "NDE" Then
            combNC()

        ElseIf nameform = "ASIGNNOV" Then
            combAsigN()

        ElseIf nameform = "GESTION" Then
            combGest()

        ElseIf nameform = "GASTO" Then
            combGasto()

        ElseIf nameform = "COMPRA" Then
            combCompra()

        ElseIf nameform = "NUEVO_GASTO" Then
            combNuevoGasto()

        ElseIf nameform = "AJUSTE_ANE" Then
            combANE()

        ElseIf nameform = "O_COMPRA" Then
            combO_Compra()

        ElseIf nameform = "ND" Then
            combND()

        ElseIf nameform = "AJUSTE" Then
            combAjuste()

        ElseIf nameform = "PAGO" Or nameform = "PAGO2" Or nameform = "ANTICIPO_PV" Then
            combPago()

        ElseIf nameform = "TRASLADO" Then
            combTrasl()

        ElseIf nameform = "PEDIDO" Then
            combPedido()
            TB_16.Focus()

        ElseIf nameform = "CRUCE_CL" Then
            rLb_5.Enabled = False
            TB_5.Enabled = False

        ElseIf nameform = "CRUCE_PV" Then
            rLb_5.Enabled = False
            TB_5.Enabled = False

        ElseIf nameform = "PRESTAMO" Then
            combPrestamo()

        ElseIf nameform = "PAGOPRESTAMO" Then
            combPagoPrestamo()

        ElseIf nameform = "TRASLADO_C_B" Then
            combTrasCajaBanco()

        End If


        ' NUEVO_GASTO always receives rLbx_2 columns, even when that list is hidden.
        If rLbx_1.Visible Or rLbx_2.Visible Or nameform = "NUEVO_GASTO" Then
            exists = File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
            If exists Then 'SI EXISTE
                Using sr As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                    LineaLeida = sr.ReadLine
                    Do While LineaLeida IsNot Nothing
                        LineaLeida = sr.ReadLine
                        miArray = Split(LineaLeida, ",")
                        ' The column key is company plus mode plus "CLV1_" or "CLV2_". With
                        ' company "01" and mode "FACTURA", letras_text is 9, and the first 14
                        ' characters are compared with "01FACTURACLV1_".
                        letras_text = Len(codempresa & nameform)
                        If Mid(miArray(0), 1, letras_text + 5) = codempresa & nameform + "CLV1_" And rLbx_1.Visible Then
                            etiqueta = miArray(2)
                            ' arriba is reused here to hold the column's alignment code from field
                            ' 10, mapped the same way as the controls: 1 is left, 2 is centre,
                            ' anything else is right.
                            arriba = miArray(10) 'Alineación del texto en Columna
                            ancho = miArray(6)
                            If arriba = 1 Then
                                arriba = HorizontalAlignment.Left
                            ElseIf arriba = 2 Then
                                arriba = HorizontalAlignment.Center
                            Else
                                arriba = HorizontalAlignment.Right
                            End If
                            ' Columns are added in file order, with the header from field 2 and
                            ' the width from field 6.
                            rLbx_1.Columns.Add(CStr(etiqueta), ancho, CType(arriba, HorizontalAlignment))
                        ElseIf Mid(miArray(0), 1, letras_text + 5) = codempresa & nameform + "CLV2_" And (rLbx_2.Visible Or nameform = "NUEVO_GASTO") Then
                            etiqueta = miArray(2)
                            arriba = miArray(10) 'Alineación del texto en Columna
                            ancho = miArray(6)
                            If arriba = 1 Then
                                arriba = HorizontalAlignment.Left
                            ElseIf arriba = 2 Then
                                arriba = HorizontalAlignment.Center
                            Else
                                arriba = HorizontalAlignment.Right
                            End If
                            rLbx_2.Columns.Add(CStr(etiqueta), ancho, CType(arriba, HorizontalAlignment))
                        End If
                    Loop
                    ' This trailing column of width 70 uses whatever alignment arriba holds after
                    ' the loop. That is the last matched CLV row's alignment, or a leftover value
                    ' if no row matched. It is only added when the parameter file exists.
                    If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Then
                        rLbx_2.Columns.Add(av_336, 70, CType(arriba, HorizontalAlignment)) 'COLUMNA GRANDE
                    End If
                    sr.Close()
                End Using
            End If
        End If
        Color_Textbox()

        '----------------------------------- BAJAR DATOS DE FACTURA DE LOS QUE FALTEN -------------------------
        If nameform = "FACTURA" And hab_server_local = "S" And ing_solo_local <> "S" Then
            ' The title is saved because the progress display below overwrites Me.Text, and it is
            ' restored at the end.
            titulo = Me.Text
            Cursor = Cursors.WaitCursor
            ' n starts at 1 so the progress maths has a nonzero divisor even if the count read
            ' finds no row.
            Dim i As Integer = 1, n As Integer = 1
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
            datConnection3.Open()
            Try
            ' The row count is read first so the progress bar maximum and percentages can be set
            ' before the rows are streamed.
            Sql3.CommandText = "Select count(DOCUMENT) FROM cr_table7 where Company = @company"
            Sql3.Parameters.Clear()
            Sql3.Parameters.AddWithValue("@company", codempresa)
            recSet3 = Sql3.ExecuteReader
            If recSet3.HasRows Then
                recSet3.Read()
                n = recSet3(0)
            End If
            recSet3.Close()

            If n > 0 Then
                ' The column order is fixed by position: indexes 0–20 feed sic_off_line, and index
                ' 21 (DOCUMENT) keys the delete. The timestamps are built as "yyyyMMdd HH:mm", and
                ' a missing annul or modify time falls back to NOW.
                Sql3.CommandText = "Select A.TOTAL_FACT, A.[OBSERV], A.VENDEDOR, A.[FORMA_PAGO], A.[CAMPO1], A.[CAMPO2], A.[VALT2], A.TIP_CONS, A.CLIENTE, A.FECHA_FRA, A.[VALT1], A.DCTO, A.DOC_COMP, IsNull(A.[ANNUL], ''), IsNull(A.[CAUSE_ANNUL], ''), CONVERT(nvarchar(8), A.[NOW], 112) + ' ' + CONVERT(nvarchar(5), A.[NOW], 108), CONVERT(nvarchar(8), IsNull(A.[NOW_ANNUL], A.[NOW]), 112) + ' ' + CONVERT(nvarchar(5), IsNull(A.[NOW_ANNUL], A.[NOW]), 108), IsNull(A.[USER_ANNUL], ''), CONVERT(nvarchar(8), IsNull(A.[NOW_MODIFI], A.[NOW]), 112) + ' ' + CONVERT(nvarchar(5), IsNull(A.[NOW_MODIFI], A.[NOW]), 108), IsNull(A.USER_MODIFIC, ''), A.CadenaFra, A.DOCUMENT from [cr_table7] A WHERE A.Company = @company"
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                ' Clearing the parameters after ExecuteReader does not affect the reader, which
                ' was already run with @company bound.
                Sql3.Parameters.Clear()
                If recSet3.HasRows Then
                    ProgressBar1.Visible = True
                    ProgressBar1.Maximum = n
                    ProgressBar1.Value = 0
                    ' This message blocks until the user closes it, before any row is sent.
                    MessageBox.Show("Se cargaran los datos a la nube")
                    Do While (recSet3.Read())
                        i = i + 1
                        ' i is incremented before use, so the first row gives i=2. With n=4, the
                        ' bar shows 1, 2, 3, 4, clamped at n.
                        ProgressBar1.Value = Math.Min(i - 1, n)
                        ' The title shows av_273, a percentage, and a bar that grows in 10% steps.
                        ' With n=4, the first row gives i/n=0.5 and shows "50%". Once i/n reaches
                        ' 1 or more, no branch matches and the previous title stays.
                        If (i / n) < 0.1 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% |||||-----------------------------------"
                        ElseIf (i / n) < 0.2 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% ||||||||||------------------------------"
                        ElseIf (i / n) < 0.3 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% |||||||||||||||-------------------------"
                        ElseIf (i / n) < 0.4 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% ||||||||||||||||||||--------------------"
                        ElseIf (i / n) < 0.5 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% |||||||||||||||||||||||||---------------"
                        ElseIf (i / n) < 0.6 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% ||||||||||||||||||||||||||||||----------"
                        ElseIf (i / n) < 0.7 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% |||||||||||||||||||||||||||||||||||-----"
                        ElseIf (i / n) < 0.8 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||"
                        ElseIf (i / n) < 0.9 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% |||||||||||||||||||||||||||||||||||||||||||||"
                        ElseIf (i / n) < 1 Then
                            Me.Text = av_273 & FormatNumber(((i / n) * 100), 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||||||||||||"
                        End If
                        pagtotal = recSet3(0)
                        val2 = recSet3(6)
                        fecha_pago = recSet3(9)
                        porc_iva = recSet3(10)
                        val10_dcto = recSet3(11)
                        ' The local row is deleted only when sic_off_line returns more than zero.
                        ' Rows with zero or a negative result stay in cr_table7 and are sent again
                        ' on a later load.
                        If sic_off_line(codempresa, pagtotal.ToString, recSet3(1).ToString, "S", recSet3(2).ToString,
                                         recSet3(3).ToString, recSet3(4).ToString, recSet3(5).ToString, val2.ToString, "GARVIRO1813",
                                         recSet3(7).ToString, recSet3(8).ToString, Format(fecha_pago, "yyyyMMdd"), porc_iva.ToString, val10_dcto.ToString,
                                         recSet3(12).ToString, recSet3(13).ToString, recSet3(14).ToString, recSet3(15).ToString, recSet3(16).ToString,
                                         recSet3(17).ToString, recSet3(18).ToString, recSet3(19).ToString, recSet3(20).ToString) > 0 Then
                            ' A second connection is opened for each delete because the reader on
                            ' datConnection3 is still open during the loop.
                            datConnection4.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                            datConnection4.Open()
                            Sql4.CommandText = "Delete from cr_table7 where COMPANY = @company AND DOCUMENT = @document"
                            Sql4.Connection = datConnection4
                            Sql4.Parameters.Clear()
                            Sql4.Parameters.AddWithValue("@company", codempresa)
                            Sql4.Parameters.AddWithValue("@document", recSet3(21))
                            ' The delete is issued through ExecuteReader, and the reader is closed
                            ' straight away so the connection can close.
                            recSet4 = Sql4.ExecuteReader
                            recSet4.Close()
                            datConnection4.Close()
                        End If
                    Loop
                    ProgressBar1.Visible = False
                End If
                recSet3.Close()
            End If
            Finally
                ' The Finally block closes both readers and both connections even if a query or
                ' sic_off_line throws. It also closes datConnection4 when no delete ever opened
                ' it.
                If recSet3 IsNot Nothing Then recSet3.Close()
                If recSet4 IsNot Nothing Then recSet4.Close()
                datConnection4.Close()
                datConnection3.Close()
            End Try
            ' The cursor and the original title are restored once the upload loop has finished.
            Cursor = Cursors.Default
            Me.Text = titulo
        End If
    End Sub
End Class
