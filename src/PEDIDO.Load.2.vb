' Prepares the shared PEDIDO form on load, with the global nameform deciding how it behaves.
' Unless the form runs as AJUSTE_ANE, each control with a recognised name prefix takes its
' position, size, label, font and colours from a per-company comma-separated parameter file. Each
' row is keyed by company code plus form name plus control name. A per-form setup routine runs
' next, and the same file supplies the column headers of the two list views. For FACTURA with the
' local server enabled, invoices held locally are passed one by one to sic_off_line and deleted
' locally when that call reports success.
Option Compare Text
Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Net.NetworkInformation
Imports System.Drawing.Printing
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub PEDIDO_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' AJUSTE_ANE skips the whole file-driven layout pass and keeps the designer layout. Option
        ' Compare Text makes this test and every prefix and key comparison below case-insensitive.
        If nameform <> "AJUSTE_ANE" Then
            ' The loop variable is not typed, so member access on it is resolved at run time. That
            ' is why MaxLength and TextAlign are only touched inside the prefix checks for
            ' controls that have them.
            For Each c In Controls
                If Mid(c.Name, 1, 4) = "rLb_" Or Mid(c.Name, 1, 3) = "CB_" Or Mid(c.Name, 1, 3) = "TB_" Or Mid(c.Name, 1, 3) = "Lb_" Or Mid(c.Name, 1, 5) = "rLbx_" Or Mid(c.Name, 1, 5) = "rChB_" Then
                    ' The file is checked and reopened once for every matching control, so each
                    ' control scans the whole file from the start.
                    exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
                    If exists Then
                        Using sr As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                            ' This first line is read before the loop, and the loop reads again
                            ' before splitting, so the first line is never compared against any
                            ' control.
                            LineaLeida = sr.ReadLine
                            Do Until LineaLeida Is Nothing
                                LineaLeida = sr.ReadLine
                                miArray = Split(LineaLeida, ",")
                                control_name = miArray(0)
                                ' Field 0 must equal company code plus form name plus control
                                ' name. For example, a row
                                ' "01FACTURATB_3,x,Cliente,20,10,40,150,30,9,Arial,1,Black,White,x,2,N"
                                ' matches TB_3 when codempresa is "01" and nameform is "FACTURA".
                                ' Fields 1 and 13 are not read here.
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
                                    ' In the example row the control goes to left 10, top 40 with
                                    ' width 150 and height 20. It also gets a 30-character limit,
                                    ' Arial 9, left alignment and tab index 2.
                                    c.Location = New Point(izquierda, arriba)
                                    c.Size = New Point(ancho, alto)
                                    c.Text = etiqueta
                                    c.Font = New Font(tip_font, tam_letra)
                                    ' The label text configured for CB_39 is also kept in
                                    ' tip_consec for later use.
                                    If c.Name = "CB_39" Then
                                        tip_consec = etiqueta
                                    End If
                                    If Mid(c.Name, 1, 3) = "CB_" Or Mid(c.Name, 1, 3) = "TB_" Then
                                        c.MaxLength = max_caract
                                    End If
                                    ' Labels and text boxes use different alignment enums. Code
                                    ' "1" means left, "2" means centre, and any other value means
                                    ' right.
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
                                    ' The value "Transp" leaves the designer background untouched.
                                    ' Any other value is looked up as a colour name.
                                    If color_back <> "Transp" Then
                                        c.BackColor = Color.FromName(color_back)
                                    End If

                                    c.ForeColor = Color.FromName(color_text)
                                    c.TabIndex = index_c
                                    ToolTip1.IsBalloon = True
                                    ' A help value of "N" or empty adds nothing. "BLOQUEO"
                                    ' disables the control instead of giving it a tooltip. Any
                                    ' other text becomes a balloon tooltip.
                                    If Not (texthelp = "N" Or texthelp = "") Then
                                        If texthelp = "BLOQUEO" Then
                                            c.Enabled = False
                                        Else
                                            Me.ToolTip1.SetToolTip(c, texthelp)
                                        End If
                                    End If
                                    ' Only controls that have a matching row are forced visible.
                                    ' Controls without one keep their designer visibility.
                                    c.Visible = True
                                End If
                            Loop
                            sr.Close()
                        End Using
                    End If
                End If
            Next
        End If

        Me.ToolTip1.SetToolTip(Me.Button1, av_46)
        Me.ToolTip1.SetToolTip(Me.Button2, av_47)
        Me.ToolTip1.SetToolTip(Me.Button3, av_48)
        Me.ToolTip1.SetToolTip(Me.Button4, av_49)
        Me.ToolTip1.SetToolTip(Me.Button10, av_50)
        Me.ToolTip1.SetToolTip(Me.Button5, av_51)

        Lb_3.Text = Date.Today


        ' Each form name runs its own setup routine. Names not listed here get no extra setup
        ' beyond the layout pass.
        If nameform = "FACTURA" Then
            combFra()
            ' For an invoice opened from the agenda, the agenda data is loaded after the invoice
            ' setup.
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
            ' Both cross-settlement variants disable the same label and text box instead of
            ' calling a setup routine.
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
        ' This depends on the visibility left by the layout pass and the per-form routine.
        ' NUEVO_GASTO loads rLbx_2 columns even when rLbx_2 is hidden.
        If rLbx_1.Visible = True Or rLbx_2.Visible = True Or nameform = "NUEVO_GASTO" Then
            exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
            If exists Then
                Using sr As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                    LineaLeida = sr.ReadLine
                    Do Until LineaLeida Is Nothing
                        LineaLeida = sr.ReadLine
                        miArray = Split(LineaLeida, ",")
                        ' The key prefix length is used so the first letras_text + 5 characters
                        ' can be compared with the prefix plus the five-character "CLV1_" or
                        ' "CLV2_" tag. For example, "01" plus "PEDIDO" gives 8, so 13 characters
                        ' are compared with "01PEDIDOCLV1_".
                        letras_text = Len(codempresa + nameform)
                        If Mid(miArray(0), 1, letras_text + 5) = codempresa + nameform + "CLV1_" And rLbx_1.Visible = True Then
                            etiqueta = miArray(2)
                            ' The variable arriba is reused to hold the alignment code from field
                            ' 10. Field 2 gives the header and field 6 the width. Codes 1 and 2
                            ' map to left and centre, and anything else maps to right.
                            arriba = miArray(10)
                            ancho = miArray(6)
                            If arriba = 1 Then
                                arriba = HorizontalAlignment.Left
                            ElseIf arriba = 2 Then
                                arriba = HorizontalAlignment.Center
                            Else
                                arriba = HorizontalAlignment.Right
                            End If
                            rLbx_1.Columns.Add(etiqueta, ancho, arriba)
                        ElseIf Mid(miArray(0), 1, letras_text + 5) = codempresa + nameform + "CLV2_" And (rLbx_2.Visible = True Or nameform = "NUEVO_GASTO") Then
                            etiqueta = miArray(2)
                            arriba = miArray(10)
                            ancho = miArray(6)
                            If arriba = 1 Then
                                arriba = HorizontalAlignment.Left
                            ElseIf arriba = 2 Then
                                arriba = HorizontalAlignment.Center
                            Else
                                arriba = HorizontalAlignment.Right
                            End If
                            rLbx_2.Columns.Add(etiqueta, ancho, arriba)
                        End If
                    Loop
                    ' This extra 70-wide column uses whatever alignment arriba was last given, and
                    ' it is added after all configured CLV2 columns.
                    If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Then
                        rLbx_2.Columns.Add(av_336, 70, arriba)
                    End If

                    sr.Close()
                End Using
            End If
        End If
        Color_Textbox()


        ' The local-to-server sync runs only for invoices, only when the local server is enabled,
        ' and only when entry is not restricted to local.
        If nameform = "FACTURA" And hab_server_local = "S" And ing_solo_local <> "S" Then
            ' The title is saved here because the progress text overwrites it. The Finally block
            ' restores it.
            titulo = Me.Text
            Dim contador As Integer
            Dim contador2 As Integer
            Cursor = Cursors.WaitCursor
            contador = 1
            contador2 = 1
            'carga datos locales a la nube
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
            Try
            datConnection3.Open()
            ' The row count sets the progress divisor. When it is zero the upload is skipped
            ' entirely.
            Sql3.CommandText = "Select count(DOCUMENT) FROM cr_table7 where Company = @company"
            Sql3.Parameters.AddWithValue("@company", codempresa)
            recSet3 = Sql3.ExecuteReader()
            Sql3.Parameters.Clear()
            If recSet3.HasRows Then
                recSet3.Read()
                contador2 = recSet3.Item(0)
            End If
            recSet3.Close()
            If contador2 > 0 Then
                ' CONVERT styles 112 and 108 turn each timestamp into "yyyyMMdd HH:mm" text.
                ' Missing annul and modify times fall back to the creation time, and missing text
                ' fields become empty strings.
                Sql3.CommandText = "Select A.TOTAL_FACT, A.[OBSERV], A.VENDEDOR, A.[FORMA_PAGO], A.[CAMPO1], A.[CAMPO2], A.[VALT2], A.TIP_CONS, A.CLIENTE, A.FECHA_FRA, A.[VALT1], A.DCTO, A.DOC_COMP, " _
                & "IsNull(A.[ANNUL], ''), IsNull(A.[CAUSE_ANNUL], ''), CONVERT(nvarchar(8), A.[NOW], 112) + ' ' + CONVERT(nvarchar(5), A.[NOW], 108), CONVERT(nvarchar(8), IsNull(A.[NOW_ANNUL], A.[NOW]), 112) + ' ' + CONVERT(nvarchar(5), IsNull(A.[NOW_ANNUL], A.[NOW]), 108), " _
                & "IsNull(A.[USER_ANNUL], ''), CONVERT(nvarchar(8), IsNull(A.[NOW_MODIFI], A.[NOW]), 112) + ' ' + CONVERT(nvarchar(5), IsNull(A.[NOW_MODIFI], A.[NOW]), 108), IsNull(A.USER_MODIFIC, ''), A.CadenaFra, " _
                & "A.DOCUMENT from [cr_table7] A WHERE A.Company = @company"
                Sql3.Connection = datConnection3
                Sql3.Parameters.AddWithValue("@company", codempresa)
                recSet3 = Sql3.ExecuteReader()
                Sql3.Parameters.Clear()
                If recSet3.HasRows Then
                    ProgressBar1.Visible = True
                    ProgressBar1.Maximum = contador2
                    ' The message box blocks until it is dismissed, and the upload starts only
                    ' after that.
                    MessageBox.Show("Se cargaran los datos a la nube")
                    Do While recSet3.Read() = True
                        ' The counter starts at 1 and is incremented before use, so the shown
                        ' share runs one row ahead. With 40 rows, the first row gives 2/40 = 0.05,
                        ' shown as 5% in the first band. The last row reaches exactly 1, which
                        ' matches no band and leaves the previous text.
                        contador = contador + 1
                        If (contador / contador2) < 0.1 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% |||||-----------------------------------"
                        ElseIf (contador / contador2) < 0.2 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% ||||||||||------------------------------"
                        ElseIf (contador / contador2) < 0.3 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% |||||||||||||||-------------------------"
                        ElseIf (contador / contador2) < 0.4 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% ||||||||||||||||||||--------------------"
                        ElseIf (contador / contador2) < 0.5 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% |||||||||||||||||||||||||---------------"
                        ElseIf (contador / contador2) < 0.6 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% ||||||||||||||||||||||||||||||----------"
                        ElseIf (contador / contador2) < 0.7 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% |||||||||||||||||||||||||||||||||||-----"
                        ElseIf (contador / contador2) < 0.8 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% ||||||||||||||||||||||||||||||||||||||||"
                        ElseIf (contador / contador2) < 0.9 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% |||||||||||||||||||||||||||||||||||||||||||||"
                        ElseIf (contador / contador2) < 1 Then
                            Me.Text = av_273 & (FormatNumber(((contador / contador2) * 100), 0)).ToString & "% ||||||||||||||||||||||||||||||||||||||||||||||||||"
                        End If
                        pagtotal = recSet3.Item(0)
                        val2 = recSet3.Item(6)
                        fecha_pago = recSet3.Item(9)
                        porc_iva = recSet3.Item(10)
                        val10_dcto = recSet3.Item(11)
                        Dim InsertaccountrecorS As Integer
                        ' Reader columns map in order to the call's arguments. The payment date is
                        ' sent as yyyyMMdd text, and a result above zero is treated as success.
                        InsertaccountrecorS = sic_off_line(codempresa, pagtotal.ToString, recSet3.Item(1).ToString, "S", recSet3.Item(2).ToString, recSet3.Item(3).ToString, recSet3.Item(4).ToString, recSet3.Item(5).ToString, val2.ToString, "GARVIRO1813", recSet3.Item(7).ToString, recSet3.Item(8).ToString, Format(fecha_pago, "yyyyMMdd"), porc_iva.ToString, val10_dcto.ToString, recSet3.Item(12).ToString, recSet3.Item(13).ToString, recSet3.Item(14).ToString, recSet3.Item(15).ToString, recSet3.Item(16).ToString, recSet3.Item(17).ToString, recSet3.Item(18).ToString, recSet3.Item(19).ToString, recSet3.Item(20).ToString)
                        If InsertaccountrecorS > 0 Then
                            ' A second connection is opened for the delete because the open reader
                            ' still occupies the first one.
                            datConnection4.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                            datConnection4.Open()
                            ' The successfully sent row is removed locally using DOCUMENT, column
                            ' 21. Rows whose call returns zero or less stay for the next load.
                            Sql4.CommandText = "Delete from cr_table7 where COMPANY = @company AND DOCUMENT = @document"
                            Sql4.Connection = datConnection4
                            Sql4.Parameters.AddWithValue("@company", codempresa)
                            Sql4.Parameters.AddWithValue("@document", recSet3.Item(21))
                            recSet4 = Sql4.ExecuteReader()
                            Sql4.Parameters.Clear()
                            recSet4.Close()
                            datConnection4.Close()
                        End If
                    Loop
                    ProgressBar1.Visible = False
                End If
                recSet3.Close()
            End If
            Finally
                ' Parameters are cleared so the shared commands carry no stale values into later
                ' queries. Both connections are closed here whether or not the sync failed, and
                ' the cursor and title are restored.
                Sql3.Parameters.Clear()
                Sql4.Parameters.Clear()
                datConnection4.Close()
                datConnection3.Close()
                Cursor = Cursors.Default
                Me.Text = titulo
            End Try
        End If
    End Sub
End Class
