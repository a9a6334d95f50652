' Loads an expense document into the PEDIDO form and, on request, builds payroll lines for the
' employee shown in Lb_12. call_Nuevo_Gasto reads the document header from cr_table16, fills the
' form fields and sets fecha_pago. It then reloads the saved detail lines, into rrLbx_5 when hpm2
' is "E" and into rLbx_2 otherwise. call_Detalles_empleado_nomina reads the employee's salary,
' period days and encoded NOMINA text, and turns each encoded entry into a valued row of rrLbx_5
' dated back from fecha_pago. Both share the form-level Sql command, recSet reader and
' datConnection, and clear parameters after each execute; under Option Compare Text, checks such
' as = "R" or = "E" ignore case.
Option Compare Text

Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Asks for confirmation, then replaces rrLbx_5 with one row per NOMINA entry whose code exists
    ''' in cr_table11 under company NOMIN. A No answer returns before any connection is opened. An
    ''' employee with no row or a null NOMINA ends at salida with the av_353 message.
    ''' </summary>
    Private Sub call_Detalles_empleado_nomina()
        On Error GoTo err_Renamed

        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = av_354
        Título = av_355
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        ' Reset before the answer is checked, so a No answer or a missing employee leaves no base
        ' from an earlier employee.
        base_salud_pension = 0

        If Respuesta = vbYes Then


            Dim contdias As Integer = 0
            rrLbx_5.Items.Clear()
            conexionppal()
            Sql.CommandText = "Select [NAME], IsNull(NOMINA, '_') CAMP_FINAL, SALARY, PERIOD_DAYS from [cr_table12] WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
            ' The employee key is the company code followed by the code in Lb_12, so company "01"
            ' and employee "123" give DOCUMENT "01123".
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()


                code_Empleado = Lb_12.Text
                TB_14.Text = recSet(0) 'nombre
                camp_Final_w = recSet(1)
                slary_campf = recSet(2) 'salario basico empleado
                contdias = recSet(3)
                ' The deduction base follows the period: a salary of 2,000,000 gives 1,000,000 for
                ' 15 days, 2,000,000 for 30 days, and 2,000,000 / 30 * 20 = 1,333,333.33 for 20
                ' days.
                If contdias = 15 Then
                    base_salud_pension = slary_campf * 0.5
                ElseIf contdias = 30 Then
                    base_salud_pension = slary_campf
                Else
                    base_salud_pension = slary_campf / 30 * contdias
                End If


            Else
                ' Treats a missing employee the same as a null NOMINA column, so both take the
                ' salida path.
                camp_Final_w = "_"
            End If
            recSet.Close()


            If camp_Final_w = "_" Then
                GoTo salida
            End If

            Dim iStr1 As Integer = InStr(1, camp_Final_w, "¤¤", CompareMethod.Text)
            Dim ifin As Integer

            Dim sumInd As Integer = 0
            Dim ini As Integer = 0
            Dim fin As Integer = 0

            Dim codigo As String
            Dim codg As Integer = 0
            Dim descr_gasto As String
            Dim vr_gasto As String


            ' The entry count is the three characters right after the first "¤¤", so "¤¤003" gives
            ' ifin 3. They must be digits, or CInt raises and control jumps to err_Renamed.
            ifin = CInt(Mid(camp_Final_w, iStr1 + 2, 3))

            codigo = ""
            codg = 0
            descr_gasto = ""

            For I As Integer = 1 To ifin

                If I > 99 Then
                    sumInd = 4
                ElseIf I > 9 Then
                    sumInd = 3
                Else
                    sumInd = 2
                End If

                ' InStr returns the first match, and "2~" also occurs inside "12~", so the right
                ' marker is found only when entries appear in ascending order.
                ini = InStr(1, camp_Final_w, I.ToString & "~", CompareMethod.Text)
                fin = InStr(1, camp_Final_w, (I + 1).ToString & "~", CompareMethod.Text)

                'sacar linea 
                codigo = Mid$(camp_Final_w, ini + sumInd, fin - ini - sumInd)

                ' An entry reads code¬value¬. For entry text "05¬8¬", descr_gasto is "05"; codigo
                ' is then cut past that separator to "8¬", and vr_gasto becomes "8".
                descr_gasto = Mid$(codigo, 1, InStr(1, codigo, "¬") - 1)

                codg = Len(descr_gasto)

                codigo = Mid$(codigo, codg + 2, Len(codigo))

                'sacar vr_unidad
                vr_gasto = Mid$(codigo, 1, InStr(1, codigo, "¬") - 1)

                codg = Len(vr_gasto)

                codigo = Mid$(codigo, codg + 2, Len(codigo))


                ' The code is looked up as "NOMIN" plus the entry code. An entry with no matching
                ' row adds no list row, and rows stay numbered consecutively because the number
                ' comes from the list count.
                Sql.CommandText = "Select DESCR, OBSERV, TIPO from [cr_table11] WHERE DOCUMENT = @camp1 AND COMPANY = 'NOMIN'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "NOMIN" & descr_gasto
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()


                    Dim as1 As New ListViewItem(CStr(rrLbx_5.Items.Count + 1))
                    as1.SubItems.Add(descr_gasto)
                    as1.SubItems.Add(recSet(0))
                    as1.SubItems.Add(recSet(1))
                    ' The raw entry value goes in the percent column and the quantity is fixed at
                    ' 1, matching the column layout call_Nuevo_Gasto uses for saved payroll lines.
                    as1.SubItems.Add(FormatNumber(vr_gasto, 2))
                    as1.SubItems.Add(FormatNumber(1, 2))

                    ' Type "R" is a deduction of that percent of base_salud_pension, shown
                    ' negative: 4 on a base of 1,000,000 gives -40,000. For other types, a value
                    ' over 100 is a fixed amount (150000 stays 150000), and a value up to 100 is a
                    ' percent of the full salary (10 on 2,000,000 gives 200,000).
                    If recSet(2) = "R" Then
                        val5 = base_salud_pension * (CDbl(vr_gasto) / 100) * -1
                    ElseIf CDbl(vr_gasto) > 100 Then
                        val5 = CDbl(vr_gasto)
                    Else

                        val5 = slary_campf * (CDbl(vr_gasto) / 100)

                    End If

                    ' The same amount fills both the unit value and the line amount, since the
                    ' quantity is 1.
                    as1.SubItems.Add(FormatNumber(val5, 2))
                    as1.SubItems.Add(FormatNumber(val5, 2))


                    ' The period covers contdias days and ends on the payment day: paying on the
                    ' 30th with 15 days starts on the 16th. fecha_pago is set only by
                    ' call_Nuevo_Gasto, from the payment date or else the document date.
                    fecha_ini_nom = DateAdd("d", (contdias - 1) * -1, fecha_pago)

                    as1.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                    fecha_fin_nom = fecha_pago
                    as1.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))

                    rrLbx_5.Items.Add(as1)


                End If
                recSet.Close()

                ' Scrolls after every entry so the newest row stays in view.
                If rrLbx_5.Items.Count > 0 Then
                    rrLbx_5.Items(rrLbx_5.Items.Count - 1).EnsureVisible()
                End If

            Next

            'VALORADO CANTIDADES
            calcpaque()

        Else
            Exit Sub
        End If
salida:
        ' Reached both after the loop and from the early jump, so the connection opened above is
        ' closed on either path.
        datConnection.Close()

        If camp_Final_w = "_" Then
            MessageBox.Show(av_353)
        End If
        Exit Sub

err_Renamed:
        ' The parameter collection, reader and connection are form-level, so any left open or
        ' filled here would break the next query that reuses them.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)


    End Sub

    ''' <summary>
    ''' Loads the document whose DOC_COMP is in TextBox52 and whose TIP_CONS matches CB_39 (a null
    ''' TIP_CONS matches an empty CB_39), limited to types G and E. Only the first matching header
    ''' row is read.
    ''' </summary>
    Private Sub call_Nuevo_Gasto()
        On Error GoTo err_Renamed

        conexionppal()

        Sql.CommandText = "Select * from [cr_table16] WHERE DOC_COMP = @camp1 AND COMPANY = @camp3 AND IsNull(TIP_CONS, '') = @camp2 AND (TIPO = 'G' OR TIPO = 'E')"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows() Then

            recSet.Read()

            ' A value of "S" in column 11 only warns, naming the document held in column 10.
            ' Loading continues either way.
            If recSet(11) Is DBNull.Value = False Then
                If recSet(11) = "S" Then
                    Dim docpadre = recSet(10)
                    MsgBox(aviso16 & docpadre, MsgBoxStyle.Exclamation, "CysaRio")
                End If
            End If

            consec_id = recSet(0)
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_40.Text = recSet(18)
            Lb_12.Text = recSet(6)
            CB_30.Text = recSet(8)
            CB_31.Text = recSet(9)
            TB_10.Text = recSet(12)

            If recSet(13) Is DBNull.Value = False Then
                porc_iva = recSet(13)
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2)

            If recSet(14) Is DBNull.Value = False Then
                ' When column 14 is null, rte_fte and TB_36 are reset to 0.
                rte_fte = recSet(14)
                TB_36.Text = FormatNumber(rte_fte, 2)
            Else
                rte_fte = 0
                TB_36.Text = FormatNumber(rte_fte, 2)
            End If

            If recSet(17) Is DBNull.Value = False Then
                fecha_pago = CDate(recSet(17))
                TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            Else
                fecha_pago = CDate(recSet(2))
                TB_4.Text = Format(recSet(2), "yyyy/MM/dd")
            End If

            If recSet(15) Is DBNull.Value = False Then
                rte_iva = recSet(15)
                TB_37.Text = rte_iva
            Else
                rte_iva = 0
                TB_37.Text = "0"
            End If


            ' A null in column 31 gives a trm_valor of 0, and a null in column 32 makes the
            ' currency default to "COP".
            If recSet(31) Is DBNull.Value = False Then
                trm_valor = CDbl(recSet(31))

            Else
                trm_valor = 0
            End If
            TB_54.Text = FormatNumber(trm_valor, 2)

            If recSet(32) Is DBNull.Value = False Then
                moneda_exp = recSet(32)
            Else
                moneda_exp = "COP"
            End If
            CB_53.Text = moneda_exp


            ' The header reader must be closed before the detail query, because the same
            ' connection and recSet are reused for it.
            recSet.Close()


            ' All three lists are cleared, but only rrLbx_5 or rLbx_2 is refilled below, depending
            ' on hpm2.
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            rrLbx_5.Items.Clear()
            ' With hpm2 "E", accounts are joined to cr_table11 rows of company NOMIN; otherwise
            ' the account must belong to the document's own company. SUBSTRING from position 6
            ' drops the first five characters of CUENTA. For payroll accounts, that removes the
            ' "NOMIN" prefix that call_Detalles_empleado_nomina adds when looking up codes.
            If hpm2 = "E" Then
                Sql.CommandText = "Select SUBSTRING(C16.[CUENTA],6,26), C16.[VR_1], C16.[OBSERV], A11.DESCR, C16.CANTIDAD, C16.VR_UND, C16.PORCENT, C16.FECHA_HORA_INI, C16.FECHA_HORA_FIN from [cr_table16] A16, [cr_table16det3] C16, [cr_table11] A11 WHERE A11.DOCUMENT = C16.CUENTA AND A16.DOCUMENT = C16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY = @camp3 AND A11.COMPANY = 'NOMIN' AND IsNull(A16.TIP_CONS, '') = @camp2 AND (A16.TIPO = 'G' OR A16.TIPO = 'E')"
            Else
                Sql.CommandText = "Select SUBSTRING(C16.[CUENTA],6,26), C16.[VR_1], C16.[OBSERV], A11.DESCR, C16.CANTIDAD, C16.VR_UND, C16.PORCENT, C16.FECHA_HORA_INI, C16.FECHA_HORA_FIN from [cr_table16] A16, [cr_table16det3] C16, [cr_table11] A11 WHERE A11.DOCUMENT = C16.CUENTA AND A16.DOCUMENT = C16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY = @camp3 AND A16.COMPANY = A11.COMPANY AND IsNull(A16.TIP_CONS, '') = @camp2 AND (A16.TIPO = 'G' OR A16.TIPO = 'E')"
            End If
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                While recSet.Read

                    If hpm2 = "E" Then

                        ' Same columns as call_Detalles_empleado_nomina: code, description, note,
                        ' percent, quantity, unit value, saved line amount, start, end.
                        Dim as6 As New ListViewItem(CStr(rrLbx_5.Items.Count + 1))
                        as6.SubItems.Add(recSet(0))
                        as6.SubItems.Add(recSet(3))
                        as6.SubItems.Add(recSet(2))

                        val1 = recSet(6)
                        as6.SubItems.Add(FormatNumber(val1, 2))

                        val2 = recSet(4)
                        as6.SubItems.Add(FormatNumber(val2, 2))

                        val3 = recSet(5)
                        as6.SubItems.Add(FormatNumber(val3, 2))
                        as6.SubItems.Add(FormatNumber(recSet(1), 2))

                        fecha_ini_nom = recSet(7)
                        as6.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                        fecha_fin_nom = recSet(8)
                        as6.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))
                        rrLbx_5.Items.Add(as6)

                    Else

                        ' Non-payroll rows hold the number, code, description, the VR_1 amount and
                        ' the note.
                        Dim as1 As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                        as1.SubItems.Add(recSet(0))
                        val5 = recSet(1)
                        as1.SubItems.Add(recSet(3))
                        as1.SubItems.Add(FormatNumber(val5, 2))
                        as1.SubItems.Add(recSet(2))
                        rLbx_2.Items.Add(as1)

                    End If

                End While
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        ' Closes whichever reader is still open: the detail reader when the document was found, or
        ' the header reader when it was not.
        recSet.Close()


        datConnection.Close()

        ' call_Detalles runs only when the first character of ParametrosAndroid is "1". calcpaque
        ' runs on every path that reaches it, including a document that was not found.
        If Mid(ParametrosAndroid, 1, 1) = "1" Then
            call_Detalles()
        End If

        calcpaque()

        Exit Sub

err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

End Class
