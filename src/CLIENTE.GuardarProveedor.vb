' Saves the record shown on this form into cr_table12 after checking its fields. Required fields
' are checked first, and free-text fields are screened by validacionSQL. The method then looks up
' whether the document key already exists and uses that result to choose between insert and
' update. Derived codes and a NOMINA string are built from the controls, and the user must confirm
' before anything is written. One shared Sql command, recSet reader and datConnection are reused
' throughout, so each step clears the parameters and closes the reader before the next command
' runs.
Option Compare Text
Imports System.Data
Imports System.Data.SqlClient
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Private Sub savProveed()
        ' Any runtime error jumps to Err_proc, which clears the shared parameters and closes the
        ' reader and connection.
        On Error GoTo Err_proc

        ' Checks run in order and the first failure focuses its control and stops. TB_1 and TB_14
        ' are required, and CB_30 must read SI or NO only while it is visible.
        If TB_1.Text = "" Then
            MsgBox(aviso9 + " " + rLb_1.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        ElseIf CB_30.Text <> "SI" And CB_30.Text <> "NO" And CB_30.Visible = True Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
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
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        conexionppal()

        ' The key is codempresa followed by the trimmed TB_1, the same value later sent as
        ' @camp15. For example, codempresa "01" and TB_1 " 123 " give "01123".
        Sql.CommandText = "Select DOCUMENT from cr_table12 Where DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Trim(TB_1.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Sql is reused for the write below, so its parameters must be cleared or the names would
        ' be added twice.
        Sql.Parameters.Clear()

        ' An existing record only triggers a warning. The flow continues, and modific later
        ' selects UPDATE instead of INSERT.
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
        Else
            modific = "NO"
        End If

        ' The reader must be closed before another command runs on the same connection.
        recSet.Close()

        ' ACTIVO is '0' when CB_30 shows av_366 and '1' for any other text.
        If CB_30.Text = av_366 Then
            Activador = "0"
        Else
            Activador = "1"
        End If

        ' Empty date fields leave Date.MinValue, outside the DATETIME range; as in savClient they
        ' are stored as 1910-01-01.
        If date_birthday < CDate("1900-01-01") Then date_birthday = "1910-01-01"
        If fecha_vigencia < CDate("1900-01-01") Then fecha_vigencia = "1910-01-01"

        Dim XX As String = ""

        ' XX becomes the TIPO_CONTRATO code 1 to 5. If no option matches, it stays "" and '' is
        ' stored.
        If CB_33.Text = av_371 Then
            XX = "1"
        ElseIf CB_33.Text = av_372 Then
            XX = "2"
        ElseIf CB_33.Text = av_373 Then
            XX = "3"
        ElseIf CB_33.Text = av_374 Then
            XX = "4"
        ElseIf CB_33.Text = av_375 Then
            XX = "5"
        End If

        ' Any of the five contract options missing from the list is added back after saving.
        If Not CB_33.Items.Contains(av_371) Then CB_33.Items.Add(av_371)
        If Not CB_33.Items.Contains(av_372) Then CB_33.Items.Add(av_372)
        If Not CB_33.Items.Contains(av_373) Then CB_33.Items.Add(av_373)
        If Not CB_33.Items.Contains(av_374) Then CB_33.Items.Add(av_374)
        If Not CB_33.Items.Contains(av_375) Then CB_33.Items.Add(av_375)

        If CB_42.Text = av_367 Then
            tipoemp = "E"
        Else
            tipoemp = "P"
        End If

        Dim sre As String

        ' Builds NOMINA from each row's SubItems 1 and 5. Rows (A,10) and (B,20) give
        ' "1~A¬10¬2~B¬20¬3~¤¤2", and an empty list gives "¤¤0".
        nomina_par_empl = ""

        For i = 1 To rLbx_2.Items.Count
            sre = rLbx_2.Items.Item(i - 1).SubItems(1).Text
            numero1 = rLbx_2.Items.Item(i - 1).SubItems(5).Text

            If i = 1 Then
                nomina_par_empl = i.ToString + "~" + sre + "¬" + numero1.ToString + "¬" + (i + 1).ToString + "~"
            Else
                nomina_par_empl = nomina_par_empl + sre + "¬" + numero1.ToString + "¬" + (i + 1).ToString + "~"
            End If
        Next

        nomina_par_empl = nomina_par_empl + "¤¤" + rLbx_2.Items.Count.ToString

        Mensaje = aviso14
        ' No is the default button, and only Yes writes anything.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = vbYes Then

            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_14.Text)
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_7.Text
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TB_10.Text
            Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_5.Text
            Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = TB_8.Text
            Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = TB_16.Text
            Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = code_city
            Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = TB_38.Text
            Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = TB_39.Text
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = codempresa & Trim(TB_1.Text)
            Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = TB_40.Text
            Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = TB_41.Text
            Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = usuario
            ' Takes the last eight characters of av_40. If av_40 is shorter than eight characters,
            ' Mid gets a start below 1 and the error handler runs.
            Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = nomina_par_empl
            Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp22", SqlDbType.Float).Value = numero2

            If modific = "NO" Then
                ' Dates are written as yyyyMMdd literals. VALOR1 and VALOR2 are fixed at 0, and
                ' NOW comes from the server clock via GETDATE.
                Sql.CommandText() = "insert into cr_table12 (DOCUMENT, NAME, MAIL, COMPANY, PHONE1, PHONE2, TIPO, VALOR1, VALOR2, OBSERV, ACTIVO, ADRESS, CITY, SALARY" +
                                    ", TIPO_CONTRATO, STRING1, STRING2, STRING3, STRING4, PERIOD_DAYS, [NOW], FECHA_NACE, FECHA_ING, [USER], PLATAFORMA_VERSION, NOMINA) " +
                                    "values(@camp15, @camp3, @camp9, @camp21, @camp4, @camp10, '" & tipoemp & "', 0, 0, @camp7, '" & Activador & "' , @camp11" +
                                    ", @camp12, @camp22, '" & XX & "', @camp13, @camp14, @camp16, @camp17, " + days_payment.ToString + ", GETDATE(), " +
                                    "'" & Format(date_birthday, "yyyyMMdd") & "', '" & Format(fecha_vigencia, "yyyyMMdd") & "', @camp18, @camp19, @camp20)"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                mensajefin = aviso20 + TB_1.Text
            ElseIf modific = "SI" Then

                ' The update leaves DOCUMENT, COMPANY, NOW and USER unchanged. It records the
                ' editor in USER_MODIFY, P_VERS_MODIF and FECHA_MODIFIC.
                Sql.CommandText = "Update cr_table12 Set  MAIL = @camp9, NAME = @camp3, PHONE1 = @camp4, PHONE2 = @camp10, OBSERV = @camp7, ACTIVO ='" & Activador & "', " +
                                  "ADRESS = @camp11, CITY = @camp12, SALARY = @camp22, TIPO_CONTRATO = '" & XX & "', STRING1 = @camp13, STRING2 = @camp14, " +
                                  "STRING3 = @camp16, STRING4 = @camp17, PERIOD_DAYS = " + days_payment.ToString + ", FECHA_NACE = '" & Format(date_birthday, "yyyyMMdd") & "', " +
                                  "FECHA_ING = '" & Format(fecha_vigencia, "yyyyMMdd") & "', NOMINA = @camp20, USER_MODIFY = @camp18, P_VERS_MODIF = @camp19," +
                                  " FECHA_MODIFIC = GETDATE(), TIPO = '" + tipoemp + "' WHERE DOCUMENT = @camp15"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                mensajefin = aviso19 + TB_1.Text

            End If

            MsgBox(mensajefin, MsgBoxStyle.Information, "GARVIRO®")
            ' The form is cleared only after a confirmed save.
            limpiar()

        End If
        ' Reached both after saving and when the user answers No, so the connection is closed
        ' either way.
        datConnection.Close()
        Exit Sub
Err_proc:
        ' Resets the shared command and connection so the next call starts clean.
        Sql.Parameters.Clear()
        If recSet IsNot Nothing AndAlso recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Returns a boxed Boolean that is True when any keyword field (delete, insert, update_1, back,
    ''' select_1, drop_1, truncate_1, replace_1) occurs anywhere in the uppercased text. Because it
    ''' matches substrings, a keyword inside a longer word also rejects the text.
    ''' </summary>
    Public Function validacionSQL(ByVal name As String, ByVal mensaje As String)
        Dim valor As Object = Nothing
        If InStr(1, UCase(name), delete) > 0 _
         Or InStr(1, UCase(name), insert) > 0 _
         Or InStr(1, UCase(name), update_1) > 0 _
         Or InStr(1, UCase(name), back) > 0 _
         Or InStr(1, UCase(name), select_1) > 0 _
         Or InStr(1, UCase(name), drop_1) > 0 _
         Or InStr(1, UCase(name), truncate_1) > 0 _
         Or InStr(1, UCase(name), replace_1) > 0 Then
            ' Shows the caller's message here, so callers never show it themselves.
            MessageBox.Show(mensaje)
            valor = True
        Else
            valor = False
        End If

        Return valor
    End Function
End Class
