' Part of the REPORTES form: it builds a local invoice-detail report and supports the form's
' report selection controls. generarreporte_local reads invoice headers for one company and date
' range, unpacks each header's packed detail string into product lines, and inserts one grid row
' per line. reporteinvdet and reporteinvdet2 add a date-filtered SQL fragment to the shared campos
' string, using the fechaini and fechafin values that the TB_3 and TB_4 Leave handlers set.
' CB_1_Leave refills CB_2 with report names for the chosen class, and the KeyPress handlers move
' focus along the form when Enter is pressed. Option Compare Text makes = and InStr without an
' explicit compare argument case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing


Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

  
    Private Sub generarreporte_local()

        ' Any failure jumps to mierror, which closes whatever readers and connections are open,
        ' restores the cursor and title, and shows the error text.
        On Error GoTo mierror


        Lb_8.Text = "Registros"
        DataGridView1.DataSource = ""
        reportename = ""
        rrLbx_32.Items.Clear()
        rrLbx_32.Visible = False
        ' CB_1_Leave returns at once while threat_in_iuse is non-empty, so setting it here stops
        ' class changes from requerying CB_2 after a report has run.
        threat_in_iuse = "en uso"
        Dim I As Integer
        ' The bounds become yyyyMMdd strings and are sent as varchar to BETWEEN, so both the first
        ' and the last day are included.
        fecIn = Format(fechaini, "yyyyMMdd")
        fecFi = Format(fechafin, "yyyyMMdd")


        Dim cadena_fra_detalle As String
        Dim pointer, codigo_data_det, cantidad_productos As Integer
        Dim cantidad_reg As String
        Dim temporal_l_r As Integer
        Dim temporal_c_t_r As String
        Dim c_t_r, qty As String
        Dim j, cantidad_reg_det As Integer

        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection4.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local

        datConnection3.Open()
        datConnection4.Open()

        Sql4.Parameters.Clear()
        Sql4.CommandText = "SELECT A7.[DOC_COMP],A7.[TIP_CONS], " & _
        "CAST(A7.FECHA_FRA AS VARCHAR) + ' ' + CONVERT(nvarchar(5), A7.[NOW], 108) FECHA_HORA ,C.PASSW ID, C.[NAME], " & _
        "A7.[TOTAL_FACT],A7.[DCTO],A7.[VALT1] IVA, A7.[VALT4] RTE_FTE, A7.[VALT5] RTE_IVA, A7.[RTE_ICA] RTE_ICA , " & _
        "A7.[VENDEDOR], A7.[FORMA_PAGO] [PLAZO (Días)] ,A7.[CAMPO1] [CAJA O BANCO], A7.[CAMPO2], A7.[VALT2], A7.[VALT3] ,A7.[OBSERV], " & _
        "A7.[CadenaFra] FROM cr_table7 A7, Cliente C WHERE A7.Company = C.Company AND A7.CLIENTE = C.APTO " & _
        "AND A7.Company = @camp1 AND A7.FECHA_FRA BETWEEN @camp2 AND @camp3"

        Sql4.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql4.Parameters.Add("@camp2", SqlDbType.VarChar).Value = fecIn
        Sql4.Parameters.Add("@camp3", SqlDbType.VarChar).Value = fecFi
        Sql4.Connection = datConnection4
        recSet4 = Sql4.ExecuteReader

        ' The reader is already open, so clearing the parameters only prepares the shared command
        ' for its next use.
        Sql4.Parameters.Clear()
        If recSet4.HasRows Then
            DataGridView1.DataSource = ""

            DataGridView1.DataSource = Nothing
            ' pointer stays 0, so every row is inserted at the top and the grid shows lines in the
            ' reverse of read order.
            pointer = 0

            Do While recSet4.Read

                ' Column 18 is CadenaFra, the packed detail string. Headers whose string is empty
                ' add no rows.
                cadena_fra_detalle = recSet4.Item(18)

                codigo_data_det = 0
                If cadena_fra_detalle <> "" Then
                    temporal_l_r = 0
                    j = 0
                    i = InStr(1, cadena_fra_detalle, "¤¤", CompareMethod.Text)
                    codigo_data_det = 1
                    ' The three characters after the "¤¤" marker give the product count, for
                    ' example "¤¤003" gives 3 items, numbered from 1.
                    cantidad_productos = Mid(cadena_fra_detalle, i + 2, 3)
                    cantidad_reg = ""
                    cantidad_reg_det = 0
                    c_t_r = ""
                    temporal_c_t_r = ""
                    qty = ""


                    Do While cantidad_productos >= codigo_data_det

                        ' temporal_l_r is the length of the item marker, meaning its digits plus
                        ' "~". For item 12 the marker "12~" has length 3.
                        If codigo_data_det > 99 Then

                            temporal_l_r = 4

                        ElseIf CInt(codigo_data_det) > 9 Then

                            temporal_l_r = 3

                        Else

                            temporal_l_r = 2

                        End If

                        ' The item's segment runs from just after its own "n~" marker up to the
                        ' next item's "n+1~" marker. For item 12 at position I, Mid starts at I+3
                        ' and takes j-I-3 characters.
                        I = InStr(1, cadena_fra_detalle, codigo_data_det.ToString & "~", CompareMethod.Text)
                        j = InStr(1, cadena_fra_detalle, CStr(codigo_data_det + 1) & "~", CompareMethod.Text)
                        cantidad_reg = Mid(cadena_fra_detalle, I + temporal_l_r, j - I - temporal_l_r)

                        ' Fields inside a segment are separated by "¬". Each step reads the text
                        ' before the next "¬", then drops that field and its separator. Field 1 is
                        ' the product code.
                        c_t_r = Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1)
                        cantidad_reg_det = Len(c_t_r)
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))

                        ' Field 2 is kept as the unit value. Fields 3 to 6 are skipped by the
                        ' steps that follow.
                        temporal_c_t_r = Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1)
                        cantidad_reg_det = Len(temporal_c_t_r)
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))

                        ' Field 7 is the quantity. The steps after it walk past fields 8 to 11
                        ' without keeping them.
                        qty = Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1)
                        cantidad_reg_det = Len(qty)
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))
                        cantidad_reg_det = Len(Mid(cantidad_reg, 1, InStr(1, cantidad_reg, "¬", CompareMethod.Text) - 1))
                        cantidad_reg = Mid(cantidad_reg, cantidad_reg_det + 2, Len(cantidad_reg))

                        ' Header columns by reader index: 0 to 4 are document, type, date and
                        ' time, client id and name; 6 is DCTO; 11, 12 and 13 are seller, term and
                        ' cash or bank; 17 is OBSERV. Characters 6 to 15 of the code are shown
                        ' trimmed. The line total is unit value times quantity, so "1500" and "2"
                        ' give 3000 with two decimals.
                        DataGridView1.Rows.Insert(pointer, New String() {recSet4.Item(0), recSet4.Item(1), recSet4.Item(2), recSet4.Item(3), recSet4.Item(4), Trim(Mid(c_t_r, 6, 10)), _
                        PEDIDO.descripcion_local(c_t_r), FormatNumber(qty, 2), FormatNumber(temporal_c_t_r, 2), recSet4.Item(6), FormatNumber((CDbl(temporal_c_t_r) * CDbl(qty)), 2), CStr(0), _
                        recSet4.Item(11), recSet4.Item(12), recSet4.Item(13), recSet4.Item(17)})

                        codigo_data_det = codigo_data_det + 1

                    Loop

                End If

            Loop

        End If
        recSet4.Close()
        Sql4.Parameters.Clear()

        datConnection3.Close()
        datConnection4.Close()

        Exit Sub
