' Fills the counterpart fields of the PEDIDO form from the database, and for payroll it builds the
' list of pay lines. call_Detalles_empleado_nomina first asks for confirmation. It then reads an
' employee's salary, pay period and encoded payroll-concept string, looks up each concept, adds a
' computed line to rrLbx_5 and finally calls calcpaque. call_Detalles branches on the shared
' nameform value to put a name into TB_14, taken from the supplier/employee table, the client
' table or a local server; for invoices it calls mostrar_controles_export to show or hide the
' currency controls. Both methods share the form-level Sql command, the recSet reader and
' datConnection, which conexionppal opens and each method closes on exit or in its error handler,
' except call_Detalles in local-server mode. Option Compare Text makes every string comparison
' here case-insensitive, including the nameform checks.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub call_Detalles_empleado_nomina()
        On Error GoTo cError
        'VALIDAR PERIODICIDAD DE PAGO
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = av_354
        Título = av_355
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        Dim periodo_w As Integer = 0
        ' Reset before the answer is checked, so it stays 0 when the user declines or no employee
        ' row is found.
        base_salud_pension = 0


        ' The prompt defaults to No through vbDefaultButton2, and a No returns before the list is
        ' cleared or a connection is opened.
        If Respuesta <> vbYes Then
            Exit Sub
        End If

        rrLbx_5.Items.Clear()

        conexionppal()


        ' The employee row is keyed by codempresa followed directly by the code in Lb_12; a null
        ' NOMINA becomes "_", so a missing payroll string is treated the same as a missing row.
        Sql.CommandText = "Select [NAME], IsNull(NOMINA, '_') CAMP_FINAL, SALARY, PERIOD_DAYS from [cr_table12] WHERE DOCUMENT = @doc AND COMPANY = @company"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@doc", codempresa & Lb_12.Text)
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then

            recSet.Read()

            code_Empleado = Lb_12.Text
            TB_14.Text = recSet(0)
            camp_Final_w = recSet(1)
            slary_campf = CDbl(recSet(2))
            periodo_w = recSet(3)

            ' The deduction base depends on PERIOD_DAYS: 15 halves the monthly SALARY, 30 uses it
            ' whole, and any other count prorates over a 30-day month, e.g. 1,200,000 with 10 days
            ' gives 1,200,000 / 30 * 10 = 400,000.
            If periodo_w = 15 Then
                base_salud_pension = slary_campf * 0.5
            ElseIf periodo_w = 30 Then
                base_salud_pension = slary_campf
            Else
                base_salud_pension = slary_campf / 30 * periodo_w
            End If

        Else
            camp_Final_w = "_"
        End If
        recSet.Close()

        ' "_" comes from a NULL NOMINA column or a missing employee row, meaning the employee has no payroll codes. This
        ' jumps past the loop and shows av_353 after closing the connection.
        If camp_Final_w = "_" Then
            GoTo ControlError
        End If

        Dim n_4 As Integer = 0
        Dim cp0 As Integer = 0
        Dim cp1 As Integer = 0
        ' NOMINA packs its entries as numbered markers, and the three digits after "¤¤" give the
        ' entry count ult_1; e.g. "1~005¬4¬2~010¬150000¬3~¤¤002" gives ult_1 = 2.
        Dim select_d As Integer = InStr(1, camp_Final_w, "¤¤", vbTextCompare)
        Dim m As Integer = 1
        Dim ult_1 As Integer = CInt(Mid(camp_Final_w, select_d + 2, 3))
        Dim Acd As String = ""
        Dim nam_Lng As Integer = 0
        Dim cad As String = ""
        Dim cad_2 As String = ""

        'cp0, cp1 son los limites de posiciones para la búsqueda
        Do Until m > ult_1
            ' n_4 is the marker length, the digits of m plus the "~": 2 for 1 to 9, 3 for 10 to
            ' 99, 4 from 100 on.
            If m > 99 Then
                n_4 = 4
            ElseIf m > 9 Then
                n_4 = 3
            Else
                n_4 = 2
            End If
            cp0 = InStr(1, camp_Final_w, m.ToString() & "~", vbTextCompare)
            cp1 = InStr(1, camp_Final_w, (m + 1).ToString() & "~", vbTextCompare)

            ' Traced on the example: for m = 1, cp0 = 1 and cp1 = 9, so Acd = Mid(s, 3, 6) =
            ' "005¬4¬".
            Acd = Mid(camp_Final_w, cp0 + n_4, cp1 - cp0 - n_4)

            ' The first "¬" field is the concept code (cad = "005") and the second is the rate or
            ' amount (cad_2 = "4"); each Mid drops one field and its separator from Acd.
            cad = Mid(Acd, 1, InStr(1, Acd, "¬", vbTextCompare) - 1)
            nam_Lng = Len(cad)
            Acd = Mid(Acd, nam_Lng + 2, Len(Acd))
            cad_2 = Mid(Acd, 1, InStr(1, Acd, "¬", vbTextCompare) - 1)
            nam_Lng = Len(cad_2)
            Acd = Mid(Acd, nam_Lng + 2, Len(Acd))
            ' The concept is looked up under the fixed company "NOMIN" with document "NOMIN" &
            ' cad; a code that is not found adds no row, but m still advances.
            Sql.CommandText = "Select DESCR, OBSERV, TIPO from [cr_table11] WHERE DOCUMENT = @doc AND COMPANY = 'NOMIN'"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@doc", "NOMIN" & cad)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()
                ' Row columns are the sequence number, concept code, DESCR, OBSERV, the rate as
                ' given, quantity 1, the computed value twice, and the period start and end dates.
                Dim listdetcli As New ListViewItem((rrLbx_5.Items.Count + 1).ToString)
                listdetcli.SubItems.Add(cad)
                listdetcli.SubItems.Add(recSet(0))
                listdetcli.SubItems.Add(recSet(1))
                listdetcli.SubItems.Add(FormatNumber(cad_2, 2))
                listdetcli.SubItems.Add(FormatNumber(1, 2))
                ' TIPO "R" gives a negative deduction on base_salud_pension. Otherwise a cad_2
                ' above 100 is a fixed amount and 100 or less is a percentage of the full salary.
                ' With a salary of 1,000,000 over 15 days and cad_2 = 4, an R line is 500,000 *
                ' 0.04 * -1 = -20,000 and any other type is 40,000; cad_2 = 150000 gives 150,000.
                If recSet(2) = "R" Then 'DESCUENTO
                    val5 = base_salud_pension * (CDbl(cad_2) / 100) * -1
                ElseIf CDbl(cad_2) > 100 Then
                    val5 = CDbl(cad_2)
                Else
                    val5 = slary_campf * (CDbl(cad_2) / 100)
                End If
                listdetcli.SubItems.Add(FormatNumber(val5, 2))
                listdetcli.SubItems.Add(FormatNumber(val5, 2))
                ' The start date counts back periodo_w - 1 days from fecha_pago, so the range
                ' covers periodo_w days inclusive; e.g. 15 days ending on the 30th start on the
                ' 16th.
                fecha_ini_nom = DateAdd("d", (periodo_w - 1) * -1, fecha_pago)
                listdetcli.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                fecha_fin_nom = fecha_pago
                listdetcli.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))
                rrLbx_5.Items.Add(listdetcli)

            End If 'recSet.HasRows Then

            recSet.Close()
            ' Scrolls the list so the newest line is in view.
            If rrLbx_5.Items.Count > 0 Then rrLbx_5.Items(rrLbx_5.Items.Count - 1).EnsureVisible()
            m += 1
        Loop
        ' Runs once, after every line is in the list and while the connection is still open.
        calcpaque()

