' Lays out the CLIENTE form at load time for whichever screen nameform names, then fills in that
' screen's own widgets. For most screens, each control's position, size, caption, font, alignment,
' colours, tab order and tooltip come from the comma-separated file C:\CalvaTo\Parametros plus
' codempresa plus .txt. A line applies to a control when its key is codempresa, then nameform,
' then the control name. PARAMETRO uses a fixed three-column layout instead, and the Load handler
' then calls one comb routine per screen and builds rLbx_2's columns from the same file. Option
' Compare Text makes every string comparison here case-insensitive, including the prefix and key
' tests.
Option Compare Text

Imports System.IO

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order matters: file layout runs first, then the comb routine, then the column build,
    ''' which checks rLbx_2.Visible after both earlier steps may have set it.
    ''' </summary>
    Private Sub CLIENTE_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' PARAMETRO skips the file and places three label and textbox pairs side by side at x = 0,
        ' 200 and 400, each 200 wide, so together they span 600 pixels.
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

            ' For each control with a configurable name prefix, the whole parameter file is opened
            ' and scanned again, so the file is read once per such control. When the file is
            ' missing, nothing is applied and the designer layout stays.
            For Each aControl In Me.Controls
                If nameform <> "PROVEEDOR" AndAlso nameform <> "CUENTA" Then
                    ' Only these six prefixes are configured, and under Option Compare Text a
                    ' control named rlb_x or tb_x matches too. Buttons and other controls keep
                    ' their designer settings.
                    If Mid(aControl.Name, 1, 4) = "rLb_" Or Mid(aControl.Name, 1, 3) = "CB_" Or Mid(aControl.Name, 1, 3) = "TB_" Or Mid(aControl.Name, 1, 3) = "Lb_" Or Mid(aControl.Name, 1, 5) = "rLbx_" Or Mid(aControl.Name, 1, 5) = "rChB_" Then
                        exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
                        If exists Then
                            Using reader As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                                ' The read at the top of the loop replaces this line before it is
                                ' split, so the file's first line is never matched.
                                LineaLeida = reader.ReadLine
                                Do While LineaLeida IsNot Nothing
                                    LineaLeida = reader.ReadLine
                                    miArray = Split(LineaLeida, ",")

                                    control_name = miArray(0)
                                    ' The key must equal field 0 exactly, apart from case. For
                                    ' example, codempresa 01, screen BANCO and control TB_1 give
                                    ' the key 01BANCOTB_1. Fields 1 and 13 are not read here.
                                    If codempresa & nameform + aControl.Name = miArray(0) Then
                                        ' Field layout: 2 caption, 3 height, 4 left, 5 top, 6
                                        ' width, 7 max length, 8 font size, 9 font family, 10
                                        ' alignment code, 11 text colour, 12 back colour, 14 tab
                                        ' index, 15 help text. A matching line with fewer than 16
                                        ' fields raises an index error.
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
                                        ' The size is built as a Point with width first and height
                                        ' second, so field 6 becomes the width and field 3 the
                                        ' height.
                                        aControl.Location = New System.Drawing.Point(izquierda, arriba)
                                        aControl.Size = New System.Drawing.Point(ancho, alto)
                                        aControl.Text = etiqueta
                                        aControl.Font = New System.Drawing.Font(tip_font, tam_letra)
                                        ' aControl is late bound, which lets one loop set members
                                        ' such as MaxLength and TextAlign that only some control
                                        ' kinds have.
                                        If Mid(aControl.Name, 1, 3) = "CB_" Or Mid(aControl.Name, 1, 3) = "TB_" Then aControl.MaxLength = max_caract
                                        If Mid(aControl.Name, 1, 4) = "rLb_" Or Mid(aControl.Name, 1, 3) = "Lb_" Then
                                            ' Alignment code 1 gives left, 2 gives centre, and any
                                            ' other value, blank included, gives right. Labels get
                                            ' vertically centred placement, while text boxes take
                                            ' only a horizontal alignment.
                                            If align_c = "1" Then
                                                aControl.TextAlign = ContentAlignment.MiddleLeft
                                            ElseIf align_c = "2" Then
                                                aControl.TextAlign = ContentAlignment.MiddleCenter
                                            Else
                                                aControl.TextAlign = ContentAlignment.MiddleRight
                                            End If
                                        ElseIf Mid(aControl.Name, 1, 3) = "TB_" Then
                                            If align_c = "1" Then
                                                aControl.TextAlign = HorizontalAlignment.Left
                                            ElseIf align_c = "2" Then
                                                aControl.TextAlign = HorizontalAlignment.Center
                                            Else
                                                aControl.TextAlign = HorizontalAlignment.Right
                                            End If
                                        End If
                                        ' The word Transp keeps the designer's back colour. Other
                                        ' back colours and every text colour are looked up by name
                                        ' through Color.FromName.
                                        If color_back <> "Transp" Then aControl.BackColor = Color.FromName(color_back)
                                        aControl.ForeColor = Color.FromName(color_text)
                                        aControl.TabIndex = index_c
                                        Me.ToolTip1.IsBalloon = True
                                        ' A help text of N or an empty field means no tooltip, and
                                        ' any other value becomes the control's balloon tooltip.
                                        If texthelp = "N" Or texthelp = "" Then
                                        Else
                                            Me.ToolTip1.SetToolTip(aControl, texthelp)
                                        End If
                                        ' A control is made visible only when a file line matches
                                        ' it, so configurable controls without a line keep their
                                        ' designer visibility.
                                        aControl.Visible = True
                                    End If
                                Loop
                                reader.Close()
                            End Using
                        End If
                    End If
                End If
            Next

        End If

        ' The button tooltips come from the av_ text fields on every screen, PARAMETRO included.
        Me.ToolTip1.SetToolTip(Button1, av_46)
        Me.ToolTip1.SetToolTip(Button2, av_47)
        Me.ToolTip1.SetToolTip(Button3, av_48)
        Me.ToolTip1.SetToolTip(Button4, av_49)
        Me.ToolTip1.SetToolTip(Button10, av_50)
        Me.ToolTip1.SetToolTip(Button5, av_51)

        ' Assigning the date to Text converts it with the current culture's date format.
        Lb_3.Text = Date.Today
        ' Each screen name picks its own layout routine. NOVEDAD and CONSECUTIVO share
        ' combnovedad, and any other name gets none.
        If nameform = "PARAMETRO" Then
            Call combParametro()
        ElseIf nameform = "USUARIOS" Then
            Call combcliente()
        ElseIf nameform = "NOVEDAD" Or nameform = "CONSECUTIVO" Then
            Call combnovedad()
        ElseIf nameform = "BANCO" Then
            Call combBanco()
        ElseIf nameform = "PROVEEDOR" Then
            Call combProveedor()
        ElseIf nameform = "CUENTA" Then
            Call combCuenta()
        End If

        ' PROVEEDOR and CUENTA take nothing from the file, neither control settings nor list
        ' columns.
        If nameform <> "PROVEEDOR" AndAlso nameform <> "CUENTA" Then

            If rLbx_2.Visible = True Then
                exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
                If exists Then
                    Using reader As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                        LineaLeida = reader.ReadLine
                        Do While LineaLeida IsNot Nothing
                            LineaLeida = reader.ReadLine
                            miArray = Split(LineaLeida, ",")
                            letras_text = Len(codempresa & nameform)
                            ' Each line whose key starts with codempresa, nameform and CLV2_ adds
                            ' one column, in file order. The prefix length is the key length plus
                            ' 5 for CLV2_, so with codempresa 01 and screen BANCO, a line
                            ' beginning 01BANCOCLV2_ matches.
                            If Mid(miArray(0), 1, letras_text + 5) = codempresa & nameform & "CLV2_" And rLbx_2.Visible = True Then
                                etiqueta = miArray(2)
                                arriba = miArray(10)
                                ' As a number the width picks Columns.Add(text, width, alignment), not
                                ' Columns.Add(key, text, width).
                                ancho = CInt(miArray(6))
                                ' arriba is reused to hold field 10 as an alignment: code 1 gives
                                ' left, 2 gives centre and anything else gives right.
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

                        ' CONSECUTIVO gets two more 100-pixel columns after those taken from the
                        ' file.
                        If nameform = "CONSECUTIVO" Then
                            rLbx_2.Columns.Add(av_435, 100, HorizontalAlignment.Left)
                            rLbx_2.Columns.Add(av_432, 100, HorizontalAlignment.Center)
                        End If

                        reader.Close()
                    End Using
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the CUENTA screen entirely in code, with a date box at the top right and then rows of
    ''' label-over-input pairs.
    ''' </summary>
    Private Sub combCuenta()

        ' The lists are cleared first so that running this again does not duplicate their entries.
        CB_30.Items.Clear()
        CB_42.Items.Clear()

        rLb_3.Text = av_123
        rLb_3.Top = 3
        rLb_3.Left = 512
        rLb_3.Width = 188
        rLb_3.Visible = True
        ' The same stacking rule holds for every pair below: the input's top is the label's top
        ' plus the label's height, with the same left and width.
        Lb_3.Top = rLb_3.Top + rLb_3.Height
        Lb_3.Left = rLb_3.Left
        Lb_3.Width = rLb_3.Width
        Lb_3.Visible = True

        'proveedor
        rLb_1.Text = av_390
        rLb_1.Top = 3
        rLb_1.Left = 260
        rLb_1.Width = 150
        rLb_1.Visible = True
        Me.ToolTip1.SetToolTip(rLb_1, av_391)
        TB_1.Top = rLb_1.Top + rLb_1.Height
        TB_1.Left = rLb_1.Left
        TB_1.Width = rLb_1.Width
        TB_1.MaxLength = 13
        ' Tab order runs TB_1 0, TB_14 1, CB_30 3, TB_5 4, CB_42 5, TB_10 6. Later fields are
        ' chained from the previous field's TabIndex, so inserting a field means adjusting one
        ' link.
        TB_1.TabIndex = 0
        TB_1.TextAlign = HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(TB_1, av_391)
        TB_1.Visible = True

        'Numero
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
        'Moneda
        rLb_30.Text = av_358
        rLb_30.Top = rLb_14.Top
        ' The second column starts where the first ends, at 0 + 550 = 550, so the row spans 700
        ' pixels, the same as the observation box below.
        rLb_30.Left = rLb_14.Left + rLb_14.Width
        rLb_30.Width = 150
        rLb_30.Visible = True
        CB_30.Top = rLb_30.Top + rLb_30.Height
        CB_30.Left = rLb_30.Left
        CB_30.Width = rLb_30.Width
        CB_30.Items.Add(av_365)
        CB_30.Items.Add(av_366)
        CB_30.Text = av_365
        ' DropDownList limits the choice to the two items just added, and av_365 starts selected.
        CB_30.DropDownStyle = ComboBoxStyle.DropDownList
        CB_30.TabIndex = 3
        CB_30.Visible = True

        'valor de la cuenta
        rLb_5.Text = av_388
        ' This row starts under the TB_14 box, so its position follows the row above instead of a
        ' fixed top.
        rLb_5.Top = TB_14.Top + TB_14.Height
        rLb_5.Left = 0
        rLb_5.Width = 550
        rLb_5.Visible = True
        TB_5.Top = rLb_5.Top + rLb_5.Height
        TB_5.Left = rLb_5.Left
        TB_5.Width = rLb_5.Width
        TB_5.MaxLength = 10
        TB_5.TabIndex = CB_30.TabIndex + 1
        TB_5.Visible = True
        'Origen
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
        'Observacion
        rLb_10.Text = av_364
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
    ''' Fills CB_30 for BANCO from parameter-file lines whose key starts with codempresa, nameform
    ''' and DLCB_30_, using field 2 as the item text. The prefix length is the key length plus 8. As
    ''' in Load, the file's first line is never matched.
    ''' </summary>
    Private Sub combBanco()
        CB_30.Items.Clear()

        exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
        If exists Then
            Using reader As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                LineaLeida = reader.ReadLine
                Do While LineaLeida IsNot Nothing
                    LineaLeida = reader.ReadLine
                    miArray = Split(LineaLeida, ",")
                    letras_text = Len(codempresa & nameform)
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_30_" Then
                        etiqueta = miArray(2)
                        CB_30.Items.Add(etiqueta)
                        ' Text is set on every match, so the last matching line in the file ends
                        ' up shown.
                        CB_30.Text = etiqueta
                    End If
                Loop
                reader.Close()
            End Using

            ' Focus moves to TB_1 only when the file was found.
            TB_1.Focus()

        End If
    End Sub

End Class