mierror:
        ' recSet4 is checked for Nothing because the error may occur before ExecuteReader has run.
        If recSet4 IsNot Nothing AndAlso Not recSet4.IsClosed Then recSet4.Close()
        If datConnection4.State = ConnectionState.Open Then datConnection4.Close()
        Sql3.Parameters.Clear()
        If Not recSet3.IsClosed Then recSet3.Close()
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        Cursor = System.Windows.Forms.Cursors.Default
        Text = titulo
        MsgBox("error " & Err.Description)

    End Sub


    ''' <summary>
    ''' Returns True and shows mensaje when the upper-cased name contains any of the keyword fields.
    ''' It returns False otherwise. No return type is declared, so the Boolean comes back as Object.
    ''' </summary>
    Function validacionSQL(ByVal name As String, ByVal mensaje As String)

        If InStr(1, UCase(name), delete) > 0 Or InStr(1, UCase(name), insert) > 0 Or InStr(1, UCase(name), update_1) > 0 Or InStr(1, UCase(name), back) > 0 Or InStr(1, UCase(name), select_1) > 0 Or InStr(1, UCase(name), drop_1) > 0 Or InStr(1, UCase(name), truncate_1) > 0 Or InStr(1, UCase(name), replace_1) > 0 Then
            MessageBox.Show(mensaje)
            validacionSQL = True
        Else
            validacionSQL = False
        End If

    End Function

    ''' <summary>
    ''' Reads the SQL fragment template in column 9 of recSet2, replaces its placeholder with date
    ''' conditions, and appends the result to campos after ", ". This means campos must already hold
    ''' at least one column. The checks for FILTROFECHAI and FILTROFECHAF come first because
    ''' FILTROFECHA is a prefix of both. Replacing only FILTROFECHA would leave a stray letter in
    ''' the text.
    ''' </summary>
    Private Sub reporteinvdet2()

        If InStr(1, recSet2(9), "FILTROFECHAI", CompareMethod.Text) > 0 Then

            ' The FILTROFECHAI case covers everything from the fixed start up to, but not
            ' including, fechaini, which gives the balance before the period.
            cfechainisub = " AND V1.[NOW] >= '" & "2000-01-01" & "' "
            ' Month and day are not zero-padded, so month 3 day 5 gives "-3-5". String.Replace is
            ' case-sensitive even though the InStr checks above are not.
            cfechafinsub = " AND V1.[NOW] < '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "'"

            campos = campos + ", " + recSet2(9).Replace("FILTROFECHAI", cfechainisub & cfechafinsub)

        ElseIf InStr(1, recSet2(9), "FILTROFECHAF", CompareMethod.Text) > 0 Then

            cfechainisub = " AND V1.[NOW] >= '" & "2000-01-01" & "' "
            ' The end bound adds 23:59:59.000 so that records on the last day are included.
            cfechafinsub = " AND V1.[NOW] <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"

            campos = campos + ", " + recSet2(9).Replace("FILTROFECHAF", cfechainisub & cfechafinsub)

        ElseIf InStr(1, recSet2(9), "FF.", CompareMethod.Text) > 0 Then

            ' Templates that refer to the FF alias filter on FF.DATE instead of V1.[NOW], using
            ' the same range.
            cfechainisub = " AND FF.DATE >= '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "' "
            cfechafinsub = " AND FF.DATE <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"

            campos = campos + ", " + recSet2(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)

        Else

            cfechainisub = " AND V1.[NOW] >= '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "' "
            cfechafinsub = " AND V1.[NOW] <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"

            campos = campos + ", " + recSet2(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)

        End If

    End Sub

    ''' <summary>
    ''' Same logic as reporteinvdet2, but it reads the template from column 9 of recSet.
    ''' </summary>
    Private Sub reporteinvdet()

        If InStr(1, recSet(9), "FILTROFECHAI", CompareMethod.Text) > 0 Then

            cfechainisub = " AND V1.[NOW] >= '" & "2000-01-01" & "' "
            cfechafinsub = " AND V1.[NOW] < '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "'"

            campos = campos + ", " + recSet(9).Replace("FILTROFECHAI", cfechainisub & cfechafinsub)

        ElseIf InStr(1, recSet(9), "FILTROFECHAF", CompareMethod.Text) > 0 Then

            cfechainisub = " AND V1.[NOW] >= '" & "2000-01-01" & "' "
            cfechafinsub = " AND V1.[NOW] <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"

            campos = campos + ", " + recSet(9).Replace("FILTROFECHAF", cfechainisub & cfechafinsub)

        ElseIf InStr(1, recSet(9), "FF.", CompareMethod.Text) > 0 Then

            cfechainisub = " AND FF.DATE >= '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "' "
            cfechafinsub = " AND FF.DATE <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"

            campos = campos + ", " + recSet(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)

        Else

            cfechainisub = " AND V1.[NOW] >= '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "' "
            cfechafinsub = " AND V1.[NOW] <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"

            campos = campos + ", " + recSet(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)

        End If
    End Sub

    Private Sub CB_2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CB_2.KeyPress

        ' Enter moves focus from CB_2 to the start-date box. Marking the key handled keeps the
        ' keystroke from reaching the control.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then

            e.Handled = True
            TB_3.Focus()

        End If

    End Sub

    Private Sub CB_1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CB_1.KeyPress

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then

            e.Handled = True
            CB_2.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Enter moves focus from the start date to the end date.
    ''' </summary>
    Private Sub TB_3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_3.KeyPress

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then

            e.Handled = True
            TB_4.Focus()


        End If

    End Sub

    ''' <summary>
    ''' A double-click fills in today's date. fechaini is only updated when the box is left.
    ''' </summary>
    Private Sub TB_3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_3.DoubleClick

        TB_3.Text = Date.Today

    End Sub

    Private Sub TB_3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_3.Leave

        ' An empty box is ignored, so fechaini keeps its earlier value.
        If TB_3.Text <> "" Then

            If IsDate(TB_3.Text) Then

                ' The raw text is kept in texto3. The box is then rewritten from the parsed date
                ' so it shows a consistent format.
                texto3 = TB_3.Text
                fechaini = CDate(TB_3.Text)
                TB_3.Text = fechaini

            Else

                ' Invalid text shows the aviso6 message and clears the box without changing
                ' fechaini.
                MessageBox.Show(aviso6)
                TB_3.Text = ""

            End If

        End If

    End Sub

    Private Sub TB_4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_4.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then

            e.Handled = True

            ' After the end date, focus goes to TB_5 if it is visible, otherwise TB_7, otherwise
            ' Button4.
            If TB_5.Visible = True Then

                TB_5.Focus()

            ElseIf TB_7.Visible = True Then

                TB_7.Focus()

            Else

                Button4.Focus()

            End If

        End If

    End Sub

    Private Sub TB_4_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_4.DoubleClick

        TB_4.Text = Date.Today

    End Sub

    Private Sub TB_4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_4.Leave

        ' Same validation as TB_3_Leave, but it stores the result in texto4 and fechafin.
        If TB_4.Text <> "" Then

            If IsDate(TB_4.Text) Then

                texto4 = TB_4.Text
                fechafin = CDate(TB_4.Text)
                TB_4.Text = fechafin

            Else

                MessageBox.Show(aviso6)
                TB_4.Text = ""

            End If

        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to CB_2. No Handles clause is attached.
    ''' </summary>
    Private Sub CB_6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then

            e.Handled = True
            CB_2.Focus()


        End If
    End Sub

    Private Sub CB_1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_1.Leave

        On Error GoTo mierror

        ' Skips the reload when the class has not changed since the last query (cached in combo1)
        ' or when threat_in_iuse is set.
        If combo1 = CB_1.Text OrElse threat_in_iuse <> "" Then

            Exit Sub
        End If

        combo1 = CB_1.Text


        conexionppal()

        Sql.Parameters.Clear()
        ' Report names are stored with a five-character prefix that SUBSTRING removes. A null
        ' ORDEN sorts as 99.
        Sql.CommandText = "Select SUBSTRING(A1.NAME,6,100) from [cr_parametrorep] A1 WHERE A1.CLASS = @clase AND A1.COMPANY = @empresa ORDER BY ISNULL(A1.ORDEN,99) ASC"
        Sql.Parameters.Add("@clase", SqlDbType.VarChar).Value = CB_1.Text
        Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        ' CB_2 is cleared only when the query returns rows, so a class with no entries leaves the
        ' previous list in place.
        If recSet.HasRows Then

            CB_2.Items.Clear()
            Do While recSet.Read

                CB_2.Items.Add(recSet(0))

                ' When T_e is "03", av_334 is inserted directly after av_333.
                If recSet(0) = av_333 And T_e = "03" Then

                    CB_2.Items.Add(av_334)

                End If
            Loop

        End If
        recSet.Close()
        datConnection.Close()

        ' Listing reports need no date range, so the date boxes and their labels are hidden.
        If CB_1.Text = "LISTADOS" Then

            TB_4.Visible = False
            TB_3.Visible = False
            rLb_3.Visible = False
            rLb_4.Visible = False

            Label2.Visible = False
            Label3.Visible = False

        ElseIf CB_1.Text = av_64 And InStr(1, permisos, "77S", CompareMethod.Text) > 0 Then


            CB_2.Items.Add(av_456)
            CB_2.Items.Add(av_459)

            TB_4.Visible = False
            TB_3.Visible = False
            rLb_3.Visible = False
            rLb_4.Visible = False

            Label2.Visible = False
            Label3.Visible = False

        ElseIf CB_1.Text = av_432 Then

            ' This class replaces the queried list with three fixed entries and does not change
            ' the visibility of the date controls.
            CB_2.Items.Clear()
            CB_2.Items.Add(av_433)
            CB_2.Items.Add(av_434)
            CB_2.Items.Add(av_436)


        Else

            TB_4.Visible = True
            TB_3.Visible = True
            rLb_3.Visible = True
            rLb_4.Visible = True

            Label2.Visible = True
            Label3.Visible = True

        End If

        Exit Sub
mierror:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = System.Windows.Forms.Cursors.Default
        Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

End Class
