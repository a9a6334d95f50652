' Loads the rows for the report named in name_ofthe_report into the shared DataSet ds, and reports
' progress through BackgroundWorker1. A few report names run a fixed stored procedure directly.
' Every other name first reads a column definition for the report from cr_parametrorep and
' cr_parametrorepdet. From that definition it either builds a SELECT using the range fechaini to
' fechafin, or picks a stored procedure by name prefix. Each path clears ds before filling it,
' runs on datConnection2 and looks for cancellation only after the fill returns. Option Compare
' Text makes every = and InStr string test here case-insensitive.
Option Compare Text

Imports System.Data.SqlClient

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    Private Sub generarreporte2()
        Try

            threat_in_iuse = "en uso"
            ' xx stays 0 here, so every "Cancelling..." progress report below sends a percentage
            ' of 0.
            xx = 0

            ' Sql2 and every adapter created below use datConnection2, so the connection setup has
            ' to happen before any command is configured.
            conexionppal2()
            Sql2.Parameters.Clear()
            ' Each result row is one report column from the detail table, ordered by ORDER_REPORT,
            ' and the header values repeat on every row. The indexes used later are 0 tables, 1
            ' criteria, 2 order by, 7 date filter column and 9 field. SUBSTRING(A1.NAME, 6, 100)
            ' skips the first five characters of the stored name before comparing it with the
            ' report name.
            Sql2.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A1.FILTER1, A1.FILTER2, A1.TITTLE, A1.DBTITTLE, A1.FILTERDATE, A1.SUBDETALLE, A2.FIELD_REPORT, A2.ALIAS_REPORT, A2.WIDTH_REPORT, A2.FORMAT_REPORT, A2.ALIGNMENT_REPORT, A1.Class from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE SUBSTRING(A1.NAME, 6, 100) = @camp1 And A1.NAME = A2.NAME And A1.COMPANY = @camp2 AND A2.COMPANY = @camp2 ORDER BY A2.ORDER_REPORT ASC"
            Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = name_ofthe_report
            Sql2.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql2.Connection = datConnection2

            ' The branches for av_433, av_434, av_456/av_459, av_436 and av_334 never execute
            ' Sql2. They call a stored procedure through their own adapter and only clear Sql2's
            ' parameters afterwards.
            If name_ofthe_report = av_433 Then
                ' yyyyMMdd gives a fixed eight-digit date string, so the procedure receives both
                ' dates in the same layout.
                fecIn = Format(fechaini, "yyyyMMdd")
                fecFi = Format(fechafin, "yyyyMMdd")

                consulta2 = "exec [FORMATO_1006] @camp1,@camp2,@camp3"
                Dim da As New SqlClient.SqlDataAdapter(consulta2, datConnection2)
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", fecIn))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp3", fecFi))

                ' Tables.Clear runs before Fill so that ds holds only this report's result sets
                ' and no tables from an earlier run.
                ds.Tables.Clear()
                ' The timeout is in seconds, so 900 allows up to fifteen minutes for the
                ' procedure.
                da.SelectCommand.CommandTimeout = 900
                da.Fill(ds)
                da.SelectCommand.Parameters.Clear()

                Sql2.Parameters.Clear()
                ' Progress is reported as 1 percent with the av_230 text followed by "1". This
                ' happens once the fill has finished.
                BackgroundWorker1.ReportProgress(1, av_230 & 1.ToString())

                ' Cancellation is seen only after Fill has returned, so a cancel request cannot
                ' interrupt a running fill. Exit Sub leaves ds holding whatever was just loaded.
                If (BackgroundWorker1.CancellationPending = True) Then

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
                Dim da As New SqlClient.SqlDataAdapter(consulta2, datConnection2)
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", fecIn))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp3", fecFi))

                ds.Tables.Clear()
                da.SelectCommand.CommandTimeout = 900
                da.Fill(ds)
                da.SelectCommand.Parameters.Clear()

                Sql2.Parameters.Clear()
                BackgroundWorker1.ReportProgress(1, av_230 & 1.ToString())

                If (BackgroundWorker1.CancellationPending = True) Then

                    Sql2.Cancel()
                    Sql2.Parameters.Clear()
                    datConnection2.Close()

                    BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                    Exit Sub

                End If
            ElseIf name_ofthe_report = av_456 Or name_ofthe_report = av_459 Then
                consulta2 = "exec [spProcedimiento224] @camp1,@camp2,@camp3, @camp4"
                Dim da As New SqlClient.SqlDataAdapter(consulta2, datConnection2)

                ' The group value is read straight from TB_7 at this point, and @camp3 passes
                ' var_thousands unchanged.
                grupo_pto = TB_7.Text

                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", grupo_pto))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp3", var_thousands))

                ' Both report names run the same procedure with the same first three values. Only
                ' @camp4 differs, "" for av_456 and "1" for av_459.
                If name_ofthe_report = av_456 Then 'BALANCE GENERAL
                    da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", "")) 'CONTROLADOR DE GRUPOS ABIERTOS
                ElseIf name_ofthe_report = av_459 Then 'BALANCE GENERAL
                    da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", "1")) 'CONTROLADOR DE GRUPOS ABIERTOS
                End If

                ds.Tables.Clear()
                da.SelectCommand.CommandTimeout = 900
                da.Fill(ds)
                da.SelectCommand.Parameters.Clear()

                Sql2.Parameters.Clear()
                BackgroundWorker1.ReportProgress(1, av_230 & 1.ToString())

                If (BackgroundWorker1.CancellationPending = True) Then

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
                Dim da As New SqlClient.SqlDataAdapter(consulta2, datConnection2)
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", fecIn))
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp3", fecFi))

                ds.Tables.Clear()
                da.SelectCommand.CommandTimeout = 900
                da.Fill(ds)
                da.SelectCommand.Parameters.Clear()

                Sql2.Parameters.Clear()
                BackgroundWorker1.ReportProgress(1, av_230 & 1.ToString())

                If (BackgroundWorker1.CancellationPending = True) Then

                    Sql2.Cancel()
                    Sql2.Parameters.Clear()
                    datConnection2.Close()

                    BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                    Exit Sub

                End If

            ElseIf name_ofthe_report = av_334 Then

                consulta2 = "exec spProcedimiento174 @camp1,@camp4" 'gasto por proveedor
                Dim da As New SqlClient.SqlDataAdapter(consulta2, datConnection2)
                da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                ' @camp4 has three cases: the exact code in codPto when one is set, a LIKE pattern
                ' "%texto5%" when TB_5 has text but no code is set, and "" otherwise. The test
                ' reads TB_5.Text, but the pattern is built from texto5.
                If TB_5.Text <> "" And TB_5.Visible = True And codPto <> "" Then
                    codPto = codPto
                    da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", codPto))
                ElseIf TB_5.Text <> "" And TB_5.Visible = True And codPto = "" Then
                    da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", "%" & texto5 & "%"))
                Else
                    da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", ""))
                End If

                ds.Tables.Clear()
                da.SelectCommand.CommandTimeout = 900
                da.Fill(ds)
                da.SelectCommand.Parameters.Clear()

                Sql2.Parameters.Clear()
                BackgroundWorker1.ReportProgress(1, av_230 & 1.ToString())

                If (BackgroundWorker1.CancellationPending = True) Then

                    Sql2.Cancel()
                    Sql2.Parameters.Clear()
                    datConnection2.Close()

                    BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                    Exit Sub

                End If
            ElseIf name_ofthe_report <> av_334 Then

                ' Any name that reaches this branch is not av_334, so this branch runs for every
                ' name not matched above. The reader stays open on datConnection2 until it is
                ' closed after the column loop.
                recSet2 = Sql2.ExecuteReader
                Sql2.Parameters.Clear()

                If recSet2.HasRows Then

                    consultaini = ""

                    ' The first row supplies the header values used to build the FROM/WHERE/ORDER
                    ' BY text, and it also supplies the first field.
                    recSet2.Read()

                    ' Column 7 names the date column to filter on. The upper bound adds
                    ' 23:59:59.000 so the whole last day is included. Month and day are written
                    ' without zero padding.
                    cfechaini = " AND " & recSet2(7) & " >= '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "' "
                    cfechafin = " AND " & recSet2(7) & " <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"
                    ' These two conditions always test V1.[NOW] and are spliced into FILTROFECHA
                    ' placeholders in subqueries. They do not depend on column 7.
                    cfechainisub = " AND V1.[NOW] >= '" & fechaini.Year.ToString & "-" & fechaini.Month.ToString & "-" & fechaini.Day.ToString & "'"
                    cfechafinsub = " AND V1.[NOW] <= '" & fechafin.Year.ToString & "-" & fechafin.Month.ToString & "-" & fechafin.Day.ToString & " 23:59:59.000'"

                    If recSet2(7) = "TODOS" Then
                        cfechaini = ""
                        cfechafin = ""
                    ElseIf recSet2(7) = "A1.FECHA_NAC" Then
                        ' Birth dates are compared by month and day together (month * 100 + day),
                        ' ignoring the year.
                        cfechaini = " AND ((Month(" & recSet2(7) & ") * 100 + Day(" & recSet2(7) & ")) >= " & (fechaini.Month * 100 + fechaini.Day).ToString & " "
                        ' Example: from December 20 to January 10 gives 1220 > 110. The joiner
                        ' becomes " OR ", producing (md >= 1220 OR md <= 110), which wraps across
                        ' the new year. Within one year " AND " is used. The ")" closes the
                        ' parenthesis opened in cfechaini.
                        cfechafin = If(fechaini.Month * 100 + fechaini.Day > fechafin.Month * 100 + fechafin.Day, " OR ", " AND ") & "(Month(" & recSet2(7) & ") * 100 + Day(" & recSet2(7) & ")) <= " & (fechafin.Month * 100 + fechafin.Day).ToString & ")"
                    End If
                    ' yr replaces the FILTERYEAR placeholder in field definitions inside the loop
                    ' below.
                    Dim yr As String = Year(fechaini)

                    ' The criterion is cut at FILTROFECHA, and the V1.[NOW] conditions are put in
                    ' its place. Example: "... WHERE V1.A = 1 FILTROFECHA GROUP BY V1.B)" keeps
                    ' the text from GROUP BY onward, up to 1000 characters. Without GROUP BY,
                    ' everything after the placeholder is dropped and a single ")" is appended.
                    If InStr(1, recSet2(1), "FILTROFECHA") > 0 Then
                        If InStr(1, recSet2(1), "GROUP BY") > 0 Then
                            criterian = Mid(recSet2(1), 1, InStr(1, recSet2(1), "FILTROFECHA") - 1) & cfechainisub & cfechafinsub & Mid(recSet2(1), InStr(1, recSet2(1), "GROUP BY"), 1000)
                        Else
                            criterian = Mid(recSet2(1), 1, InStr(1, recSet2(1), "FILTROFECHA") - 1) & cfechainisub & cfechafinsub & ")"
                        End If
                    Else
                        criterian = recSet2(1)
                    End If

                    ' The order of these tests matters, because the first match decides the query
                    ' body. Column 0 is followed by the criterion, then any filters, then column
                    ' 2. tittle, dbtittle, filtro1 and filtro2 come from the form's state, not
                    ' from this reader.
                    If name_ofthe_report = "RASTREO DE IMEI" Then
                        consultaini = " " & recSet2(0) & " " & criterian & " AND @camp2 = " & tittle & " " & filtro1 & recSet2(2) & " AND @camp2 = " & dbtittle & " " & filtro2
                    ElseIf name_ofthe_report = "RASTREO DE SIMCARD" Then
                        consultaini = " " & recSet2(0) & " " & criterian & " AND @camp2 BETWEEN " & tittle & " " & filtro1 & recSet2(2) & " AND @camp2 BETWEEN " & dbtittle & " " & filtro2
                    ElseIf texto5 <> "" And TB_5.Visible = True And filtro1 <> "" And tittle <> "" And dbtittle <> "" Then
                        ' This branch adds "filtro1 LIKE @camp2" to the query. The parameter
                        ' branch near the end binds @camp2 to "%texto5%" under the same condition.
                        consultaini = " " & recSet2(0) & " " & criterian & " AND " & filtro1 & " LIKE @camp2 " & cfechaini & cfechafin & recSet2(2)
                    ElseIf name_ofthe_report = av_72 Then
                        consultaini = " " & recSet2(0) & " " & criterian & recSet2(2)
                    ElseIf recSet2(7) = "A1.FECHA_NAC" Then
                        consultaini = " " & recSet2(0) & " " & criterian & cfechaini & cfechafin & recSet2(2)
                    ElseIf combo1 = av_62 Then
                        consultaini = " " & recSet2(0) & " " & criterian & recSet2(2)
                    Else
                        consultaini = " " & recSet2(0) & " " & criterian & cfechaini & cfechafin & recSet2(2)
                    End If

                    '--------------------------- for subreports
                    campos = recSet2(9)

                    ' Each remaining row adds its field after ", ", so fields A, B and C become
                    ' "A, B, C". A field containing FILTROFECHA is spliced the same way as the
                    ' criterion, and FILTERYEAR is replaced by yr.
                    While (recSet2.Read())
                        'REPLACE FILTROFECHA FOR FECHA CRITERIA
                        If InStr(1, recSet2(9), "FILTROFECHA") > 0 Then

                            ' For inventory names, a field with FILTROFECHA is handed to
                            ' reporteinvdet2 and is not added to campos.
                            If Mid(name_ofthe_report, 1, 21) = "INVENTARIO DETALLADO" Or Mid(name_ofthe_report, 1, 11) = "INVENTORIES" Then
                                reporteinvdet2()
                            Else
                                If InStr(1, recSet2(9), "GROUP BY") > 0 Then
                                    campos = campos & ", " & Mid(recSet2(9), 1, InStr(1, recSet2(9), "FILTROFECHA") - 1) & cfechainisub & cfechafinsub & Mid(recSet2(9), InStr(1, recSet2(9), "GROUP BY"), 1000)
                                Else
                                    campos = campos & ", " & Mid(recSet2(9), 1, InStr(1, recSet2(9), "FILTROFECHA") - 1) & cfechainisub & cfechafinsub & ")"
                                End If
                                fecIn = Format(fechaini, "yyyyMMdd")
                                fecFi = Format(fechafin, "yyyyMMdd")
                            End If

                        ElseIf InStr(1, recSet2(9), "FILTERYEAR") > 0 Then
                            campos = campos & ", " & recSet2(9).Replace("FILTERYEAR", yr)
                        Else
                            campos = campos & ", " & recSet2(9)
                        End If
                    End While
                    ' The adapter below runs on the same connection, and a SqlConnection without
                    ' multiple active result sets cannot run another command while this reader is
                    ' open.
                    recSet2.Close()

                    ' These names run a stored procedure chosen by name prefix, so the campos and
                    ' consultaini built above are not used for them. Because the LOANS test comes
                    ' earlier, any name beginning with LOANS takes spProcedimiento100.
                    If Mid(name_ofthe_report, 1, 13) = "FLUJO DE CAJA" Or Mid(name_ofthe_report, 1, 22) = "SALDO EN CAJA Y BANCOS" Or Mid(name_ofthe_report, 1, 14) = "CASH AND BANKS" Then

                        fecIn = Format(fechaini, "yyyyMMdd")
                        fecFi = Format(fechafin, "yyyyMMdd")

                        consulta = "exec spProcedimiento23WTEMP @camp1,@camp2,@camp3,@camp4"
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
                    ElseIf Mid(name_ofthe_report, 1, 21) = "INVENTARIO DETALLADO" Or Mid(name_ofthe_report, 1, 11) = "INVENTORIES" Then

                        ' Inventory sends the dates as yyyyMMdd. The strings are cleared again
                        ' once they have been bound.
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
                        ' This is the generic case: the field list goes straight before
                        ' consultaini, which starts with the column 0 text.
                        consulta = "Select " & campos & consultaini
                        consulta2 = "Select " & campos & consultaini
                    End If

                    Dim da As New SqlClient.SqlDataAdapter(consulta2, datConnection2)

                    ' Parameters are bound by a second chain of tests, in the same order as above.
                    ' Several of these tests use the exact report name rather than the prefix used
                    ' to pick the procedure.
                    If name_ofthe_report = "RASTREO DE IMEI" Or name_ofthe_report = "IMEI TRACKING" Then

                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", texto5))

                    ElseIf name_ofthe_report = "INVENTARIO DETALLADO" Or name_ofthe_report = "INVENTORIES" Then

                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", fecIn))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp3", fecFi))

                        ' The same three-way @camp4 choice is used as in the av_334 branch.
                        If TB_5.Text <> "" And TB_5.Visible = True And codPto <> "" Then
                            codPto = codPto
                            da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", codPto))
                        ElseIf TB_5.Text <> "" And TB_5.Visible = True And codPto = "" Then
                            da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", "%" & texto5 & "%"))
                        Else
                            da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", ""))
                        End If
                        fecIn = ""
                        fecFi = ""

                    ElseIf name_ofthe_report = "KARDEX POR PRODUCTO" Or name_ofthe_report = "PRODUCT TRACKING" Then

                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", codPto))

                    ElseIf name_ofthe_report = "RASTREO DE SIMCARD" Then

                        ' SIMCARD binds the report name as @camp1 and the raw texto5 as @camp2.
                        ' @camp2 is used in the BETWEEN conditions of the built query.
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", name_ofthe_report))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", texto5))

                    ElseIf name_ofthe_report = "FLUJO DE CAJA" Or name_ofthe_report = "SALDO EN CAJA Y BANCOS" Or name_ofthe_report = "CASH AND BANKS" Then
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", fecIn))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp3", fecFi))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp4", usuario))

                    ElseIf name_ofthe_report = "CUENTAS X COBRAR" Or name_ofthe_report = "ACCOUNTS TO COVER" Or name_ofthe_report = "CUENTAS X PAGAR" Or name_ofthe_report = "ACCOUNTS TO PAY" Then

                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))

                    ElseIf Mid(name_ofthe_report, 1, 20) = "PRESTAMOS REALIZADOS" Or Mid(name_ofthe_report, 1, 5) = "LOANS" Then
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                        ' A Nothing codPto is turned into "" so the procedure receives a string
                        ' value for @camp2.
                        If codPto = Nothing Then
                            codPto = ""
                        End If

                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", codPto))
                    ElseIf Mid(name_ofthe_report, 1, 20) = "PRESTAMOS PENDIENTES" Or Mid(name_ofthe_report, 1, 13) = "PENDING LOANS" Then

                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                    ElseIf Mid(name_ofthe_report, 1, 37) = "PRESTAMOS, ABONOS Y SALDOS X EMPLEADO" Or name_ofthe_report = "LOANS, PAYMENTS AND BALANCES PER EMPLOYEE" Then
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", codPto))
                    ElseIf texto5 <> "" And TB_5.Visible = True And filtro1 <> "" And tittle <> "" And dbtittle <> "" Then

                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", name_ofthe_report))
                        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", "%" & texto5 & "%"))

                    End If

                    ' This single fill serves every report that reached this point, whether it
                    ' uses a stored procedure or the built SELECT.
                    ds.Tables.Clear()
                    da.SelectCommand.CommandTimeout = 900
                    da.Fill(ds)

                    da.SelectCommand.Parameters.Clear()
                    Sql2.Parameters.Clear()
                    BackgroundWorker1.ReportProgress(1, av_230 & 1.ToString())

                    If (BackgroundWorker1.CancellationPending = True) Then

                        Sql2.Cancel()
                        Sql2.Parameters.Clear()
                        datConnection2.Close()

                        BackgroundWorker1.ReportProgress(xx, "Cancelling...")
                        Exit Sub

                    End If

                End If

            End If

            ' On the normal path Sql2's parameters are cleared, but datConnection2 is left as it
            ' is.
            Sql2.Parameters.Clear()

        Catch ex As Exception
            ' On failure, the reader is closed if it is still open and the connection is closed if
            ' it is open. The cursor and the title held in titulo are then restored, and
            ' Err.Description (set by the caught exception) is shown.
            Sql2.Parameters.Clear()
            If recSet2 IsNot Nothing AndAlso Not recSet2.IsClosed Then recSet2.Close()
            If datConnection2.State = ConnectionState.Open Then datConnection2.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
            MsgBox("error " & Err.Description)
        End Try
    End Sub

End Class
