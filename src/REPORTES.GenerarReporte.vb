' Builds the data set for the report named in name_ofthe_report, and reports progress and checks
' for cancellation through BackgroundWorker1. Five named reports go straight to a stored procedure
' using the company code, a date range or other settings. All other reports first read their
' definition rows (tables, criteria, order, date column and one field per row) and build date
' filters and a field list from them. The code then runs either a stored procedure picked by name
' prefix or a composed SELECT, and fills ds with the result. Option Compare Text makes every = and
' Mid name test here case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is left in ds; nothing is returned. Sql2, datConnection2, recSet2 and many string
    ''' fields are shared with the rest of the class, so their values carry over from earlier calls.
    ''' </summary>
    Private Sub generarreporte2()
        ' Any runtime error in any branch jumps to ErrHand, so no exception reaches the caller; it
        ' only sees that the method returned.
        On Error GoTo ErrHand
        ' Set before any query runs, so the marker is in place even when a later step fails.
        threat_in_iuse = "en uso"
        ' The cancel paths send this as the progress value.
        xx = 0
        ' Called before Sql2 is set up. The ExecuteReader call further down needs datConnection2
        ' open, and nothing else in this method opens it.
        Call conexionppal2()
        ' Sql2 is shared, so parameters left from an earlier run must go, or the Adds below would
        ' create duplicate @camp1/@camp2 names.
        Sql2.Parameters.Clear()

        ' Returns one row per detail field in ORDER_REPORT order, with the header columns repeated
        ' on each row. NAME is matched from its sixth character on, so a stored NAME of
        ' "ABCDESALES" matches a report called "SALES". Later code reads columns by position (0
        ' tables, 1 criteria, 2 order by, 7 date column, 9 field), so reordering this column list
        ' breaks it.
        Sql2.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A1.FILTER1, A1.FILTER2, A1.TITTLE, A1.DBTITTLE, A1.FILTERDATE, A1.SUBDETALLE, A2.FIELD_REPORT, A2.ALIAS_REPORT, A2.WIDTH_REPORT, A2.FORMAT_REPORT, A2.ALIGNMENT_REPORT, A1.Class from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE SUBSTRING(A1.NAME, 6, 100) = @camp1 And A1.NAME = A2.NAME And A1.COMPANY = @compania AND A2.COMPANY = @compania ORDER BY A2.ORDER_REPORT ASC"
        Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = name_ofthe_report
        Sql2.Parameters.Add("@compania", SqlDbType.VarChar).Value = codempresa
        ' This query runs only in the final Else branch; the named-report branches use their own
        ' adapters on the same connection.
        Sql2.Connection = datConnection2
        ' These name tests come first, so these reports never read the definition rows.
        If name_ofthe_report = av_433 Then
            ' Dates go to the procedure as unseparated yyyyMMdd strings, not as date values.
            fecIn = Format(fechaini, "yyyyMMdd")
            fecFi = Format(fechafin, "yyyyMMdd")
            consulta2 = "exec [FORMATO_1006] @camp1,@camp2,@camp3"
            ' SqlDataAdapter.Fill opens the connection itself when it is closed, and leaves it as
            ' it found it.
            Dim da As New SqlDataAdapter(consulta2, datConnection2)
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", fecIn))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp3", fecFi))
            ' Cleared before Fill so tables from an earlier report do not stay alongside the new
            ' result.
            ds.Tables.Clear()
            ' 900 seconds is fifteen minutes, for long-running procedures.
            da.SelectCommand.CommandTimeout = 900
            da.Fill(ds)
            da.SelectCommand.Parameters.Clear()
            Sql2.Parameters.Clear()
            ' The message is av_230 followed by the text "1", because 1.ToString is joined to it
            ' as a string.
            BackgroundWorker1.ReportProgress(1, av_230 + 1.ToString)
            ' Cancellation is checked only after Fill returns, so a running query is never stopped
            ' by it. Sql2.Cancel acts on Sql2, not on the adapter's command.
            If BackgroundWorker1.CancellationPending = False Then
            Else
                Sql2.Cancel()
                Sql2.Parameters.Clear()
                datConnection2.Close()
                BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                Exit Sub
            End If
        ElseIf name_ofthe_report = av_434 Then
            fecIn = Format(fechaini, "yyyyMMdd")
            fecFi = Format(fechafin, "yyyyMMdd")
            consulta2 = "exec [FORMATO_1007] @camp1,@camp2,@camp3"
            Dim da As New SqlDataAdapter(consulta2, datConnection2)
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", fecIn))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp3", fecFi))
            ds.Tables.Clear()
            da.SelectCommand.CommandTimeout = 900
            da.Fill(ds)
            da.SelectCommand.Parameters.Clear()
            Sql2.Parameters.Clear()
            BackgroundWorker1.ReportProgress(1, av_230 + 1.ToString)
            If BackgroundWorker1.CancellationPending = False Then
            Else
                Sql2.Cancel()
                Sql2.Parameters.Clear()
                datConnection2.Close()
                BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                Exit Sub
            End If
        ElseIf name_ofthe_report = av_456 Or name_ofthe_report = av_459 Then

            ' The two report names share one procedure call; only @camp4 tells them apart.
            consulta2 = "exec [spProcedimiento224] @camp1,@camp2,@camp3, @camp4"

            Dim da As New SqlDataAdapter(consulta2, datConnection2)
            ' Read from TB_7 when the method runs, so the value is whatever that control shows at
            ' that moment.
            grupo_pto = TB_7.Text
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", grupo_pto))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp3", var_thousands))
            ' av_456 passes an empty @camp4 and av_459 passes "1"; no other value can reach this
            ' point.
            If name_ofthe_report = av_456 Then
                da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", ""))
            ElseIf name_ofthe_report = av_459 Then
                da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", "1"))
            End If

            ds.Tables.Clear()
            da.SelectCommand.CommandTimeout = 900
            da.Fill(ds)
            da.SelectCommand.Parameters.Clear()
            Sql2.Parameters.Clear()
            BackgroundWorker1.ReportProgress(1, av_230 + 1.ToString)
            If BackgroundWorker1.CancellationPending = False Then
            Else
                Sql2.Cancel()
                Sql2.Parameters.Clear()
                datConnection2.Close()
                BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                Exit Sub
            End If

        ElseIf name_ofthe_report = av_436 Then
            fecIn = Format(fechaini, "yyyyMMdd")
            fecFi = Format(fechafin, "yyyyMMdd")
            consulta2 = "exec [spProcedimiento214] @camp1,@camp2,@camp3"
            Dim da As New SqlDataAdapter(consulta2, datConnection2)
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", fecIn))
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp3", fecFi))
            ds.Tables.Clear()
            da.SelectCommand.CommandTimeout = 900
            da.Fill(ds)
            da.SelectCommand.Parameters.Clear()
            Sql2.Parameters.Clear()
            BackgroundWorker1.ReportProgress(1, av_230 + 1.ToString)
            If BackgroundWorker1.CancellationPending = False Then
            Else
                Sql2.Cancel()
                Sql2.Parameters.Clear()
                datConnection2.Close()
                BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                Exit Sub
            End If
        ElseIf name_ofthe_report = av_334 Then
            ' T-SQL passes exec arguments by position, so @camp4 is the procedure's second
            ' argument despite its name.
            consulta2 = "exec spProcedimiento174 @camp1,@camp4"
            Dim da As New SqlDataAdapter(consulta2, datConnection2)
            da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
            ' There are three cases. When TB_5 has text and is visible, a non-empty codPto is sent
            ' as is. With an empty codPto, texto5 is wrapped as a LIKE pattern, e.g. "ABC" becomes
            ' "%ABC%". Otherwise an empty string is sent.
            If TB_5.Text <> "" And TB_5.Visible() = True And codPto <> "" Then
                codPto = codPto
                da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", codPto))
            ElseIf TB_5.Text <> "" And TB_5.Visible() = True And codPto = "" Then
                da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", "%" + texto5 + "%"))
            Else
                da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", ""))
            End If
            ds.Tables.Clear()
            da.SelectCommand.CommandTimeout = 900
            da.Fill(ds)
            da.SelectCommand.Parameters.Clear()
            Sql2.Parameters.Clear()
            BackgroundWorker1.ReportProgress(1, av_230 + 1.ToString)
            If BackgroundWorker1.CancellationPending = False Then
            Else
                Sql2.Cancel()
                Sql2.Parameters.Clear()
                datConnection2.Close()
                BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                Exit Sub
            End If
        Else
            If name_ofthe_report <> av_334 Then
                ' Reads the definition rows selected above. This needs datConnection2 open, as the
                ' Fill calls do not.
                recSet2 = Sql2.ExecuteReader
                Sql2.Parameters.Clear()
                ' With no definition rows the reader is closed and nothing is filled, so ds keeps
                ' whatever it held before.
                If (recSet2.HasRows) Then
                    consultaini = ""
                    ' The first row supplies the header columns and the first field; the loop
                    ' below picks up from the second row.
                    recSet2.Read()
                    ' The date literals use the unseparated yyyyMMdd form. The end bound adds
                    ' 23:59:59.000 so that rows from any time on the last day are included.
                    cfechaini = " AND " + recSet2(7) + " >= '" + Format(fechaini, "yyyyMMdd") + "' "
                    ' A FILTERDATE of "A1.FECHA" gives " AND A1.FECHA >= '<start>' " and " AND
                    ' A1.FECHA <= '<end> 23:59:59.000'", with both dates written as yyyyMMdd.
                    cfechafin = " AND " + recSet2(7) + " <= '" + Format(fechafin, "yyyyMMdd") + " 23:59:59.000'"
                    ' These versions always use the V1.[NOW] column. They replace FILTROFECHA
                    ' placeholders inside the criteria and field expressions, whatever FILTERDATE
                    ' names.
                    cfechainisub = " AND V1.[NOW] >= '" + Format(fechaini, "yyyyMMdd") & "'"
                    cfechafinsub = " AND V1.[NOW] <= '" + Format(fechafin, "yyyyMMdd") & " 23:59:59.000'"

                    If recSet2(7) = "TODOS" Then
                        cfechaini = ""
                        cfechafin = ""
                    ElseIf recSet2(7) = "A1.FECHA_NAC" Then
                        ' For A1.FECHA_NAC the year is ignored and month and day are bounded
                        ' together as one month-day value, so the year of the chosen dates has no effect.
                        cfechaini = " AND (Month(" + recSet2(7) + ") * 100 + Day(" + recSet2(7) + ")) >= " + (fechaini.Month * 100 + fechaini.Day).ToString + " "
                        ' A start of month 3 day 5 gives 305, and an end of month 4 day 20 gives
                        ' 420. A range whose end month-day is lower than its start matches no
                        ' rows.
                        cfechafin = " AND (Month(" + recSet2(7) + ") * 100 + Day(" + recSet2(7) + ")) <= " + (fechafin.Month * 100 + fechafin.Day).ToString
                    End If
                    ' Only the start date's year is used, for every FILTERYEAR placeholder.
                    Dim anioFiltro As String = Year(fechaini)

                    ' Text before FILTROFECHA is kept and the V1.[NOW] bounds are put in its
                    ' place. If the criteria contain GROUP BY, up to 1000 characters from the
                    ' first GROUP BY in the whole text are appended. E.g. "... WHERE A=1
                    ' FILTROFECHA GROUP BY V1.ID)" becomes "... WHERE A=1  AND V1.[NOW] >= ...
                    ' GROUP BY V1.ID)".
                    If InStr(1, recSet2(1), "FILTROFECHA", vbTextCompare) > 0 Then
                        If InStr(1, recSet2(1), "GROUP BY", vbTextCompare) > 0 Then
                            criterian = Mid(recSet2(1), 1, InStr(1, recSet2(1), "FILTROFECHA", vbTextCompare) - 1) + cfechainisub + cfechafinsub + Mid(recSet2(1), InStr(1, recSet2(1), "GROUP BY", vbTextCompare), 1000)
                        Else
                            ' Without GROUP BY, anything after the placeholder is dropped and a
                            ' single ")" is appended.
                            criterian = Mid(recSet2(1), 1, InStr(1, recSet2(1), "FILTROFECHA", vbTextCompare) - 1) + cfechainisub + cfechafinsub + ")"
                        End If
                    Else
                        criterian = recSet2(1)
                    End If

                    ' The first matching branch wins, so order matters. Only the text-filter,
                    ' FECHA_NAC and final branches add the date bounds.
                    If name_ofthe_report = "RASTREO DE IMEI" Then
                        consultaini = " " + recSet2(0) + " " + criterian + " AND @camp2 = " + tittle + " " + filtro1 + recSet2(2) + " AND @camp2 = " + dbtittle + " " + filtro2
                    ElseIf name_ofthe_report = "RASTREO DE SIMCARD" Then
                        consultaini = " " + recSet2(0) + " " + criterian + " AND @camp2 BETWEEN " + tittle + " " + filtro1 + recSet2(2) + " AND @camp2 BETWEEN " + dbtittle + " " + filtro2
                    ElseIf texto5 <> "" And TB_5.Visible() = True And filtro1 <> "" And tittle <> "" And dbtittle <> "" Then
                        ' Filters column filtro1 with LIKE @camp2; the binding further down uses
                        ' the same condition and supplies "%" + texto5 + "%".
                        consultaini = " " + recSet2(0) + " " + criterian + " AND " + filtro1 + " LIKE @camp2 " + cfechaini + cfechafin + recSet2(2)
                    ElseIf name_ofthe_report = av_72 Then
                        consultaini = " " + recSet2(0) + " " + criterian + recSet2(2)
                    ElseIf recSet2(7) = "A1.FECHA_NAC" Then
                        consultaini = " " + recSet2(0) + " " + criterian + cfechaini + cfechafin + recSet2(2)
                    ElseIf combo1 = av_62 Then
                        consultaini = " " + recSet2(0) + " " + criterian + recSet2(2)
                    Else
                        consultaini = " " + recSet2(0) + " " + criterian + cfechaini + cfechafin + recSet2(2)
                    End If

                    ' campos grows into a comma-separated list in ORDER_REPORT order: fields A, B
                    ' and C give "A, B, C".
                    campos = recSet2(9)
                    Do While recSet2.Read()
                        ' Only rows after the first are checked for placeholders; the first field
                        ' was taken unchanged above.
                        If InStr(1, recSet2(9), "FILTROFECHA", vbTextCompare) > 0 Then
                            If Mid(name_ofthe_report, 1, 20) = "INVENTARIO DETALLADO" Or Mid(name_ofthe_report, 1, 11) = "INVENTORIES" Then
                                ' For inventory reports, a field holding FILTROFECHA calls
                                ' reporteinvdet2 and is not added to campos.
                                reporteinvdet2()
                            Else
                                If InStr(1, recSet2(9), "GROUP BY", vbTextCompare) > 0 Then
                                    campos = campos + ", " + Mid(recSet2(9), 1, InStr(1, recSet2(9), "FILTROFECHA", vbTextCompare) - 1) + cfechainisub + cfechafinsub + Mid(recSet2(9), InStr(1, recSet2(9), "GROUP BY", vbTextCompare), 1000)
                                Else
                                    campos = campos + ", " + Mid(recSet2(9), 1, InStr(1, recSet2(9), "FILTROFECHA", vbTextCompare) - 1) + cfechainisub + cfechafinsub + ")"
                                End If
                                fecIn = Format(fechaini, "yyyyMMdd")
                                fecFi = Format(fechafin, "yyyyMMdd")
                            End If
                        ElseIf InStr(1, recSet2(9), "FILTERYEAR", vbTextCompare) > 0 Then
                            ' "YEAR(X) = FILTERYEAR" becomes "YEAR(X) = " followed by the start
                            ' date's four-digit year.
                            campos = campos + ", " + recSet2(9).Replace("FILTERYEAR", anioFiltro)
                        Else
                            campos = campos + ", " + recSet2(9)
                        End If
                    Loop
                    ' The reader must be closed before Fill runs on the same connection, since
                    ' SqlConnection allows only one open reader per connection unless multiple
                    ' active result sets are enabled.
                    recSet2.Close()

                    ' Report-name prefixes pick a stored procedure, and the first match wins. Any
                    ' other report runs the composed SELECT. Only consulta2 runs here; consulta is
                    ' a parallel text.
                    If Mid(name_ofthe_report, 1, 13) = "FLUJO DE CAJA" Or Mid(name_ofthe_report, 1, 22) = "SALDO EN CAJA Y BANCOS" Or Mid(name_ofthe_report, 1, 14) = "CASH AND BANKS" Then
                        fecIn = Format(fechaini, "yyyyMMdd")
                        fecFi = Format(fechafin, "yyyyMMdd")
                        ' Doubling each quote keeps the user name a single T-SQL literal: O'Neil
                        ' becomes 'O''Neil'.
                        consulta = "exec spProcedimiento23WTEMP @camp1,@camp2,@camp3,'" + usuario.Replace("'", "''") + "'"
                        consulta2 = "exec spProcedimiento23WTEMP @camp1,@camp2,@camp3,@camp4"
                    ElseIf Mid(name_ofthe_report, 1, 16) = "CUENTAS X COBRAR" Or Mid(name_ofthe_report, 1, 17) = "ACCOUNTS TO COVER" Then
                        consulta = "exec spProcedimiento47 @camp1"
                        consulta2 = "exec spProcedimiento47 @camp1"
                    ElseIf Mid(name_ofthe_report, 1, 15) = "CUENTAS X PAGAR" Or Mid(name_ofthe_report, 1, 15) = "ACCOUNTS TO PAY" Then
                        consulta = "exec spProcedimiento25W @camp1"
                        consulta2 = "exec spProcedimiento25W @camp1"
                    ElseIf Mid(name_ofthe_report, 1, 20) = "PRESTAMOS REALIZADOS" Or Mid(name_ofthe_report, 1, 5) = "LOANS" Then
                        consulta = "exec spProcedimiento100 @camp1,@camp2"
                        consulta2 = "exec spProcedimiento100 @camp1,@camp2"
                    ElseIf Mid(name_ofthe_report, 1, 20) = "PRESTAMOS PENDIENTES" Or Mid(name_ofthe_report, 1, 13) = "PENDING LOANS" Then
                        consulta = "exec spProcedimiento101 @camp1"
                        consulta2 = "exec spProcedimiento101 @camp1"
                    ElseIf Mid(name_ofthe_report, 1, 37) = "PRESTAMOS, ABONOS Y SALDOS X EMPLEADO" Then
                        consulta = "exec spProcedimiento102 @camp1, @camp2"
                        consulta2 = "exec spProcedimiento102 @camp1, @camp2"
                    ElseIf Mid(name_ofthe_report, 1, 20) = "INVENTARIO DETALLADO" Or Mid(name_ofthe_report, 1, 11) = "INVENTORIES" Then
                        fecIn = Format(fechaini, "yyyyMMdd")
                        fecFi = Format(fechafin, "yyyyMMdd")
                        consulta = "exec spProcedimiento27WTEMP @camp1,@camp2,@camp3,@camp4"
                        consulta2 = "exec spProcedimiento27WTEMP @camp1,@camp2,@camp3,@camp4"
                    ElseIf Mid(name_ofthe_report, 1, 19) = "KARDEX POR PRODUCTO" Or Mid(name_ofthe_report, 1, 16) = "PRODUCT TRACKING" Then
                        consulta = "exec spProcedimiento71 @camp1,@camp2"
                        consulta2 = "exec spProcedimiento71 @camp1,@camp2"
                    ElseIf Mid(name_ofthe_report, 1, 15) = "RASTREO DE IMEI" Or Mid(name_ofthe_report, 1, 13) = "IMEI TRACKING" Then
                        consulta = "exec spProcedimiento88 @camp1,@camp2"
                        consulta2 = "exec spProcedimiento88 @camp1,@camp2"
                    Else
                        ' Produces "Select <fields> <tables> <criteria><date bounds><order by>";
                        ' consultaini already starts with a space.
                        consulta = "Select " + campos + consultaini
                        consulta2 = "Select " + campos + consultaini
                    End If

                    Dim da As New SqlDataAdapter(consulta2, datConnection2)

                    ' Here some names must match exactly, while the procedure choice above tests
                    ' prefixes. A name added to one list needs a matching entry in the other, or
                    ' its procedure runs without parameters.
                    If name_ofthe_report = "RASTREO DE IMEI" Or name_ofthe_report = "IMEI TRACKING" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", texto5))
                    ElseIf name_ofthe_report = "INVENTARIO DETALLADO" Or name_ofthe_report = "INVENTORIES" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", fecIn))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp3", fecFi))
                        If TB_5.Text <> "" And TB_5.Visible() = True And codPto <> "" Then
                            codPto = codPto
                            da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", codPto))
                        ElseIf TB_5.Text <> "" And TB_5.Visible() = True And codPto = "" Then
                            da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", "%" + texto5 + "%"))
                        Else
                            da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", ""))
                        End If
                        ' Cleared after binding; the parameters already hold the date strings.
                        fecIn = ""
                        fecFi = ""
                    ElseIf name_ofthe_report = "KARDEX POR PRODUCTO" Or name_ofthe_report = "PRODUCT TRACKING" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", codPto))
                    ElseIf name_ofthe_report = "RASTREO DE SIMCARD" Then
                        ' Binds texto5 unchanged, without LIKE wildcards, for the BETWEEN
                        ' comparison built for this report.
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", name_ofthe_report))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", texto5))
                    ElseIf name_ofthe_report = "FLUJO DE CAJA" Or name_ofthe_report = "SALDO EN CAJA Y BANCOS" Or name_ofthe_report = "CASH AND BANKS" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", fecIn))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp3", fecFi))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp4", usuario))
                    ElseIf name_ofthe_report = "CUENTAS X COBRAR" Or name_ofthe_report = "ACCOUNTS TO COVER" Or name_ofthe_report = "CUENTAS X PAGAR" Or name_ofthe_report = "ACCOUNTS TO PAY" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                    ElseIf Mid(name_ofthe_report, 1, 20) = "PRESTAMOS REALIZADOS" Or Mid(name_ofthe_report, 1, 5) = "LOANS" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                        ' Replaced with an empty string so @camp2 always carries a value.
                        If codPto = Nothing Then
                            codPto = ""
                        End If
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", codPto))
                    ElseIf Mid(name_ofthe_report, 1, 20) = "PRESTAMOS PENDIENTES" Or Mid(name_ofthe_report, 1, 13) = "PENDING LOANS" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                    ElseIf Mid(name_ofthe_report, 1, 37) = "PRESTAMOS, ABONOS Y SALDOS X EMPLEADO" Or name_ofthe_report = "LOANS, PAYMENTS AND BALANCES PER EMPLOYEE" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", codPto))
                    ElseIf texto5 <> "" And TB_5.Visible() = True And filtro1 <> "" And tittle <> "" And dbtittle <> "" Then
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp1", name_ofthe_report))
                        da.SelectCommand.Parameters.Add(New SqlParameter("@camp2", "%" + texto5 + "%"))
                    End If

                    ds.Tables.Clear()
                    da.SelectCommand.CommandTimeout = 900
                    ' The result tables are added to ds; with the earlier Clear, this report's
                    ' first table is ds.Tables(0).
                    da.Fill(ds)
                    da.SelectCommand.Parameters.Clear()
                    Sql2.Parameters.Clear()
                    BackgroundWorker1.ReportProgress(1, av_230 + 1.ToString)
                    If BackgroundWorker1.CancellationPending = False Then
                    Else
                        Sql2.Cancel()
                        Sql2.Parameters.Clear()
                        datConnection2.Close()
                        BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                        Exit Sub
                    End If
                Else
                    recSet2.Close()
                End If
            End If
        End If

        ' Leaves Sql2 with no parameters on the normal exit as well.
        Sql2.Parameters.Clear()
        Exit Sub
' The cleanup undoes what the failed step may have left open: the reader, the connection, the
' cursor and the form title.
ErrHand:
        Sql2.Parameters.Clear()
        ' A reader left open would block every later command on this connection.
        If recSet2.IsClosed = False Then
            recSet2.Close()
        End If
        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
        End If
        Cursor = System.Windows.Forms.Cursors.Default
        ' Restores the title kept in titulo.
        Text = titulo
        ' Err.Description is shown to the user, and the method then ends without filling ds.
        MsgBox("error " + Err.Description)
    End Sub

End Class
