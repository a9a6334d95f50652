' Handles keyboard and selection events on a document-entry form whose behavior switches on
' nameform, and reloads saved documents from SQL Server by the number typed in TextBox52. Pressing
' Enter in that box sends control to one loader per document kind. Each loader shown here fills
' controls from the row, warns if the document is annulled, and then calls its follow-up routines.
' All loaders share the form-level Sql command, the recSet reader and datConnection, which
' conexionppal opens. Each loader must therefore clear parameters and close the reader and the
' connection before another query runs. Option Compare Text makes string tests such as nameform =
' "FACTURA" ignore case.
Option Compare Text
Imports System.Drawing.Printing
Imports textboxAutoExplicativoVB
Imports System.Data.SqlClient
Imports System.Data
Imports System.Windows.Forms
Imports System.Web
Imports ThoughtWorks.QRCode.Codec
Imports System.Net.WebRequestMethods
Imports ClosedXML.Excel
Imports itextsharp.text
Imports iTextSharp.text.pdf
Imports System.Security.Cryptography
Imports System.Data.Common
Imports textboxAutoExplicativoVB.txtNumber
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter on any of these three combos is swallowed and replaced by a Tab keystroke, so focus
    ''' moves to the next control in tab order instead of the combo handling Enter itself.
    ''' </summary>
    Private Sub CB_30_KeyDown(sender As Object, e As KeyEventArgs) Handles CB_30.KeyDown, CB_50.KeyDown, CB_53.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True : SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub CB_39_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_39.SelectedIndexChanged
        ' Does nothing until cargados is True and bandTipoConse is False, and only for the five
        ' listed form kinds. Programmatic changes to CB_39 outside those conditions therefore
        ' leave the tax rate and flags untouched.
        If (nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "PEDIDO" Or nameform = "NUEVO_GASTO") And cargados = True AndAlso bandTipoConse = False Then
            If CB_39.Text <> "" Then
                conexionppal()
                ' The query is ordered by SEL ascending and the loop overwrites the values on
                ' every row. When several rows match, the last row's values are the ones kept.
                Sql.CommandText = "Select [IVA],[#COPIAS], IsNull(HAB_CysaRio, 'N'), IsNull(T_AMB, '0') FROM [cr_table30] WHERE COMPANY =  @empresa and TIP_CONS = @tipcons ORDER BY SEL ASC"
                Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
                ' Parameters are cleared right after ExecuteReader so the shared Sql command can
                ' be reused by the next query. The reader stays open on datConnection until it is
                ' closed below.
                Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    Do While recSet.Read
                        ' IVA is shown with two decimals, so a stored 19 appears as 19.00 in the
                        ' current culture's format. porc_iva is then taken back from that text.
                        TB_7.Text = FormatNumber(recSet.Item(0), 2)
                        porc_iva = TB_7.Text
                        copias = recSet.Item(1)
                        ' IsNull in the query turns a missing HAB_CysaRio into 'N' and a missing
                        ' T_AMB into '0', so these assignments never receive DBNull.
                        hab_Pos_m_fe = recSet.Item(2)
                        hpm2 = recSet.Item(2)
                        tipo_ambiente = recSet.Item(3)
                    Loop
                End If
                recSet.Close() : datConnection.Close()
                ' Runs even when no row matched, in which case porc_iva keeps whatever TB_7
                ' already showed before calcpaque recalculates.
                porc_iva = TB_7.Text
                calcpaque()
            Else
                ' An empty selection clears both flags, which later makes cambiar_controles_nomina
                ' take its hiding branch.
                hpm2 = ""
                hab_Pos_m_fe = ""
            End If

        End If
        ' Runs whenever the form is NUEVO_GASTO and loaded, even when bandTipoConse is True and
        ' the lookup above was skipped.
        If nameform = "NUEVO_GASTO" And cargados = True Then
            cambiar_controles_nomina()
        End If
    End Sub
    ''' <summary>
    ''' Switches the line-entry layout on hpm2. "E" swaps rLbx_2 for rrLbx_5 in the same spot and
    ''' shows extra percent, quantity and date fields. Any other value hides those fields. Both
    ''' paths end in mostrar_controles_export.
    ''' </summary>
    Private Sub cambiar_controles_nomina()
        If hpm2 = "E" Then
            rrLbx_5.Top = rLbx_2.Top
            rrLbx_5.Left = rLbx_2.Left
            rrLbx_5.Width = rLbx_2.Width
            rrLbx_5.Height = rLbx_2.Height
            rLbx_2.Visible = False
            rrLbx_5.Visible = True
            TB_16.Width = 343
            rLb_16.Width = 343
            ' Fields are chained left to right from the narrowed TB_16. Percent starts at 343 and
            ' is 60 wide, ending at 403. Quantity ends at 483, unit value ends at 603, the start
            ' date ends at 743 and the end date ends at 883.
            TB_5.Top = TB_16.Top : rLb_5.Top = rLb_16.Top
            TB_5.Left = 343 : rLb_5.Left = 343
            TB_5.Width = 60 : rLb_5.Width = 60
            rLb_5.Text = "%"
            TB_8.Top = TB_5.Top : rLb_8.Top = rLb_5.Top
            TB_8.Left = 403 : rLb_8.Left = 403
            TB_8.Width = 80 : rLb_8.Width = 80
            rLb_8.Text = "Cant"
            TB_9.Left = 483 : rLb_9.Left = 483
            TB_9.Width = 120 : rLb_9.Width = 120
            rLb_9.Text = "Vr Und"
            TB_6.Top = TB_9.Top : rLb_6.Top = rLb_9.Top
            TB_6.Left = 603 : rLb_6.Left = 603
            TB_6.Width = 140 : rLb_6.Width = 140
            rLb_6.Text = "Fecha Inicia"
            TB_56.Top = TB_6.Top : rLb_56.Top = rLb_6.Top
            TB_56.Left = 743 : rLb_56.Left = 743
            TB_56.Width = 140 : rLb_56.Width = 140
            rLb_56.Text = "Fecha Fin"
            TB_56.Visible = True : rLb_56.Visible = True
            TB_5.Visible = True : rLb_5.Visible = True
            TB_6.Visible = True : rLb_6.Visible = True
            TB_8.Visible = True : rLb_8.Visible = True
            Label1.Visible = True
            Label1.Text = av_399
        Else
            ' Restores the single-list layout with TB_16 583 wide and TB_9 placed right after it
            ' at 583. The extra fields and Label1 are hidden rather than moved.
            rrLbx_5.Visible = False
            rLbx_2.Visible = True
            TB_16.Width = 583
            TB_9.Width = 300 : rLb_9.Width = 300
            TB_9.Left = 583 : rLb_9.Left = 583
            TB_56.Visible = False : rLb_56.Visible = False
            TB_5.Visible = False : rLb_5.Visible = False
            TB_6.Visible = False : rLb_6.Visible = False
            TB_8.Visible = False : rLb_8.Visible = False
            Label1.Visible = False
        End If
        mostrar_controles_export()
    End Sub
    Private Sub TB_41_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_41.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' On an invoice whose reference label reads PEDIDO or MESA, pending orders are loaded
            ' before focus moves on.
            If nameform = "FACTURA" And (rLb_41.Text = "PEDIDO" Or rLb_41.Text = "MESA") Then
                call_PedPend()
            End If
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_10_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_10.KeyDown
        ' Only on NUEVO_GASTO; the key is not suppressed, and focus jumps straight to TB_16 rather
        ' than following tab order.
        If e.KeyCode = Keys.Enter AndAlso nameform = "NUEVO_GASTO" Then
            TB_16.Focus()
        End If

    End Sub
    Private Sub CB_31_KeyDown(sender As Object, e As KeyEventArgs) Handles CB_31.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' cash_move runs only for an invoice opened from the agenda with CB_31 showing "0".
            ' The Tab that follows runs in every case.
            If nameform = "FACTURA" And from_agenda = "S" And CB_31.Text = "0" Then
                cash_move()
            End If
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TextBox52_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox52.MouseDoubleClick
        ' Double-click toggles: an editable box triggers limpiar and is locked. A locked, empty
        ' box on FACTURA loads the last document instead.
        If TextBox52.ReadOnly = False Then
            limpiar()
            TextBox52.ReadOnly = True
        Else
            If nameform = "FACTURA" And TextBox52.Text = "" Then
                ' tipo_consulta is set only for the duration of the loader call and reset
                ' afterwards, so later lookups run in normal mode.
                tipo_consulta = "last_document"
                TextBox52.ReadOnly = True : modificando = "S"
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
        ' An empty box ignores Enter. Otherwise the number is locked and the loader for the
        ' current nameform runs; an unlisted nameform loads nothing.
        If e.KeyCode = Keys.Enter And TextBox52.Text <> "" Then
            e.SuppressKeyPress = True : TextBox52.ReadOnly = True
            If nameform = "FACTURA" Then
                If ing_solo_local = "S" Then
                    call_fraInv_local()
                Else
                    call_fraInv()
                End If
            ElseIf nameform = "PEDIDO" Then
                call_Ped()
            ElseIf nameform = "COBRO" Then
                call_cobro()
            ElseIf nameform = "PAGO" Then
                call_pago()
            ElseIf nameform = "PAGO2" Then
                call_pago2()
            ElseIf nameform = "NC" Then
                call_notac()
            ElseIf nameform = "NDE" Then
                call_notad_e()
            ElseIf nameform = "ND" Then
                call_notad()
            ElseIf nameform = "ASIGNNOV" Then
                call_asigNov()
            ElseIf nameform = "GESTION" Then
                call_Gestion()
            ElseIf nameform = "GASTO" Then
                call_Gasto()
            ElseIf nameform = "COMPRA" Then
                call_compra()
            ElseIf nameform = "O_COMPRA" Then
                call_O_compra()
            ElseIf nameform = "TRASLADO" Then
                call_trasl()
            ElseIf nameform = "AJUSTE" Then
                call_ajuste()
            ElseIf nameform = "CRUCE_CL" Then
                call_cruce_cl()
            ElseIf nameform = "CRUCE_PV" Then
                call_cruce_pv()
            ElseIf nameform = "ANTICIPO_CL" Then
                call_Anticipo_Cl()
            ElseIf nameform = "ANTICIPO_PV" Then
                call_Anticipo_Pv()
            ElseIf nameform = "PRESTAMO" Then
                call_Prestamo()
            ElseIf nameform = "PAGOPRESTAMO" Then
                call_pagoprestamo()
            ElseIf nameform = "NUEVO_GASTO" Then
                call_Nuevo_Gasto()
            ElseIf nameform = "AJUSTE_ANE" Then
                call_ajuste_NE()
            End If
            ' Set to "S" after every dispatch, including when the loader found nothing and cleared
            ' TextBox52.
            modificando = "S"
        End If
    End Sub

    ''' <summary>
    ''' Loads a loan payment. The header comes from cr_table33 by DOC_COMP and company, then detail
    ''' lines are joined on DOCUMENT and listed in rLbx_2. A miss clears TextBox52, and the
    ''' empty-box test after closing skips the follow-up calls.
    ''' </summary>
    Private Sub call_pagoprestamo()
        ' Any runtime error, including converting a DBNull column to text, jumps to the handler.
        ' The handler clears parameters and closes the reader and the connection only if they are
        ' still open.
        On Error GoTo Error_Renamed
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], EMPLEADO,BANCO, OBSERV,FECHA_PAGO " &
                                                    "from [cr_table33] WHERE DOC_COMP = @camp1 AND COMPANY = @empresa"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read() : consec_id = recSet.Item(0)
            ' An annulled document shows aviso16 followed by the stored cause. Loading continues
            ' so the document can still be viewed.
            If Not IsDBNull(recSet.Item(6)) AndAlso recSet.Item(6) = "S" Then
                Dim av_410 = recSet.Item(5)
                MsgBox(aviso16 & av_410, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd") : TB_10.Text = recSet.Item(9)
            fecha_pago = recSet.Item(10) : TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            ' Keeps characters 6 through 19 of BANCO, trimmed; for "ABCDE12345" the result is
            ' "12345". The warning fires only when CB_30 refuses the assigned text, as a list-only
            ' combo does when the value is not among its items.
            CB_30.Text = Trim(Mid(recSet.Item(8), 6, 14)) : NumBanco = Trim(Mid(recSet.Item(8), 6, 14))
            If CB_30.Text <> NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If
            Lb_15.Text = Trim(Mid(recSet.Item(7), 7, 20))
            ' The header reader is closed before the detail query reuses the same connection,
            ' since only one open reader per connection is allowed here.
            recSet.Close()
            rLbx_1.Items.Clear() : rLbx_2.Items.Clear()

            Sql.CommandText = "Select B33.DOCUMENT, B33.COMPANY, B33.PRESTAMO, B33.ABONO, B33.INTERES, B33.INT_MORA from [cr_table33] A33, [cr_table33det] B33 " &
                                  "WHERE A33.DOCUMENT = B33.DOCUMENT AND A33.DOC_COMP = @camp1 AND A33.COMPANY =  @empresa"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Do While recSet.Read = True
                    ' Rows are numbered from the current count, giving 1, 2, 3 for consecutive
                    ' lines. rLbx_1 was cleared above but is not filled here.
                    Dim LItem As New ListViewItem((rLbx_2.Items.Count + 1))
                    LItem.SubItems.Add(recSet.Item(2))
                    LItem.SubItems.Add(FormatNumber(recSet.Item(3), 2))
                    LItem.SubItems.Add(FormatNumber(recSet.Item(4), 2))
                    LItem.SubItems.Add(FormatNumber(recSet.Item(5), 2))
                    rLbx_2.Items.Add(LItem)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        ' Closes the detail reader on success or the only reader on a miss; closing an already
        ' closed reader has no effect.
        recSet.Close() : datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If
        ' Order matters: details and pending loan balances load first, and calcpaque then totals
        ' what they put on the form.
        call_Detalles() : call_PrestamoXpagar()
        calcpaque()
        Exit Sub
Error_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then : recSet.Close() : End If
        If datConnection.State = ConnectionState.Open Then : datConnection.Close() : End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Loads a loan from cr_table32 joined to cr_table2 for the employee name. Columns are read by
    ''' position from A32.*, so the table's column order decides which value lands in which control.
    ''' </summary>
    Private Sub call_Prestamo()
        On Error GoTo Error_Renamed
        conexionppal()
        Sql.CommandText = "Select A32.*,A2.[NAME] from [cr_table32] A32, cr_table2 A2 WHERE A32.DOC_COMP = @camp1 AND A32.COMPANY = A2.COMPANY AND " & vbCrLf &
                                                "                            A32.EMPLEADO = A2.DOCUMENT AND A32.COMPANY = @empresa"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            ' Position 5 holds the annul flag and position 4 the cause, the same positions
            ' call_Gasto and call_Gestion read.
            If Not IsDBNull(recSet.Item(5)) AndAlso recSet.Item(5) = "S" Then
                Dim av_410 = recSet.Item(4)
                MsgBox(aviso16 & av_410, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_12.Text = Trim(Mid(recSet.Item(11), 7, 20)) : CB_30.Text = Trim(Mid(recSet.Item(12), 6, 14))
            TB_41.Text = recSet.Item(13) : TB_8.Text = recSet.Item(14)
            ' Only the two amounts are formatted to two decimals; the other fields are copied as
            ' stored.
            TB_7.Text = FormatNumber(recSet.Item(15), 2) : TB_9.Text = FormatNumber(recSet.Item(16), 2)
            TB_10.Text = recSet.Item(17) : Lb_3.Text = Format(recSet.Item(18), "yyyy/MM/dd")
            TB_14.Text = recSet.Item(19)
            recSet.Close()
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close() : datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If
        ' llamardatos runs only after a successful load, because a miss cleared TextBox52 and
        ' exits above.
        llamardatos()
        Exit Sub
Error_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then : recSet.Close() : End If
        If datConnection.State = ConnectionState.Open Then : datConnection.Close() : End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Loads an expense from cr_table14 by DOC_COMP and company, then calls llamardatos. val1 keeps
    ''' the raw amount while TB_5 shows it formatted.
    ''' </summary>
    Private Sub call_Gasto()
        On Error GoTo Error_Renamed
        conexionppal()
        Sql.CommandText = "Select * from [cr_table14] WHERE DOC_COMP = @camp1 AND COMPANY = @empresa"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(5)) AndAlso recSet.Item(5) = "S" Then
                Dim av_410 = recSet.Item(4)
                MsgBox(aviso16 & av_410, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_3.Text = Format(recSet.Item(17), "yyyy/MM/dd")
            ' TB_2 takes characters 6 through 15 of column 7, and Lb_12 takes characters 6 through
            ' 25 of column 8, both trimmed.
            TB_2.Text = Trim(Mid(recSet.Item(7), 6, 10)) : Lb_12.Text = Trim(Mid(recSet.Item(8), 6, 20))
            val1 = recSet.Item(10) : TB_5.Text = FormatNumber(val1, 2)
            TB_10.Text = recSet.Item(11)
            CB_30.Text = Trim(Mid(recSet.Item(12), 6, 14))
            recSet.Close()
            rLbx_1.Items.Clear() : rLbx_2.Items.Clear()
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close() : datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If
        llamardatos()

        Exit Sub
Error_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then : recSet.Close() : End If
        If datConnection.State = ConnectionState.Open Then : datConnection.Close() : End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Loads a gestion record from cr_table10 into the date, TB_1 and TB_10. Unlike the other
    ''' loaders it runs no follow-up routine, so it needs no empty-box check.
    ''' </summary>
    Private Sub call_Gestion()
        On Error GoTo Error_Renamed
        conexionppal()
        Sql.CommandText = "Select * from [cr_table10] WHERE DOC_COMP = @camp1 AND COMPANY = @empresa"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(5)) AndAlso recSet.Item(5) = "S" Then
                Dim av_410 = recSet.Item(4)
                MsgBox(aviso16 & av_410, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            TB_1.Text = recSet.Item(7) : TB_10.Text = recSet.Item(8)
            recSet.Close()
            rLbx_1.Items.Clear() : rLbx_2.Items.Clear()
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close() : datConnection.Close()
        Exit Sub
Error_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then : recSet.Close() : End If
        If datConnection.State = ConnectionState.Open Then : datConnection.Close() : End If
        MsgBox("error " & Err.Description)
    End Sub

End Class
