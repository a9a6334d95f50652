' Loads saved documents back into the PEDIDO form and reshapes the form to suit them. Pressing
' Enter in TextBox52 locks the number and calls the loader chosen by nameform; each loader shown
' here looks up that number in DOC_COMP for the current company, warns if the record is annulled,
' and fills the controls. The loaders share one Sql command, reader and connection, so parameters
' are cleared right after each execute and the reader and connection are closed on every exit
' path. Choosing a consecutive type in CB_39 loads the VAT rate and flags and then re-lays out the
' NUEVO_GASTO controls. Option Compare Text makes every string test here case-insensitive, so "s"
' matches "S".
Option Compare Text

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Logging
Imports System.Security.Cryptography
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports GeneraXMl_Data
Imports System.Drawing.Printing
Imports System.Xml.XPath
Imports System.Net.Http
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Globalization.CultureInfo

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter acts like Tab in these combos; suppressing the key press keeps the combo itself from
    ''' also handling Enter.
    ''' </summary>
    Private Sub CB_30_KeyDown(sender As Object, e As KeyEventArgs) Handles CB_30.KeyDown, CB_50.KeyDown, CB_53.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub CB_39_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_39.SelectedIndexChanged
        ' Nothing happens until cargados is True, and nothing happens while bandTipoConse is True.
        If (nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "PEDIDO" Or nameform = "NUEVO_GASTO") And cargados Then
            If bandTipoConse = False Then
                If CB_39.Text <> "" Then
                    conexionppal()
                    ' If several rows match, the While loop overwrites the fields each time, so
                    ' the last row in SEL order wins. Missing flags default to 'N' and '0'.
                    Sql.CommandText = "Select [IVA],[#COPIAS], IsNull(HAB_CysaRio, 'N'), IsNull(T_AMB, '0') FROM [cr_table30] WHERE COMPANY =  @camp1 and TIP_CONS = @camp2 ORDER BY SEL ASC"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    If recSet.HasRows Then
                        While recSet.Read
                            ' The rate is shown with two decimals and read back, so porc_iva holds
                            ' the rounded displayed value, e.g. 19.004 becomes "19.00" and then
                            ' 19.
                            TB_7.Text = FormatNumber(recSet.Item(0), 2)
                            porc_iva = CDbl(TB_7.Text)
                            copias = recSet.Item(1)
                            hab_Pos_m_fe = recSet.Item(2)
                            hpm2 = recSet.Item(2)
                            tipo_ambiente = recSet.Item(3)
                        End While
                    End If
                    recSet.Close()
                    datConnection.Close()
                    ' When no row matched, TB_7 is unchanged, so porc_iva keeps the previously
                    ' displayed rate before calcpaque runs.
                    porc_iva = CDbl(TB_7.Text)
                    calcpaque()
                Else
                    ' With no type chosen both flags are cleared, so the layout below takes the
                    ' non-"E" branch.
                    hpm2 = ""
                    hab_Pos_m_fe = ""
                End If
            End If
        End If
        ' This runs even when the lookup above was skipped, using whatever hpm2 already holds.
        If nameform = "NUEVO_GASTO" And cargados Then
            cambiar_controles_nomina()
        End If
    End Sub

    ''' <summary>
    ''' With hpm2 = "E", rrLbx_5 takes over rLbx_2's spot and six boxes are tiled left to right.
    ''' TB_16 spans 0–343, TB_5 343–403, TB_8 403–483, TB_9 483–603, TB_6 603–743 and TB_56 743–883.
    ''' Any other value hides the extra fields and restores the wider two-field row. Both layouts
    ''' end at x = 883.
    ''' </summary>
    Private Sub cambiar_controles_nomina()
        If hpm2 = "E" Then
            ' Copying all four bounds puts the replacement list exactly where the hidden one was.
            rrLbx_5.Top = rLbx_2.Top
            rrLbx_5.Left = rLbx_2.Left
            rrLbx_5.Width = rLbx_2.Width
            rrLbx_5.Height = rLbx_2.Height

            rLbx_2.Visible = False
            rrLbx_5.Visible = True
            TB_16.Width = 343
            rLb_16.Width = 343
            ' TB_5 and TB_8 move onto TB_16's row, while TB_6 and TB_56 align to TB_9's row;
            ' TB_9's own Top is left unchanged.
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

            Label1.Visible = True
            Label1.Text = av_399
        Else
            ' The hidden fields keep their moved positions, which only matters if they are shown
            ' again without this method.
            rrLbx_5.Visible = False
            rLbx_2.Visible = True

            ' TB_16 is widened to 583 and TB_9 runs from 583 for 300, ending at 883 like the "E"
            ' layout.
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

            Label1.Visible = False

        End If
        ' Runs after either layout so the export controls are adjusted last.
        mostrar_controles_export()
    End Sub

    Private Sub TB_41_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_41.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Only invoices whose rLb_41 caption is "PEDIDO" or "MESA" call call_PedPend before
            ' focus moves on.
            If nameform = "FACTURA" And (rLb_41.Text = "PEDIDO" Or rLb_41.Text = "MESA") Then
                call_PedPend()
            End If
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' The key press is not suppressed here, so TB_10 still receives the Enter.
    ''' </summary>
    Private Sub TB_10_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_10.KeyDown
        If e.KeyCode = Keys.Enter Then
            If nameform = "NUEVO_GASTO" Then
                TB_16.Focus()
            End If
        End If
    End Sub
    Private Sub CB_31_KeyDown(sender As Object, e As KeyEventArgs) Handles CB_31.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Only invoices opened with from_agenda = "S" and CB_31 equal to "0" call cash_move.
            If nameform = "FACTURA" And from_agenda = "S" Then
                If CB_31.Text = "0" Then
                    cash_move()
                End If
            End If
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' A double-click toggles modes. An editable box is cleared through limpiar and locked. A
    ''' locked, empty box on FACTURA loads the last document instead of a numbered one.
    ''' </summary>
    Private Sub TextBox52_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TextBox52.MouseDoubleClick
        If TextBox52.ReadOnly = False Then
            limpiar()
            TextBox52.ReadOnly = True

        Else
            If (nameform = "FACTURA") And TextBox52.Text = "" Then
                ' tipo_consulta is "last_document" only for the duration of the load call and is
                ' then reset, so later loads by number are not treated as last-document lookups.
                tipo_consulta = "last_document"
                TextBox52.ReadOnly = True
                modificando = "S"
                If ing_solo_local = "S" Then
                    call_fraInv_local()
                Else
                    call_fraInv()
                End If
                tipo_consulta = ""
            Else
                tipo_consulta = ""
            End If
        End If
    End Sub

    Private Sub TextBox52_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox52.KeyDown
        ' An empty box ignores Enter, so every loader below can rely on TextBox52 holding a
        ' number.
        If e.KeyCode = Keys.Enter And TextBox52.Text <> "" Then
            e.SuppressKeyPress = True
            TextBox52.ReadOnly = True
            If (nameform = "FACTURA") Then
                ' ing_solo_local = "S" chooses the local invoice loader over the regular one.
                If ing_solo_local = "S" Then
                    call_fraInv_local()
                Else
                    call_fraInv()
                End If
            ElseIf (nameform = "PEDIDO") Then
                call_Ped()
            ElseIf (nameform = "COBRO") Then
                call_cobro()
            ElseIf (nameform = "PAGO") Then
                call_pago()
            ElseIf (nameform = "PAGO2") Then
                call_pago2()
            ElseIf (nameform = "NC") Then
                call_notac()
            ElseIf (nameform = "NDE") Then
                call_notad_e()
            ElseIf (nameform = "ND") Then
                call_notad()
            ElseIf (nameform = "ASIGNNOV") Then
                call_asigNov()
            ElseIf (nameform = "GESTION") Then
                call_Gestion()
            ElseIf (nameform = "GASTO") Then
                call_Gasto()
            ElseIf (nameform = "COMPRA") Then
                call_compra()
            ElseIf (nameform = "O_COMPRA") Then
                call_O_compra()
            ElseIf (nameform = "TRASLADO") Then
                call_trasl()
            ElseIf (nameform = "AJUSTE") Then
                call_ajuste()
            ElseIf (nameform = "CRUCE_CL") Then
                call_cruce_cl()
            ElseIf (nameform = "CRUCE_PV") Then
                call_cruce_pv()
            ElseIf (nameform = "ANTICIPO_CL") Then
                call_Anticipo_Cl()
            ElseIf (nameform = "ANTICIPO_PV") Then
                call_Anticipo_Pv()
            ElseIf (nameform = "PRESTAMO") Then
                call_Prestamo()
            ElseIf (nameform = "PAGOPRESTAMO") Then
                call_pagoprestamo()
            ElseIf (nameform = "NUEVO_GASTO") Then
                call_Nuevo_Gasto()
            ElseIf (nameform = "AJUSTE_ANE") Then
                call_ajuste_NE()
            End If
            ' This is set whether or not the loader found the document.
            modificando = "S"
        End If
    End Sub

    ''' <summary>
    ''' Loads a loan payment in this order: the header from cr_table33, then its detail lines into
    ''' rLbx_2, then call_Detalles, call_PrestamoXpagar and calcpaque. Those three run only if both
    ''' queries returned rows.
    ''' </summary>
    Private Sub call_pagoprestamo()
        On Error GoTo errores
        conexionppal()

        ' The positions used below follow this column list: 0 DOCUMENT, 2 NOW, 5 CAUSE ANNUL, 6
        ' ANNUL, 7 EMPLEADO, 8 BANCO, 9 OBSERV, 10 FECHA_PAGO.
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], EMPLEADO,BANCO, OBSERV,FECHA_PAGO from [cr_table33] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            ' consec_id keeps the internal DOCUMENT key, as opposed to the number typed in
            ' TextBox52.
            consec_id = recSet.Item(0)
            ' An annulled record only produces a warning, and loading continues.
            If Not IsDBNull(recSet.Item(6)) Then
                If recSet.Item(6) = "S" Then
                    Dim xcausa_anula
                    xcausa_anula = recSet.Item(5)
                    MsgBox(aviso16 & xcausa_anula, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            TB_10.Text = recSet.Item(9)
            fecha_pago = recSet.Item(10)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            ' Mid is 1-based, so this takes up to 14 characters starting at the sixth, e.g.
            ' "ABCDE001" gives "001".
            CB_30.Text = Trim(Mid(recSet.Item(8), 6, 14))
            NumBanco = Trim(Mid(recSet.Item(8), 6, 14))
            ' The combo's Text differs from the extracted number only when it did not accept that
            ' value; the message treats this as the bank having been deleted.
            If CB_30.Text <> NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")

            End If
            ' The employee is taken from the seventh character onward, up to 20 characters.
            Lb_15.Text = Trim(Mid(recSet.Item(7), 7, 20))

        Else
            ' With no header the method exits silently and TextBox52 keeps its text, unlike the
            ' missing-detail case below.
            recSet.Close()
            datConnection.Close()
            Exit Sub
        End If
        recSet.Close()

        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()

        ' Header and detail are joined on DOCUMENT, and the company filter is applied to the
        ' header only.
        Sql.CommandText = "Select B33.DOCUMENT, B33.COMPANY, B33.PRESTAMO, B33.ABONO, B33.INTERES, B33.INT_MORA from [cr_table33] A33, [cr_table33det] B33 WHERE A33.DOCUMENT = B33.DOCUMENT AND A33.DOC_COMP = @camp1 AND A33.COMPANY =  @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            While recSet.Read

                ' The first column holds a running line number, 1, 2, 3 in read order, followed by
                ' PRESTAMO and three amounts formatted to two decimals.
                Dim rrLbx_1 = rLbx_2.Items.Count + 1
                Dim cellas = New ListViewItem(rrLbx_1)

                cellas.SubItems.Add(recSet.Item(2))
                cellas.SubItems.Add(FormatNumber(recSet.Item(3), 2))
                cellas.SubItems.Add(FormatNumber(recSet.Item(4), 2))
                cellas.SubItems.Add(FormatNumber(recSet.Item(5), 2))

                rLbx_2.Items.Add(cellas)

            End While

        Else
            recSet.Close()
            MsgBox(av_97)
            ' An empty TextBox52 is the not-found signal that the check below uses to stop before
            ' the follow-up loaders.
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If
        call_Detalles()
        call_PrestamoXpagar()
        calcpaque()
        Exit Sub

' Resets the shared parameters, reader and connection so the next query starts from a clean state,
' then shows the error text.
errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Loads a loan header joined to cr_table2 for the employee's name, fills the form, then calls
    ''' llamardatos if the loan was found.
    ''' </summary>
    Private Sub call_Prestamo()
        On Error GoTo errores
        conexionppal()

        ' A32.* is read by position (items 4, 5, 11–19), so changing the order of columns in
        ' cr_table32 would shift every field below; the NAME column comes after all of them.
        Sql.CommandText = "Select A32.*,A2.[NAME] from [cr_table32] A32, cr_table2 A2 WHERE A32.DOC_COMP = @camp1 AND A32.COMPANY = A2.COMPANY AND 
                            A32.EMPLEADO = A2.DOCUMENT AND A32.COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(5)) Then
                If recSet.Item(5) = "S" Then
                    Dim xcausa_anula
                    xcausa_anula = recSet.Item(4)
                    MsgBox(aviso16 & xcausa_anula, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            ' Lb_12 uses text from the seventh character of column 11, and CB_30 uses text from
            ' the sixth character of column 12.
            Lb_12.Text = Trim(Mid(recSet.Item(11), 7, 20))
            CB_30.Text = Trim(Mid(recSet.Item(12), 6, 14))
            TB_41.Text = recSet.Item(13)
            TB_8.Text = recSet.Item(14)
            TB_7.Text = FormatNumber(recSet.Item(15), 2)
            TB_9.Text = FormatNumber(recSet.Item(16), 2)
            TB_10.Text = recSet.Item(17)
            Lb_3.Text = Format(recSet.Item(18), "yyyy/MM/dd")
            TB_14.Text = recSet.Item(19)
            recSet.Close()

        Else
            recSet.Close()
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If
        llamardatos()

        Exit Sub

errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub
    ''' <summary>
    ''' Loads an expense from cr_table14 by position and then calls llamardatos. The amount in
    ''' column 10 is kept unformatted in val1 as well as being shown in TB_5.
    ''' </summary>
    Private Sub call_Gasto()
        On Error GoTo errores
        conexionppal()

        Sql.CommandText = "Select * from [cr_table14] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(5)) Then
                If recSet.Item(5) = "S" Then
                    Dim xcausa_anula
                    xcausa_anula = recSet.Item(4)
                    MsgBox(aviso16 & xcausa_anula, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(17), "yyyy/MM/dd")
            ' Takes up to 10 characters starting at the sixth, while Lb_12 on the next line takes
            ' up to 20.
            TB_2.Text = Trim(Mid(recSet.Item(7), 6, 10))
            Lb_12.Text = Trim(Mid(recSet.Item(8), 6, 20))
            val1 = recSet.Item(10)
            TB_5.Text = FormatNumber(val1, 2)
            TB_10.Text = recSet.Item(11)
            CB_30.Text = Trim(Mid(recSet.Item(12), 6, 14))
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
        Else
            recSet.Close()
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If
        llamardatos()

        Exit Sub

errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Loads a management record from cr_table10 by position: the date from column 2, TB_1 from
    ''' column 7 and TB_10 from column 8. Unlike the other loaders it calls nothing afterward, so
    ''' clearing TextBox52 is the only effect of a miss.
    ''' </summary>
    Private Sub call_Gestion()
        On Error GoTo errores
        conexionppal()

        Sql.CommandText = "Select * from [cr_table10] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()


        If recSet.HasRows Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(5)) Then
                If recSet.Item(5) = "S" Then
                    Dim xcausa_anula
                    xcausa_anula = recSet.Item(4)
                    MsgBox(aviso16 & xcausa_anula, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            TB_1.Text = recSet.Item(7)
            TB_10.Text = recSet.Item(8)
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

        Else
            recSet.Close()
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()
        Exit Sub

errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