' Reached both after the loop and by the jump for an employee with no payroll codes; av_353 is
' shown only in the second case.
ControlError:
        datConnection.Close()
        If camp_Final_w = "_" Then
            MessageBox.Show(av_353)
        End If

        Exit Sub

cError:
        ' Closes whatever the failing step left open so the shared reader and connection can be
        ' reused; lines already added stay in the list.
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Looks up the counterpart name for the form mode held in nameform; a missing row shows av_97
    ''' and leaves TB_14 unchanged, and a mode not listed does no lookup.
    ''' </summary>
    Private Sub call_Detalles()
        On Error GoTo cError
        ' In local-server mode the shared connection is neither opened here nor closed at the end,
        ' so branches that query datConnection need it already open.
        If hab_server_local <> "S" Then conexionppal()
        If nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then

            ' COMPRA and NUEVO_GASTO take the code from Lb_12 and PAGO takes it from Lb_15; all of
            ' them key cr_table12 by codempresa plus the code, with no separator.
            code_Empleado = Lb_12.Text

            Sql.CommandText = "Select NAME from [cr_table12] WHERE DOCUMENT = @doc AND COMPANY = @company"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@doc", codempresa & Lb_12.Text)
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()

                TB_14.Text = recSet(0)

            Else
                MsgBox(av_97)
            End If
            recSet.Close()

        ElseIf nameform = "PAGO" Then
            Sql.CommandText = "Select NAME from [cr_table12] WHERE DOCUMENT = @doc AND COMPANY = @company"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@doc", codempresa & Lb_15.Text)
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()

                TB_14.Text = recSet(0)

            Else
                MsgBox(av_97)
            End If
            recSet.Close()

        ElseIf nameform = "PEDIDO" Then

            ' cr_table2 is keyed as codempresa & "_" & code, unlike cr_table12.
            Sql.CommandText = "Select NAME from [cr_table2] WHERE DOCUMENT = @doc AND COMPANY = @company"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@doc", codempresa & "_" & Lb_12.Text)
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()

                TB_14.Text = recSet(0)

            Else
                MsgBox(av_97)
            End If
            recSet.Close()

        ElseIf nameform = "PAGOPRESTAMO" Then
            Sql.CommandText = "Select NAME from [cr_table2] WHERE DOCUMENT = @doc AND COMPANY = @company"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@doc", codempresa & "_" & Lb_15.Text)
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()

                TB_14.Text = recSet(0)
                ' Only the PAGOPRESTAMO lookup locks TB_14 after it succeeds.
                TB_14.Enabled = False

            Else
                MsgBox(av_97)
            End If
            recSet.Close()

        ElseIf nameform = "FACTURA" Then

            ' Local-server invoices query Cliente over a separate connection to master at
            ' ruta_local, matching on APTO instead of the composite DOCUMENT key.
            If hab_server_local = "S" Then
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()

                Sql3.CommandText = "Select [NAME], [PASSW] from Cliente WHERE APTO = @apto AND COMPANY = @company"
                Sql3.Parameters.Clear()
                Sql3.Parameters.AddWithValue("@apto", Lb_12.Text)
                Sql3.Parameters.AddWithValue("@company", codempresa)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                If recSet3.HasRows Then

                    recSet3.Read()

                    TB_14.Text = recSet3(0)
                    ' Lb_46 receives PASSW, and code_client is set only when the client is found.
                    Lb_46.Text = recSet3(1)
                    code_client = Lb_12.Text

                Else
                    MsgBox(av_97)
                End If

                ' An empty TB_7 is defaulted to 0 formatted with two decimals.
                If TB_7.Text = "" Then
                    val3 = 0
                    TB_7.Text = FormatNumber(val3, 2)
                End If
                recSet3.Close()

                ' CB_31 defaults to "0"; an empty CB_30 then receives banco_seleccionado on this
                ' path and "Caja.Gral" on the other.
                If CB_31.Text = "" Then
                    CB_31.Text = "0"
                End If
                If CB_30.Text = "" And CB_31.Text = "0" Then
                    CB_30.Text = banco_seleccionado
                ElseIf CB_30.Text = "" And CB_31.Text = "0" Then
                    CB_30.Text = "Caja.Gral"
                End If
                recSet3.Close()
                datConnection3.Close()
            Else
                Sql.CommandText = "Select [NAME], [PASSW], IsNull(TIP_TRIB, '1') from [cr_table2] WHERE DOCUMENT = @doc AND COMPANY = @company"
                Sql.Parameters.Clear()
                Sql.Parameters.AddWithValue("@doc", codempresa & "_" & Lb_12.Text)
                Sql.Parameters.AddWithValue("@company", codempresa)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then

                    recSet.Read()

                    TB_14.Text = recSet(0)
                    Lb_46.Text = recSet(1)
                    code_client = Lb_12.Text
                    ' A null TIP_TRIB reads as '1'; mostrar_controles_export runs only when the
                    ' client row exists.
                    tip_tributo_exportador = recSet(2)
                    mostrar_controles_export()

                Else
                    MsgBox(av_97)
                End If

                If TB_7.Text = "" Then
                    val3 = 0
                    TB_7.Text = FormatNumber(val3, 2)
                End If
                recSet.Close()

                If CB_31.Text = "" Then
                    CB_31.Text = "0"
                End If
                If CB_30.Text = "" And CB_31.Text = "0" Then
                    CB_30.Text = "Caja.Gral"
                ElseIf CB_30.Text = "" And CB_31.Text = "0" Then
                    CB_30.Text = "Caja.Gral"
                End If

                ' With more than 8 columns the list carries a document number in column 10 of its
                ' first row, which an invoice begun without lines does not have yet.
                If rLbx_2.Columns.Count > 8 And rLbx_2.Items.Count > 0 Then
                    Sql.CommandText = "Select ADRESS from [cr_table22] WHERE DOC_COMP = @doccomp AND COMPANY = @company"
                    Sql.Parameters.Clear()
                    Sql.Parameters.AddWithValue("@doccomp", rLbx_2.Items(0).SubItems(10).Text)
                    Sql.Parameters.AddWithValue("@company", codempresa)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    If recSet.HasRows Then

                        recSet.Read()
                        CB_32.Text = recSet(0)

                    End If
                    recSet.Close()

                End If
            End If

            ' The salesperson is the first user of type V or A whose MAIL begins with the two
            ' characters in vend_pedido, excluding one fixed support address; this lookup runs on
            ' datConnection in both server modes.
            If vend_pedido <> "" Then
                Sql.CommandText = "Select TOP 1 B.[NAME] from cr_table2 B WHERE B.COMPANY = @company AND B.MAIL <> 'soporte@garviro.com.co' AND (B.TIPO = 'V' OR TIPO = 'A') AND SUBSTRING(B.MAIL,1,2) = @vend"
                Sql.Parameters.Clear()
                Sql.Parameters.AddWithValue("@company", codempresa)
                Sql.Parameters.AddWithValue("@vend", vend_pedido)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then

                    recSet.Read()
                    TB_52.Text = recSet(0)

                End If
                recSet.Close()
            End If

        ElseIf nameform = "COBRO" And rLbx_2.Items.Count > 0 Then
            ' @company is added before the branch because every COBRO query uses it.
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@company", codempresa)
            ' A document number of 0 in column 1 of the first row means Lb_15 already holds the
            ' client code. Selecting @cod as a second column lets the shared read below fill Lb_15
            ' in both cases.
            If CDbl(rLbx_2.Items(0).SubItems(1).Text) = 0 Then
                Sql.CommandText = "Select NAME, @cod from [cr_table2] WHERE DOCUMENT = @doc AND COMPANY = @company"
                Sql.Parameters.AddWithValue("@cod", Lb_15.Text)
                Sql.Parameters.AddWithValue("@doc", codempresa & "_" & Lb_15.Text)
            Else
                ' Otherwise the client is found through the document in cr_table7 and its detail
                ' lines, taking the first match; with more than 8 columns the TIP_CONS in column 8
                ' must also match, with null compared as empty.
                If rLbx_2.Columns.Count > 8 Then
                    Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @company AND A7.DOC_COMP = @doccomp AND IsNull(A7.[TIP_CONS],'') = @tipcons"
                    Sql.Parameters.AddWithValue("@doccomp", rLbx_2.Items(0).SubItems(1).Text)
                    Sql.Parameters.AddWithValue("@tipcons", rLbx_2.Items(0).SubItems(8).Text)
                Else
                    Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @company AND A7.DOC_COMP = @doccomp"
                    Sql.Parameters.AddWithValue("@doccomp", rLbx_2.Items(0).SubItems(1).Text)
                End If
            End If

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()

                TB_14.Text = recSet(0)
                ' Lb_15 is overwritten with the APTO found, so later steps use the resolved client
                ' code.
                Lb_15.Text = recSet(1)

            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "ANTICIPO_CL" Then
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@company", codempresa)
            ' An ant_select of 0 means Lb_15 is taken as the client code; any other value is used
            ' as the document number that leads to the client.
            If ant_select = 0 Then
                Sql.CommandText = "Select NAME, @cod from [cr_table2] WHERE DOCUMENT = @doc AND COMPANY = @company"
                Sql.Parameters.AddWithValue("@cod", Lb_15.Text)
                Sql.Parameters.AddWithValue("@doc", codempresa & "_" & Lb_15.Text)
            Else
                If rLbx_2.Columns.Count > 8 Then
                    Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @company AND A7.DOC_COMP = @doccomp"
                Else
                    Sql.CommandText = "Select TOP 1 A2.NAME, A2.APTO from [cr_table2] A2, [cr_table7] A7, [cr_table7det] B7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A2.COMPANY = B7.COMPANY AND B7.APTO = A2.APTO AND A7.COMPANY = @company AND A7.DOC_COMP = @doccomp"
                End If
                Sql.Parameters.AddWithValue("@doccomp", ant_select)
            End If
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()

                TB_14.Text = recSet(0)
                Lb_15.Text = recSet(1)

            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        ElseIf nameform = "ANTICIPO_PV" Then
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@company", codempresa)
            If ant_select = 0 Then
                Sql.CommandText = "Select NAME, @cod from [cr_table12] WHERE DOCUMENT = @doc AND COMPANY = @company"
                Sql.Parameters.AddWithValue("@cod", Lb_15.Text)
                Sql.Parameters.AddWithValue("@doc", codempresa & Lb_15.Text)
            Else
                ' The join matches PROVEEDOR against DOCUMENT with its first five characters
                ' removed.
                Sql.CommandText = "Select TOP 1 A12.NAME, A16.PROVEEDOR from [cr_table12] A12, [cr_table16] A16 WHERE A12.COMPANY = A16.COMPANY AND A16.PROVEEDOR = SUBSTRING(A12.DOCUMENT,6,25) AND A16.COMPANY = @company AND A16.DOC_COMP = @doccomp"
                Sql.Parameters.AddWithValue("@doccomp", ant_select)
            End If
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then

                recSet.Read()

                TB_14.Text = recSet(0)
                Lb_15.Text = recSet(1)

            Else
                MsgBox(av_97)
            End If
            recSet.Close()
        End If

        ' In local-server mode datConnection is left open for the caller.
        If hab_server_local = "S" Then Exit Sub
        datConnection.Close()

        Exit Sub

