' Saves a supplier or employee record from the form into cr_table12, inserting when no row has the
' key and updating when one does. The entered fields are checked in a fixed order; the first check
' that fails focuses its control and ends the save. Connection, command, reader and the flags
' modific, Activador and tipoemp are shared class state. The reused Sql command has its parameters
' cleared after every execution. Option Compare Text makes the = and <> string tests here ignore
' case.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Private Sub savProveed()
        ' Any runtime error jumps to errsav, which clears parameters, closes an open reader and
        ' connection, and shows the error text.
        On Error GoTo errsav

        ' Only the first failing check runs. A blank TB_1 is reported before any content check,
        ' and a blank TB_14 is reported last.
        If TB_1.Text = "" Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, vbCritical)
            TB_1.Focus()
            Exit Sub
        ElseIf CB_30.Text <> "SI" And CB_30.Text <> "NO" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, vbCritical)
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_5.Text, av_154) = True Then
            TB_5.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_7.Text, av_154) = True Then
            TB_7.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_8.Text, av_154) = True Then
            TB_8.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_10.Text, av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_16.Text, av_154) = True Then
            TB_16.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_17.Text, av_154) = True Then
            TB_17.Focus()
            Exit Sub
        ElseIf TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, vbCritical)
            TB_14.Focus()
            Exit Sub
        End If

        Call conexionppal()

        Sql.CommandText = "Select DOCUMENT from cr_table12 Where DOCUMENT = @camp1"
        ' The key is the company code joined to the trimmed document. For example, codempresa "01"
        ' and TB_1 " 123 " give "01123", the same value later bound as @camp15.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Trim(TB_1.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        ' The parameters are cleared at once because the same Sql object is reused and the write
        ' adds its own @camp names.
        Sql.Parameters.Clear()
        ' An existing row switches the save to the update path. The user is warned before the
        ' confirmation prompt.
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, vbExclamation, "GARVIRO®")
        Else
            modific = "NO"
        End If
        recSet.Close()

        ' Activador is "0" only when CB_30 matches av_366. Any other text, including that of a
        ' hidden combo, gives "1".
        If CB_30.Text = av_366 Then
            Activador = "0"
        Else
            Activador = "1"
        End If

        ' If CB_33 matches none of the five labels, cat stays Nothing, and concatenation writes it
        ' as an empty quoted value.
        Dim cat As String = Nothing
        If CB_33.Text = av_371 Then
            cat = "1"
        ElseIf CB_33.Text = av_372 Then
            cat = "2"
        ElseIf CB_33.Text = av_373 Then
            cat = "3"
        ElseIf CB_33.Text = av_374 Then
            cat = "4"
        ElseIf CB_33.Text = av_375 Then
            cat = "5"
        End If

        ' The item list is rebuilt only after its text has been read into cat.
        CB_33.Items.Clear()
        CB_33.Items.Add(av_371)
        CB_33.Items.Add(av_372)
        CB_33.Items.Add(av_373)
        CB_33.Items.Add(av_374)
        CB_33.Items.Add(av_375)

        If CB_42.Text = av_367 Then
            tipoemp = "E"
        Else
            tipoemp = "P"
        End If


        ' Each row adds its sixth subitem and the next index. Two rows ("A","10") and ("B","20")
        ' give "1~A¬10¬2~B¬20¬3~¤¤2", and an empty list gives "¤¤0".
        nomina_par_empl = ""
        Dim valor As String
        For i As Integer = 1 To rLbx_2.Items.Count
            valor = rLbx_2.Items(i - 1).SubItems(1).Text
            numero1 = rLbx_2.Items(i - 1).SubItems(5).Text
            If i = 1 Then
                nomina_par_empl = i.ToString & "~" & valor & "¬" & numero1.ToString & "¬" & (i + 1).ToString & "~"
            Else
                nomina_par_empl = nomina_par_empl & valor & "¬" & numero1.ToString & "¬" & (i + 1).ToString & "~"
            End If
        Next

        nomina_par_empl = nomina_par_empl & "¤¤" & rLbx_2.Items.Count.ToString

        Mensaje = aviso14
        ' No is the default button. Answering No writes nothing, but the connection is still
        ' closed below.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' The parameters are bound before the statement is chosen, so one set serves both the
            ' insert and the update.
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_14.Text) 'NAME
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_7.Text 'PHONE1
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TB_10.Text 'OBSERV
            Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_5.Text 'MAIL
            Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = TB_8.Text 'PHONE2
            Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = TB_16.Text 'ADRESS
            Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = code_city 'CITY
            Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = TB_38.Text 'STRING1
            Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = TB_39.Text 'STRING2
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = codempresa & Trim(TB_1.Text) 'DOCUMENT
            Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = TB_40.Text 'STRING3
            Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = TB_41.Text 'STRING4
            Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = usuario 'USER
            ' Takes the last eight characters of av_40. If av_40 is shorter than eight characters,
            ' the Mid start drops below 1, which raises an error handled at errsav.
            Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = nomina_par_empl 'NOMINA
            Sql.Parameters.Add("@camp21", SqlDbType.Float).Value = numero2 'SALARY

            If modific = "NO" Then
                ' COMPANY, TIPO, ACTIVO, TIPO_CONTRATO, PERIOD_DAYS and both dates (as yyyyMMdd)
                ' are concatenated in as text. VALOR1 and VALOR2 start at 0 and NOW comes from
                ' GETDATE().
                Sql.CommandText = "insert into cr_table12 (DOCUMENT, NAME, MAIL, " & _
                            "COMPANY, PHONE1, PHONE2, TIPO, VALOR1, VALOR2, OBSERV, ACTIVO, " & _
                            "ADRESS, CITY, SALARY, TIPO_CONTRATO, STRING1, STRING2, STRING3, STRING4, PERIOD_DAYS, [NOW], " & _
                            "FECHA_NACE, FECHA_ING, [USER], PLATAFORMA_VERSION, NOMINA) " & _
                            "values(@camp15, @camp3, @camp9, '" & codempresa & "', " & _
                            "@camp4, @camp10, '" & tipoemp & "', " & _
                            "0, 0, @camp7, '" & Activador & "' , @camp11, @camp12, @camp21, '" & cat & "', @camp13, @camp14, @camp16, @camp17, " & days_payment.ToString & ", GETDATE(), '" & Format$(date_birthday, "yyyyMMdd") & "', '" & Format$(fecha_vigencia, "yyyyMMdd") & "', @camp18, @camp19, @camp20)"
                Sql.Connection = datConnection
                ' The statement runs through ExecuteReader, and the reader is closed straight
                ' after.
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & TB_1.Text
            ElseIf modific = "SI" Then
                ' The update leaves COMPANY, VALOR1, VALOR2, NOW, USER and PLATAFORMA_VERSION
                ' untouched. It records the editor in USER_MODIFY, P_VERS_MODIF and FECHA_MODIFIC.
                Sql.CommandText = "Update cr_table12 Set  MAIL = @camp9, " & _
                                  "NAME = @camp3, PHONE1 = @camp4, " & _
                                  "PHONE2 = @camp10, " & _
                                  "OBSERV = @camp7, ACTIVO ='" & Activador & "', " & _
                                  "ADRESS = @camp11, CITY = @camp12, SALARY = @camp21, " & _
                                  "TIPO_CONTRATO = '" & cat & "', " & _
                                  "STRING1 = @camp13, STRING2 = @camp14, STRING3 = @camp16, STRING4 = @camp17, " & _
                                  "PERIOD_DAYS = " & days_payment.ToString & ", " & _
                                  "FECHA_NACE = '" & Format$(date_birthday, "yyyyMMdd") & "', FECHA_ING = '" & Format$(fecha_vigencia, "yyyyMMdd") & "', " & _
                                  "NOMINA = @camp20, USER_MODIFY = @camp18, P_VERS_MODIF = @camp19, " & _
                                  "FECHA_MODIFIC = GETDATE(), TIPO = '" & tipoemp & "' " & _
                                  "WHERE DOCUMENT = @camp15"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso19 & TB_1.Text
            End If
            MsgBox(mensajefin, vbInformation, "GARVIRO®")
            ' The form is cleared only after a confirmed write.
            Call limpiar()
        End If
        datConnection.Close()
        Exit Sub
errsav:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Upper-cases name and returns True, after showing mensaje, if it contains any of the eight
    ''' strings held in delete, insert, update_1, back, select_1, drop_1, truncate_1 and replace_1,
    ''' compared without regard to case. Otherwise it returns False.
    ''' </summary>
    Public Function validacionSQL(ByVal name As String, ByVal mensaje As String)
        If InStr(1, UCase(name), delete, CompareMethod.Text) > 0 Or InStr(1, UCase(name), insert, CompareMethod.Text) > 0 Or InStr(1, UCase(name), update_1, CompareMethod.Text) > 0 Or InStr(1, UCase(name), back, CompareMethod.Text) > 0 Or InStr(1, UCase(name), select_1, CompareMethod.Text) > 0 Or InStr(1, UCase(name), drop_1, CompareMethod.Text) > 0 Or InStr(1, UCase(name), truncate_1, CompareMethod.Text) > 0 Or InStr(1, UCase(name), replace_1, CompareMethod.Text) > 0 Then
            MessageBox.Show(mensaje)
            Return True
        Else
            Return False
        End If
    End Function
End Class
