Option Compare Text
Imports System
Imports System.Data.Sql
Imports System.Data
Imports System.Data.SqlClient
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Public nameform As String, code_cliente As String, numero1 As Double, numero2 As Double, numero3 As Double, _
    dcto_ccial As Double, days_payment As Integer, tipo_u As String, code_city As String, nomina_par_empl As String, code_cuenta_gasto As String, tipo_gasto As String, _
    observ_gasto As String, date_birthday As DateTime, Activador As String

    ''' <summary>
    ''' Checks the form, then looks up whether the customer already exists and asks for
    ''' confirmation. It then runs spProcedimiento76W in mode 'N' (new) or 'M' (modify), optionally
    ''' mirrors the row to a local database, and triggers a sync call.
    ''' </summary>
    Private Sub savClient()
        On Error GoTo errores
        ' Each required-field check stops at the first failing control and focuses it. The message
        ' is the control's label text placed between aviso9 and aviso10.
        If TB_14.Text = "" Then
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        ' CB_30 is required only while both CB_42 and CB_30 are visible.
        If CB_42.Visible And CB_30.Text = "" And CB_30.Visible Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible Then
            MsgBox(aviso9 + " " + rLb_31.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If
        If CB_32.Text = "" And CB_32.Visible Then
            MsgBox(aviso9 + " " + rLb_32.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_32.Focus()
            Exit Sub
        End If
        ' When CB_33 is visible it must hold exactly SI or NO, since the value is turned into the
        ' ACTIVO flag further down.
        If CB_33.Text <> "SI" And CB_33.Text <> "NO" And CB_33.Visible Then
            MsgBox(aviso9 + " " + rLb_33.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_33.Focus()
            Exit Sub
        End If

        ' Every text that reaches a parameter is screened by validacionSQL first; a true result
        ' rejects it and focuses that control. TB_2 is trimmed here, matching the trimmed value
        ' later sent as @camp3.
        If validacionSQL(TB_5.Text, av_154) = True Then
            TB_5.Focus()
            Exit Sub
        End If
        If validacionSQL(Trim(TB_2.Text), av_154) = True Then
            TB_2.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_7.Text, av_154) = True Then
            TB_7.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_8.Text, av_154) = True Then
            TB_8.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_10.Text, av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_16.Text, av_154) = True Then
            TB_16.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_32.Text, av_154) = True Then
            CB_32.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_9.Text, av_154) = True Then
            TB_9.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_12.Text, av_154) = True Then
            TB_12.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, av_154) = True Then
            CB_31.Focus()
            Exit Sub
        End If

        ' Types A and V can be loaded by call_user only to be refused, and here they cannot be
        ' saved either.
        If CB_32.Text = "V" Or CB_32.Text = "A" Or CB_32.Text = "v" Or CB_32.Text = "a" Then
            MsgBox(av_99, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The three retention values stay 0 unless their box holds a number after trimming. For
        ' example, " 3 " gives 3 and "abc" gives 0.
        Dim valtmp As Double = 0
        Dim valtmp2 As Double = 0
        Dim valtmp3 As Double = 0
        ' Stores the 1-based position of CB_30 as text, the reverse of call_user's recSet(10) - 1.
        ' Index 1 gives "2", and no selection (-1) gives "0".
        Dim nombre_pais As String = CB_30.SelectedIndex + 1


        If IsNumeric(Trim(TB_43.Text)) Then
            valtmp = Trim(TB_43.Text)
        End If
        If IsNumeric(Trim(TB_44.Text)) Then
            valtmp2 = Trim(TB_44.Text)
        End If
        If IsNumeric(Trim(TB_45.Text)) Then
            valtmp3 = Trim(TB_45.Text)
        End If
        conexionppal()
        ' Uses the same company-underscore-document key as call_user. A match marks the save as a
        ' modification and shows aviso15 before the confirmation dialog.
        Sql.CommandText = "Select DOCUMENT from cr_table2 Where DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
        Else
            modific = "NO"
        End If
        recSet.Close()
        If date_birthday < "1900-01-01" Then
            date_birthday = "1910-01-01"
        End If
        ' Only "NO" maps to "0". Any other text, including the empty text of a hidden CB_33, maps
        ' to "1".
        If CB_33.Text = "NO" Then
            Activador = "0"
        Else
            Activador = "1"
        End If
        ' The second button (No) is the default, so pressing Enter cancels. Only Yes leads to any
        ' write.
        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then


            ' Replaces the type-plus-mail value call_user left in tipo_u with the bare type typed
            ' in CB_32.
            tipo_u = CB_32.Text
            Dim tipo_persona As String = ""
            ' Reverse of the code-to-label mapping in call_user. An unrecognised label sends an
            ' empty code, and code 4 has no label in either direction.
            If CB_42.Text = "PERSONA NATURAL(CÉDULA)" Then
                tipo_persona = "2"
            ElseIf CB_42.Text = "PERSONA TRIBUTARIA(NIT)" Then
                tipo_persona = "1"
            ElseIf CB_42.Text = "CÉDULA" Then
                tipo_persona = "3"
            ElseIf CB_42.Text = "PASAPORTE" Then
                tipo_persona = "5"
            ElseIf CB_42.Text = "ID EXTRANJERA" Then
                tipo_persona = "6"
            ElseIf CB_42.Text = "CÉDULA EXTRANJERÍA" Then
                tipo_persona = "7"
            ElseIf CB_42.Text = "NIT OTRO PAÍS" Then
                tipo_persona = "8"
            Else
                tipo_persona = ""
            End If




            ' The parameter list is built once before the branch, and both the 'N' and 'M'
            ' commands use it. Every value goes as VarChar, so numbers are sent through ToString.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & TB_1.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_5.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_2.Text)
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TB_7.Text
            Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = TB_8.Text
            Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = tipo_u
            Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = numero1.ToString
            Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = TB_10.Text
            Sql.Parameters.Add("@camp11_2", SqlDbType.VarChar).Value = Trim(TB_16.Text)
            Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = numero2.ToString
            ' Takes the last eight characters of av_40 behind "W_". For a 10-character av_40, Mid
            ' starts at 3 and takes characters 3 to 10. An av_40 shorter than 8 characters gives
            ' Mid a start below 1, which raises an error caught by errores.
            Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(date_birthday, "yyyy/MM/dd")
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = code_city
            Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = dcto_ccial.ToString
            Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = days_payment.ToString
            Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = ""
            Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = Activador
            Sql.Parameters.Add("@camp19_2", SqlDbType.VarChar).Value = TB_34.Text
            Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = tipo_persona
            Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = Trim(TB_38.Text)
            Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = Trim(TB_39.Text)
            Sql.Parameters.Add("@camp23", SqlDbType.VarChar).Value = Trim(TB_40.Text)
            Sql.Parameters.Add("@camp24", SqlDbType.VarChar).Value = Trim(TB_41.Text)
            Sql.Parameters.Add("@camp25", SqlDbType.VarChar).Value = usuario
            Sql.Parameters.Add("@camp26", SqlDbType.VarChar).Value = Trim(TB_36.Text)
            Sql.Parameters.Add("@camp27", SqlDbType.VarChar).Value = CB_47.Text
            Sql.Parameters.Add("@camp28", SqlDbType.VarChar).Value = ""
            Sql.Parameters.Add("@camp29", SqlDbType.VarChar).Value = Trim(TB_35.Text)
            Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = valtmp.ToString
            Sql.Parameters.Add("@camp31", SqlDbType.VarChar).Value = valtmp2.ToString
            Sql.Parameters.Add("@camp32", SqlDbType.VarChar).Value = valtmp3.ToString
            Sql.Parameters.Add("@camp33", SqlDbType.VarChar).Value = nombre_pais
            If modific = "NO" Then

                ' New records pass the literal 'N'. The procedure's first returned column is read
                ' as the new customer code, and it stays empty when no row comes back.
                Sql.CommandText = "Exec spProcedimiento76W @camp1, @camp2, @camp3, @camp4, 'N', @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp11_2, @camp12, @camp13, @camp14, @camp15, @camp16, @camp17, @camp18, @camp19, @camp19_2, @camp20, @camp21, @camp22, @camp23, @camp24, @camp25, @camp26, @camp27, @camp28, @camp29, @camp30, @camp31, @camp32, @camp33"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    code_cliente = recSet(0)
                Else
                    code_cliente = ""
                End If
                recSet.Close()
                mensajefin = aviso20 + code_cliente
                ' The local mirror runs only when ruta_local is not "N" and server_conting is "S".
                ' "2" selects the Cliente table and "N" selects an insert.
                If ruta_local <> "N" And server_conting = "S" Then
                    guarda_local("2", "N", codempresa, code_cliente, Trim(TB_2.Text), TB_14.Text, tipo_u, TB_7.Text, TB_8.Text, Trim(TB_16.Text), TB_5.Text, dcto_ccial.ToString, days_payment.ToString, valtmp.ToString, valtmp2.ToString, valtmp3.ToString, tipo_persona)
                End If
                ' The sync procedure is skipped only when Swb equals "001".
                If Swb <> "001" Then
                    Sinc_server001(codempresa, usuario, "2")
                End If
            Else
                ' A modification needs "02S" somewhere in permisos, and compare mode 1 makes the
                ' search ignore case. Without it only av_100 is reported and nothing is written.
                If InStr(1, permisos, "02S", 1) = 0 Then
                    mensajefin = av_100
                Else
                    If modific = "SI" And InStr(1, permisos, "02S", 1) > 0 Then
                        Sql.CommandText = "Exec spProcedimiento76W @camp1, @camp2, @camp3, @camp4, 'M', @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp11_2, @camp12, @camp13, @camp14, @camp15, @camp16, @camp17, @camp18, @camp19, @camp19_2, @camp20, @camp21, @camp22, @camp23, @camp24, @camp25, @camp26, @camp27, @camp28, @camp29, @camp30, @camp31, @camp32, @camp33"
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                        ' For a modification the document in TB_1 is already the key, so it is
                        ' reported and passed to guarda_local as APTO instead of a returned code.
                        mensajefin = aviso19 + TB_1.Text
                        If ruta_local <> "N" And server_conting = "S" Then
                            guarda_local("2", "M", codempresa, TB_1.Text, Trim(TB_2.Text), TB_14.Text, tipo_u, TB_7.Text, TB_8.Text, Trim(TB_16.Text), TB_5.Text, dcto_ccial.ToString, days_payment.ToString, valtmp.ToString, valtmp2.ToString, valtmp3.ToString, tipo_persona)
                        End If
                        If Swb <> "001" Then
                            Sinc_server001(codempresa, usuario, "2")
                        End If
                    End If
                End If
            End If

            ' Reached after an insert, an update or a permission refusal; each of these clears the
            ' form. Answering No skips this, so the entered data stays on screen.
            MsgBox(mensajefin, MsgBoxStyle.Information, "CysaRio")
            limpiar()

        End If
        ' Runs on every path that does not raise an error, including a cancelled dialog.
        datConnection.Close()
        Exit Sub

' Sinc_server001 and guarda_local have no handler of their own, so their errors land here. That is
' why the secondary connection and reader are closed as well as the main ones.
errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        If recSet3 IsNot Nothing AndAlso recSet3.IsClosed = False Then
            recSet3.Close()
        End If
        If datConnection3.State <> ConnectionState.Closed Then
            datConnection3.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub
    ''' <summary>
    ''' Opens the secondary connection, runs spProcedimiento21_N once and closes it again. The
    ''' arguments are reordered to company, f_3 (savClient passes "2"), user and then the literal
    ''' 'W'.
    ''' </summary>
    Private Sub Sinc_server001(ByVal f_1 As String, ByVal f_2 As String, ByVal f_3 As String)
        datConnection3.ConnectionString = "data source = 203.0.113.10, 1975; initial catalog =12CON34RES2018; user id = <db-user>; password = <db-password>"
        datConnection3.Open()
        ' Clears any leftovers before adding parameters, because Sql3 is shared with guarda_local.
        Sql3.Parameters.Clear()
        Sql3.Parameters.Add("@f1", SqlDbType.VarChar).Value = f_1
        Sql3.Parameters.Add("@f2", SqlDbType.VarChar).Value = f_2
        Sql3.Parameters.Add("@f3", SqlDbType.VarChar).Value = f_3
        Sql3.CommandText = "EXEC [spProcedimiento21_N] @f1, @f3, @f2, 'W'"
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader()
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
    End Sub
    ''' <summary>
    ''' bd_local picks the table ("2" for Cliente, "3" for Novd), and tipo_cliente_local picks
    ''' insert ("N") or update ("M"). Any other pair leaves Sql3.CommandText as it was before the
    ''' call.
    ''' </summary>
    Private Sub guarda_local(ByVal bd_local As String, ByVal tipo_cliente_local As String, ByVal f_1 As String, ByVal f_2 As String, ByVal f_3 As String, ByVal f_4 As String, ByVal f_5 As String,
                             ByVal f_6 As String, ByVal f_7 As String, ByVal f_8 As String, ByVal f_9 As String, ByVal f_10 As String, ByVal f_11 As String, ByVal f_12 As String, ByVal f_13 As String,
                             ByVal f_14 As String, ByVal f_15 As String)
        ' Connects to the master catalog on ruta_local using the stored local user and password.
        ' savClient calls this only when ruta_local is not "N".
        datConnection3.ConnectionString = "data source = " + ruta_local + "; initial catalog =master; user id = " + user_local + "; password = " + passw_ser_local
        datConnection3.Open()
        Sql3.Parameters.Clear()
        ' All fifteen parameters are added whatever statement is chosen, and the Novd statements
        ' use only @f1 to @f11.
        Sql3.Parameters.Add("@f1", SqlDbType.VarChar).Value = f_1
        Sql3.Parameters.Add("@f2", SqlDbType.VarChar).Value = f_2
        Sql3.Parameters.Add("@f3", SqlDbType.VarChar).Value = f_3
        Sql3.Parameters.Add("@f4", SqlDbType.VarChar).Value = f_4
        Sql3.Parameters.Add("@f5", SqlDbType.VarChar).Value = f_5
        Sql3.Parameters.Add("@f6", SqlDbType.VarChar).Value = f_6
        Sql3.Parameters.Add("@f7", SqlDbType.VarChar).Value = f_7
        Sql3.Parameters.Add("@f8", SqlDbType.VarChar).Value = f_8
        Sql3.Parameters.Add("@f9", SqlDbType.VarChar).Value = f_9
        Sql3.Parameters.Add("@f10", SqlDbType.VarChar).Value = f_10
        Sql3.Parameters.Add("@f11", SqlDbType.VarChar).Value = f_11
        Sql3.Parameters.Add("@f12", SqlDbType.VarChar).Value = f_12
        Sql3.Parameters.Add("@f13", SqlDbType.VarChar).Value = f_13
        Sql3.Parameters.Add("@f14", SqlDbType.VarChar).Value = f_14
        Sql3.Parameters.Add("@f15", SqlDbType.VarChar).Value = f_15
        If tipo_cliente_local = "N" And bd_local = "2" Then
            ' savClient supplies Company, APTO (the returned code), PASSW, name, type, both
            ' phones, TB_16 as ADRESS2 and TB_5 as MAIL. These are the same columns call_user
            ' loads into those boxes, followed by discount, days, the three retentions and the
            ' tax-person code.
            Sql3.CommandText = "insert into Cliente (Company, APTO, PASSW, [NAME], [TIPO], [PHONE1], [PHONE2], [ADRESS2], [MAIL], DCTO, DAYS, rte_fte, rte_iva, rte_ica, TIP_TRIB) values(" &
                "@f1, @f2, @f3, @f4, @f5, @f6, @f7, @f8, @f9, @f10, @f11, @f12, @f13, @f14, @f15)"
        ElseIf tipo_cliente_local = "M" And bd_local = "2" Then
            ' Rows are matched on Company and APTO, so an update never changes the key itself.
            Sql3.CommandText = "UPDATE Cliente SET PASSW = @f3, [NAME] = @f4, [TIPO] = @f5, [PHONE1] = @f6, [PHONE2] = @f7, [ADRESS2] = @f8" &
                 ", [MAIL] = @f9, DCTO = @f10, DAYS = @f11, rte_fte = @f12, rte_iva = @f13, rte_ica = @f14, TIP_TRIB = @f15 WHERE Company = @f1 and APTO = @f2"
        ElseIf tipo_cliente_local = "N" And bd_local = "3" Then
            ' DOCUMENT is the company code joined directly to @f2, the same unseparated key
            ' call_noved looks up. For example, company "01" and item "A7" give "01A7". The
            ' remaining columns get fixed 'n' and 0 values.
            Sql3.CommandText = "insert into Novd (Company, DOCUMENT, DESCR, PRICE1, PRICE2, GRUPO1, GRUPO2, GRUPO3, OBSERV, BODEGA, UND_MED, invMax, invMin, tiempoRep, Iva, Promedio_mens, REFERENCIA) values(" &
                "@f1, @f1 + @f2, @f3, @f4, @f5, @f6, @f7, @f8, @f9, 'n', 'n', 0, 0, 0, @f10, 0, @f11)"
        ElseIf tipo_cliente_local = "M" And bd_local = "3" Then
            Sql3.CommandText = "UPDATE Novd SET DESCR = @f3, PRICE1 = @f4, PRICE2 = @f5, GRUPO1 = @f6, GRUPO2 = @f7, GRUPO3 = @f8" &
                 ", OBSERV = @f9, Iva = @f10, REFERENCIA = @f11 WHERE Company = @f1 and DOCUMENT = @f1 + @f2"
        End If
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader()
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
    End Sub
    ''' <summary>
    ''' Only the form's own Controls collection is walked, so controls nested inside containers are
    ''' not reached by this loop.
    ''' </summary>
    Private Sub limpiar()
        For Each ctrl In Me.Controls
            ' Names beginning with "r" (any case, under Option Compare Text), such as the rLb_
            ' labels, keep their text. All other top-level controls, including buttons and Lb_3,
            ' are blanked and some are restored below.
            If Mid(ctrl.Name, 1, 1) <> "r" Then
                ctrl.Text = ""
            End If
        Next
        rChB_1.Checked = False
        Button6.Text = av_114
        Button7.Text = av_126
        Button8.Text = av_127
        Button11.Text = av_304
        Button12.Text = av_305
        numero1 = 0
        numero2 = 0
        numero3 = 0
        tipo_u = "N"
        ' Lb_3 was blanked by the loop above, so today's date is written back into it.
        Lb_3.Text = Date.Today
        rrLbx_3.Visible = False
        rrLbx_3.Items.Clear()
        rLbx_2.Items.Clear()
        CB_47.Items.Clear()
        ' CB_30 returns to its first item only on the USUARIOS form with CB_42 visible, matching
        ' the index-0 default call_user applies.
        If CB_42.Visible = True And nameform = "USUARIOS" Then
            CB_30.SelectedIndex = 0
        End If
        nomina_par_empl = ""
        code_cuenta_gasto = ""
        tipo_gasto = ""
        observ_gasto = ""
        ' Clearing code_city means a save that follows without a new lookup sends an empty city
        ' code.
        code_city = ""
    End Sub
End Class