cError:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        ' recSet3 is checked for Nothing because it may never have been assigned.
        If recSet3 IsNot Nothing AndAlso recSet3.IsClosed = False Then recSet3.Close()
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Shows the CB_53 currency selector and the rLb_54/TB_54 pair when hab_Pos_m_fe is "D",
    ''' placing them left to right after CB_39 at its height with a width of 100 each; otherwise it
    ''' hides them together with rLb_55 and TB_55.
    ''' </summary>
    Private Sub mostrar_controles_export()
        If hab_Pos_m_fe = "D" Then
            rLb_53.Text = av_460
            rLb_53.Left = rLb_39.Left + rLb_39.Width
            rLb_53.Top = rLb_39.Top
            rLb_53.Width = 100
            CB_53.Left = CB_39.Left + CB_39.Width
            CB_53.Top = CB_39.Top
            CB_53.Width = 100

            rLb_54.Text = av_461
            rLb_54.Left = rLb_53.Left + rLb_53.Width
            rLb_54.Top = rLb_53.Top
            rLb_54.Width = 100
            TB_54.Left = CB_53.Left + CB_53.Width
            TB_54.Top = CB_53.Top
            TB_54.Width = 100

            rLb_53.Visible = True
            rLb_54.Visible = True
            CB_53.Visible = True
            TB_54.Visible = True

            ' The currency list is rebuilt on every call, so repeated calls do not duplicate
            ' entries, and COP is selected by default.
            CB_53.Items.Clear()
            CB_53.Items.Add("COP")
            CB_53.Items.Add("USD")
            CB_53.Items.Add("EUR")
            CB_53.Items.Add("GBP")
            CB_53.Text = "COP"
        Else
            rLb_53.Visible = False
            rLb_54.Visible = False
            rLb_55.Visible = False
            CB_53.Visible = False
            TB_54.Visible = False
            TB_55.Visible = False
        End If
    End Sub
End Class
