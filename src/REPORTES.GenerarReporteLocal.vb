' Builds sales and inventory reports on a Windows form and handles the keyboard and combo-box
' input that drives them. The local report reads invoice headers for the selected company and date
' range from a local SQL Server, then unpacks each header's packed detail string into one grid row
' per item. Two filter builders read column 9 of the current reader row, substitute a date-range
' condition for a placeholder and append the result to the shared campos text. The date boxes
' store validated values in fechaini and fechafin, which the local report and both filter builders
' read. Alt shortcuts on the form clear, print, export or run the report, either synchronously on
' the local server or through BackgroundWorker1.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both connections are opened, but only datConnection4 runs the query. Dates go in as yyyyMMdd
    ''' text and are matched against FECHA_FRA with BETWEEN. Any runtime error jumps to Salir, which
    ''' closes whatever is still open and reports Err.Description.
    ''' </summary>
    Private Sub generarreporte_local()

        On Error GoTo Salir

        Lb_8.Text = "Registros"
        DataGridView1.DataSource = Nothing

        reportename = ""
        rrLbx_32.Items.Clear()
        rrLbx_32.Visible = False
        ' Any non-empty value here makes CB_1_Leave return early, so the report list is not
        ' reloaded after this runs.
        threat_in_iuse = "en uso"
        fecIn = Format(fechaini, "yyyyMMdd")
        fecFi = Format(fechafin, "yyyyMMdd")

        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection4.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local

        datConnection3.Open()
        datConnection4.Open()

        Sql4.Parameters.Clear()
        Sql4.CommandText = "SELECT A7.[DOC_COMP],A7.[TIP_CONS], " & _
        "CAST(A7.FECHA_FRA AS VARCHAR) + ' ' + CONVERT(nvarchar(5), A7.[NOW], 108) FECHA_HORA ,C.PASSW ID, C.[NAME], A7.[TOTAL_FACT],A7.[DCTO],A7.[VALT1] IVA, A7.[VALT4] RTE_FTE, " & _
        "A7.[VALT5] RTE_IVA, A7.[RTE_ICA] RTE_ICA , " & _
        "A7.[VENDEDOR], A7.[FORMA_PAGO] [PLAZO (Días)] ,A7.[CAMPO1] [CAJA O BANCO], A7.[CAMPO2], A7.[VALT2], A7.[VALT3] ,A7.[OBSERV], A7.[CadenaFra] " & _
        "FROM cr_table7 A7, Cliente C WHERE A7.Company = C.Company AND A7.CLIENTE = C.APTO AND A7.Company = @camp1 AND A7.FECHA_FRA BETWEEN @camp2 AND @camp3"
        Sql4.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql4.Parameters.Add("@camp2", SqlDbType.VarChar).Value = fecIn
        Sql4.Parameters.Add("@camp3", SqlDbType.VarChar).Value = fecFi
        Sql4.Connection = datConnection4
        recSet4 = Sql4.ExecuteReader

        Sql4.Parameters.Clear()

        ' Headers with no detail string add no rows. A header with N items adds N rows, all
        ' sharing that header's columns.
        If recSet4.HasRows Then
            DataGridView1.DataSource = Nothing
            ' i_reng stays 0 throughout, so each row is inserted at the top of the grid and the
            ' final order is the reverse of reading order.
            Dim i_reng As Integer = 0

            While (recSet4.Read())
                ' Column 18 is CadenaFra, the packed detail text that the rest of the loop parses.
                Dim cadena_det As String = recSet4(18)
                If cadena_det <> "" Then

                    Dim i_long, i_inicio, i_final As Integer

                    i_long = 0
                    i_inicio = 0
                    i_final = 0
                    Dim ini_det As Integer = InStr(1, cadena_det, "¤¤", CompareMethod.Text) 'comienza la informacion del detalle
                    Dim i_reng1 As Integer = 1
                    ' The three characters after the "¤¤" marker hold the item count. For example,
                    ' "¤¤003" gives three passes of the loop below.
                    Dim numero_ciclos As Integer = Mid(cadena_det, ini_det + 2, 3)

                    Dim cad_det1 As String = ""
                    Dim long_det1 As Integer = 0

                    Dim cad_det_val1 As String = ""

                    Dim total_producto, impuesto_producto As String
                    impuesto_producto = ""
                    total_producto = ""
                    While numero_ciclos >= i_reng1

                        ' i_long is the length of the item marker, digits plus "~". Items 1 to 9
                        ' use 2 (for example "7~"), items 10 to 99 use 3 and items from 100 up use
                        ' 4.
                        If i_reng1 > 99 Then
                            i_long = 4
                        ElseIf i_reng1 > 9 Then
                            i_long = 3
                        Else : i_long = 2
                        End If
                        ' The item text is taken as everything between the marker "n~" and the
                        ' next marker "(n+1)~". For item 3, that is the text after "3~" up to
                        ' "4~".
                        i_inicio = InStr(1, cadena_det, i_reng1.ToString & "~", CompareMethod.Text)
                        i_final = InStr(1, cadena_det, (i_reng1 + 1).ToString & "~", CompareMethod.Text)

                        cad_det1 = Mid(cadena_det, i_inicio + i_long, i_final - i_inicio - i_long)

                        ' Fields inside an item are separated by "¬". The first field is kept
                        ' whole; characters 6 to 15 of it appear in the grid as the code, and the
                        ' whole field is passed to PEDIDO.descripcion_local.
                        cad_det_val1 = Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1)

                        long_det1 = Len(cad_det_val1)

                        ' Each cut drops the field just read plus its separator, because Mid is
                        ' 1-based. For example, "ABC¬19¬..." yields a field of length 3, and Mid
                        ' from position 5 leaves "19¬...".
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        ' The second field is kept in impuesto_producto.
                        impuesto_producto = Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1)

                        long_det1 = Len(impuesto_producto)

                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        ' Fields 3 to 6 are skipped with the same read-then-cut step, so
                        ' total_producto below ends up holding the seventh field.
                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        total_producto = Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1)

                        long_det1 = Len(total_producto)

                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        ' Fields 8 to 11 are skipped so that cad_det1 is fully consumed. Their
                        ' values are not used.
                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        long_det1 = Len(Mid(cad_det1, 1, InStr(1, cad_det1, "¬", CompareMethod.Text) - 1))
                        cad_det1 = Mid(cad_det1, long_det1 + 2, Len(cad_det1))

                        ' The row mixes header columns with parsed item fields: 0-4 document,
                        ' type, date and time, client id and name; 6 DCTO; 11 VENDEDOR; 12 PLAZO;
                        ' 13 CAJA O BANCO; and 17 OBSERV. The computed column multiplies the two
                        ' parsed fields as numbers, so "0.19" and "1000" give 190.00.
                        DataGridView1.Rows.Insert(i_reng, New String() {recSet4(0), _
                        recSet4(1), _
                        recSet4(2), _
                        recSet4(3), _
                        recSet4(4), _
                        Trim(Mid(cad_det_val1, 6, 10)), _
                        PEDIDO.descripcion_local(cad_det_val1), _
                        FormatNumber(total_producto, 2), _
                        FormatNumber(impuesto_producto, 2), _
                        recSet4(6), _
                         FormatNumber((impuesto_producto * total_producto), 2), 0, _
                         recSet4(11), _
                         recSet4(12), _
                         recSet4(13), _
                         recSet4(17)})

                        i_reng1 = i_reng1 + 1

                    End While
                End If
            End While
        End If

        recSet4.Close()

        Sql4.Parameters.Clear()

        datConnection3.Close()
        datConnection4.Close()
        Exit Sub
' Error cleanup checks each reader and connection before closing it, so it can run no matter how
' far the method got. It then restores the cursor and title and shows the error text.
Salir:
        Sql3.Parameters.Clear()
        If recSet3.IsClosed = False Then recSet3.Close()
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        If recSet4 IsNot Nothing AndAlso recSet4.IsClosed = False Then recSet4.Close()
        If datConnection4.State = ConnectionState.Open Then datConnection4.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' No As clause is given, so the result is a Boolean returned as Object. The name is
    ''' upper-cased and checked for each keyword held in the fields delete, insert, update_1, back,
    ''' select_1, drop_1, truncate_1 and replace_1. A single match shows mensaje and returns True;
    ''' no match returns False.
    ''' </summary>
    Public Function validacionSQL(ByVal name As String, _
       ByVal mensaje As String)

        ' Validaciones
        If InStr(1, UCase(name), delete) > 0 Or _
            InStr(1, UCase(name), insert) > 0 Or _
            InStr(1, UCase(name), update_1) > 0 Or _
            InStr(1, UCase(name), back) > 0 Or _
            InStr(1, UCase(name), select_1) > 0 Or _
            InStr(1, UCase(name), drop_1) > 0 Or _
            InStr(1, UCase(name), truncate_1) > 0 Or _
            InStr(1, UCase(name), replace_1) > 0 _
            Then
            ' -- Mensaje
            MessageBox.Show(mensaje)

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This is the same logic as reporteinvdet, but it reads recSet2 instead of recSet. The
    ''' FILTROFECHAI and FILTROFECHAF checks must come before the generic case, because both names
    ''' contain FILTROFECHA.
    ''' </summary>
    Private Sub reporteinvdet2()
        If InStr(1, recSet2(9), "FILTROFECHAI", CompareMethod.Text) > 0 Then
            ' FILTROFECHAI means everything from the fixed floor date up to, but not including,
            ' the start date. This is the range before the report period begins.
            cfechainisub = " AND V1.[NOW] >= '2000-01-01' "
            cfechafinsub = " AND V1.[NOW] < '" + fechaini.Year.ToString + "-" + fechaini.Month.ToString + "-" + fechaini.Day.ToString + "'"
            campos = campos + ", " + recSet2(9).Replace("FILTROFECHAI", cfechainisub & cfechafinsub)
        ElseIf InStr(1, recSet2(9), "FILTROFECHAF", CompareMethod.Text) > 0 Then
            cfechainisub = " AND V1.[NOW] >= '2000-01-01' "
            ' The end bound adds 23:59:59.000 so the whole last day is included. Months and days
            ' below 10 are written without a leading zero.
            cfechafinsub = " AND V1.[NOW] <= '" + fechafin.Year.ToString + "-" + fechafin.Month.ToString + "-" + fechafin.Day.ToString + " 23:59:59.000'"
            campos = campos + ", " + recSet2(9).Replace("FILTROFECHAF", cfechainisub & cfechafinsub)
        ElseIf InStr(1, recSet2(9), "FF.", CompareMethod.Text) > 0 Then
            ' validacion para en un reporte usar arias tablas con diferentes nombre para el campo de la fechsa , el dato que contenga el que se introduzca debe tener FF antes del .
            cfechainisub = " AND FF.DATE >= '" + fechaini.Year.ToString + "-" + fechaini.Month.ToString + "-" + fechaini.Day.ToString + "' "
            ' When the column text refers to FF., the range is applied to FF.DATE instead of
            ' V1.[NOW], so a report can join a table whose date column has a different name.
            cfechafinsub = " AND FF.DATE <= '" + fechafin.Year.ToString + "-" + fechafin.Month.ToString + "-" + fechafin.Day.ToString + " 23:59:59.000'"
            campos = campos + ", " + recSet2(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)

        Else
            cfechainisub = " AND V1.[NOW] >= '" + fechaini.Year.ToString + "-" + fechaini.Month.ToString + "-" + fechaini.Day.ToString + "' "
            cfechafinsub = " AND V1.[NOW] <= '" + fechafin.Year.ToString + "-" + fechafin.Month.ToString + "-" + fechafin.Day.ToString + " 23:59:59.000'"
            campos = campos + ", " + recSet2(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)
        End If
    End Sub

    ''' <summary>
    ''' Each call appends ", " plus column 9 of the current recSet row to campos, with its
    ''' placeholder replaced by a date condition built from fechaini and fechafin. The caller must
    ''' have positioned recSet on a row first.
    ''' </summary>
    Private Sub reporteinvdet()

        If InStr(1, recSet(9), "FILTROFECHAI", CompareMethod.Text) > 0 Then
            cfechainisub = " AND V1.[NOW] >= '2000-01-01' "
            cfechafinsub = " AND V1.[NOW] < '" + fechaini.Year.ToString + "-" + fechaini.Month.ToString + "-" + fechaini.Day.ToString + "'"
            campos = campos + ", " + recSet(9).Replace("FILTROFECHAI", cfechainisub & cfechafinsub)
        ElseIf InStr(1, recSet(9), "FILTROFECHAF", CompareMethod.Text) > 0 Then
            cfechainisub = " AND V1.[NOW] >= '2000-01-01' "
            cfechafinsub = " AND V1.[NOW] <= '" + fechafin.Year.ToString + "-" + fechafin.Month.ToString + "-" + fechafin.Day.ToString + " 23:59:59.000'"
            campos = campos + ", " + recSet(9).Replace("FILTROFECHAF", cfechainisub & cfechafinsub)
        ElseIf InStr(1, recSet(9), "FF.", CompareMethod.Text) > 0 Then
            ' validacion para en un reporte usar arias tablas con diferentes nombre para el campo de la fechsa , el dato que contenga el que se introduzca debe tener FF antes del .
            cfechainisub = " AND FF.DATE >= '" + fechaini.Year.ToString + "-" + fechaini.Month.ToString + "-" + fechaini.Day.ToString + "' "
            cfechafinsub = " AND FF.DATE <= '" + fechafin.Year.ToString + "-" + fechafin.Month.ToString + "-" + fechafin.Day.ToString + " 23:59:59.000'"
            campos = campos + ", " + recSet(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)

        Else
            cfechainisub = " AND V1.[NOW] >= '" + fechaini.Year.ToString + "-" + fechaini.Month.ToString + "-" + fechaini.Day.ToString + "' "
            cfechafinsub = " AND V1.[NOW] <= '" + fechafin.Year.ToString + "-" + fechafin.Month.ToString + "-" + fechafin.Day.ToString + " 23:59:59.000'"
            campos = campos + ", " + recSet(9).Replace("FILTROFECHA", cfechainisub & cfechafinsub)

        End If

    End Sub

    ''' <summary>
    ''' The Enter handlers step focus CB_1 to CB_2 to TB_3 to TB_4. Setting Handled stops the Enter
    ''' key from also reaching the control.
    ''' </summary>
    Private Sub CB_2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CB_2.KeyPress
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

    Private Sub TB_3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_3.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            TB_4.Focus()
        End If
    End Sub
    ''' <summary>
    ''' A double-click fills in today's date. The Leave handler then checks it and stores it in
    ''' fechaini.
    ''' </summary>
    Private Sub TB_3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_3.DoubleClick
        TB_3.Text = Date.Today
    End Sub

    ''' <summary>
    ''' An empty box is left as it is, and fechaini keeps its previous value. A valid date is stored
    ''' in texto3 and fechaini, then written back in the standard date format. Invalid text shows
    ''' aviso6 and clears the box.
    ''' </summary>
    Private Sub TB_3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_3.Leave
        If TB_3.Text = "" Then 'aqui es el verificador 
        ElseIf IsDate(TB_3.Text) = True Then
            texto3 = TB_3.Text
            fechaini = TB_3.Text
            TB_3.Text = fechaini
        Else
            MessageBox.Show(aviso6)
            TB_3.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Focus moves to the next visible optional filter box, TB_5 first and then TB_7; if neither is
    ''' visible, it moves to the run button.
    ''' </summary>
    Private Sub TB_4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_4.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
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

    ''' <summary>
    ''' Same checks as TB_3_Leave, but the result goes to texto4 and fechafin, the end of the report
    ''' range.
    ''' </summary>
    Private Sub TB_4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_4.Leave
        If TB_4.Text = "" Then 'aqui es el verificador 
        ElseIf IsDate(TB_4.Text) = True Then
            texto4 = TB_4.Text
            fechafin = TB_4.Text
            TB_4.Text = fechafin
        Else
            MessageBox.Show(aviso6)
            TB_4.Text = ""
        End If

    End Sub
    Private Sub CB_6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            CB_2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Reloads the report list in CB_2 only when the class has changed and no local report has
    ''' marked threat_in_iuse. combo1 is updated before the query runs, so a failed load is not
    ''' retried until the class text changes.
    ''' </summary>
    Private Sub CB_1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_1.Leave
        On Error GoTo Salir
        If combo1 = CB_1.Text OrElse threat_in_iuse <> "" Then
            Exit Sub

        End If
        combo1 = CB_1.Text
        conexionppal()
        Sql.Parameters.Clear()
        ' SUBSTRING from position 6 drops the first five characters of each stored name. Rows with
        ' no ORDEN are sorted as if ORDEN were 99.
        Sql.CommandText = "Select SUBSTRING(A1.NAME,6,100) from [cr_parametrorep] A1 WHERE A1.CLASS = @clase AND A1.COMPANY = @empresa ORDER BY ISNULL(A1.ORDEN,99) ASC"
        Sql.Parameters.Add("@clase", SqlDbType.VarChar).Value = CB_1.Text
        Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            CB_2.Items.Clear()
            While recSet.Read()
                CB_2.Items.Add(recSet(0))
                ' When T_e is "03", av_334 is listed right after av_333.
                If recSet(0) = av_333 And T_e = "03" Then
                    CB_2.Items.Add(av_334)
                End If
            End While
        End If
        recSet.Close()
        datConnection.Close()
        ' The class decides whether the date boxes are shown. The av_432 branch replaces the
        ' loaded list with three fixed entries and leaves visibility as it was.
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
Salir:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub REPORTES_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'validaciones para todos los reportes

        If e.KeyData = (Keys.Q Or Keys.Alt) Then
            Close()
            FILTRO.Close()
        ElseIf e.KeyData = (Keys.L Or Keys.Alt) Then
            limpiar()
        ElseIf e.KeyData = (Keys.I Or Keys.Alt) Then
            imprimirnet()
        ElseIf e.KeyData = (Keys.E Or Keys.Alt) Then
            PasarAExcel.ShowDialog()
            If PasarExcel = True Then
                PasarAExcel.Close()
                guardar_excel()
            End If

        ElseIf e.KeyData = (Keys.A Or Keys.Alt) Then

            ' In local-only mode, the report runs synchronously on the UI thread. The busy,
            ' empty-selection and empty-date checks below are skipped; the local query uses
            ' fechaini and fechafin as they stand.
            If ing_solo_local = "S" Then
                Button4.Enabled = False
                generarreporte_local()
                Button4.Enabled = True
                Exit Sub
            End If

            If Me.BackgroundWorker1.IsBusy Then
                Exit Sub
            End If

            If CB_2.Text = "" Then
                MsgBox(av_246, MsgBoxStyle.Critical, "POS Mobile")
                Exit Sub
            End If

            If TB_5.Text = "" Then
                texto5 = ""
                rrLbx_32.Items.Clear()
            Else
                texto5 = TB_5.Text
            End If
            Button4.Enabled = False
            Button1.Enabled = True
            Button1.Visible = True
            ProgressBar1.Visible = True

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 700
            ProgressBar1.Value = 150

            ' Empty date boxes default to today, for both the text and the stored range value.
            If TB_3.Text = "" Then
                TB_3.Text = Date.Today
                fechaini = Date.Today
            End If
            If TB_4.Text = "" Then
                TB_4.Text = Date.Today
                fechafin = Date.Today
            End If
            Me.Text = "Procesando reporte...."
            PROGRESS.tipoprogress = "S"
            PROGRESS.Show(Me)

            'aqui se hace scroll del los registros.entra a la rutina de multiproceso
            Me.BackgroundWorker1.WorkerSupportsCancellation = True
            Me.BackgroundWorker1.WorkerReportsProgress = True
            ' The worker is started only after the range and texto5 are set, because those shared
            ' values are what it reads.
            Me.BackgroundWorker1.RunWorkerAsync()

        ElseIf e.KeyData = Keys.Escape Then
            Button1.Enabled = False
            Button1.Visible = False

            ' CancelAsync only requests a stop. The combos are re-enabled and tablaprincipal is
            ' emptied at once, and Button1 ends up enabled but hidden.
            Me.BackgroundWorker1.CancelAsync()

            CB_1.Enabled = True
            CB_2.Enabled = True
            Button1.Enabled = False
            Button1.Enabled = True
            tablaprincipal.Columns.Clear()
            tablaprincipal.Rows.Clear()

        ElseIf e.KeyData = Keys.F1 Then
            ayuda()

        End If
    End Sub

    ''' <summary>
    ''' Same action as the Alt+L shortcut.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call limpiar()
    End Sub

End Class
