Option Compare Text

Imports System.Data.SqlClient

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the client form, checks whether the client already exists, asks for confirmation,
    ''' then creates or updates it through spProcedimiento76W. It can also copy the record to a
    ''' local server and trigger a sync. Each failed check focuses the failing field and writes
    ''' nothing.
    ''' </summary>
    Private Sub savClient()
        ' Any runtime error, including one raised inside guarda_local or Sinc_server001, jumps to
        ' ManejadorErrores, which releases the shared reader and both connections.
        On Error GoTo ManejadorErrores

        ' TB_14 is always required. The later checks only apply to controls that are visible, so
        ' hidden fields may stay empty.
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        ' CB_30 is required only when both CB_42 and CB_30 are shown.
        If CB_42.Visible = True And CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If

        If CB_32.Text = "" And CB_32.Visible = True Then
            MsgBox(aviso9 & " " & rLb_32.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_32.Focus()
            Exit Sub
        End If

        ' Under Option Compare Text this also accepts "si" or "No". A hidden CB_33 is not checked,
        ' and later it yields Activador "1".
        If CB_33.Text <> "SI" And CB_33.Text <> "NO" And CB_33.Visible = True Then
            MsgBox(aviso9 & " " & rLb_33.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_33.Focus()
            Exit Sub
        End If


        ' A True result stops the save. Each text checked here is sent unchanged to the stored
        ' procedure later, so any new field sent there needs its own check.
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

        ' Option Compare Text makes these comparisons ignore case, so "V" and "v" already match
        ' the same test. The lowercase tests repeat the uppercase ones.
        If CB_32.Text = "V" Or CB_32.Text = "A" Or CB_32.Text = "v" Or CB_32.Text = "a" Then
            MsgBox(av_99, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The three withholding values default to 0. They keep 0 when their text box is blank or
        ' not numeric; for example, a TB_43 of "abc" sends "0".
        Dim aa_fte_rte As Double = 0
        Dim aa_rte_iva As Double = 0
        Dim aa_rte_ica As Double = 0
        ' SelectedIndex is zero-based and -1 with no selection, so the third item gives "3" and no
        ' selection gives "0".
        Dim AA_actividades As String = CB_30.SelectedIndex + 1

        If IsNumeric(Trim(TB_43.Text)) Then
            aa_fte_rte = Trim(TB_43.Text)
        End If

        If IsNumeric(Trim(TB_44.Text)) Then
            aa_rte_iva = Trim(TB_44.Text)
        End If

        If IsNumeric(Trim(TB_45.Text)) Then
            aa_rte_ica = Trim(TB_45.Text)
        End If

        ' Called before the first query. datConnection, used by every Sql command below, is closed
        ' at the end or in the handler.
        conexionppal()

        ' Clients are keyed as company code, underscore and TB_1. With codempresa "E1" and TB_1
        ' "900" the lookup key is "E1_900", the same value later sent as @camp1.
        Sql.CommandText = "Select DOCUMENT from cr_table2 Where DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        ' An existing row switches the save from the 'N' (new) call to the 'M' (modify) call
        ' below.
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
        Else
            modific = "NO"
        End If

        ' The reader must be closed before the next command runs on datConnection.
        recSet.Close()

        ' Dates earlier than 1900-01-01, such as an unset date, are stored as 1910-01-01.
        If date_birthday < CDate("1900-01-01") Then
            date_birthday = "1910-01-01"
        End If

        ' Only "NO" deactivates; every other value, including an empty hidden combo, stores "1".
        If CB_33.Text = "NO" Then
            Activador = "0"
        Else
            Activador = "1"
        End If

        Mensaje = aviso14
        ' No is the default button, so pressing Enter cancels the save and leaves the form as
        ' typed.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = vbYes Then

            tipo_u = CB_32.Text
            Dim ctipo_tributario As String = ""

            ' Each document type maps to a fixed code. Text that matches none of them sends an
            ' empty @camp20.
            If CB_42.Text = "PERSONA NATURAL(CÉDULA)" Then
                ctipo_tributario = "2"
            ElseIf CB_42.Text = "PERSONA TRIBUTARIA(NIT)" Then
                ctipo_tributario = "1"
            ElseIf CB_42.Text = "CÉDULA" Then
                ctipo_tributario = "3"
            ElseIf CB_42.Text = "PASAPORTE" Then
                ctipo_tributario = "5"
            ElseIf CB_42.Text = "ID EXTRANJERA" Then
                ctipo_tributario = "6"
            ElseIf CB_42.Text = "CÉDULA EXTRANJERÍA" Then
                ctipo_tributario = "7"
            ElseIf CB_42.Text = "NIT OTRO PAÍS" Then
                ctipo_tributario = "8"
            Else
                ctipo_tributario = ""
            End If
            ' One parameter set serves both the 'N' and 'M' calls. The two calls differ only in
            ' the literal passed fifth, which is why there is no @camp5.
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
            ' Takes the last eight characters of av_40; for a length of 10, Mid starts at 3 and
            ' reads characters 3 to 10. A value shorter than eight characters makes the start
            ' position invalid, so Mid raises an error and control goes to ManejadorErrores.
            Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            ' The slash in a .NET custom date format is the current culture's date separator. On
            ' some machines the text therefore contains "-" or "." instead.
            Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(date_birthday, "yyyy/MM/dd")
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = code_city
            Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = dcto_ccial.ToString
            Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = days_payment.ToString
            Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "" 'naturaleza
            Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = Activador
            Sql.Parameters.Add("@camp19_2", SqlDbType.VarChar).Value = TB_34.Text
            Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = ctipo_tributario
            Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = Trim(TB_38.Text)
            Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = Trim(TB_39.Text)
            Sql.Parameters.Add("@camp23", SqlDbType.VarChar).Value = Trim(TB_40.Text)
            Sql.Parameters.Add("@camp24", SqlDbType.VarChar).Value = Trim(TB_41.Text)
            Sql.Parameters.Add("@camp25", SqlDbType.VarChar).Value = usuario
            Sql.Parameters.Add("@camp26", SqlDbType.VarChar).Value = Trim(TB_36.Text)
            Sql.Parameters.Add("@camp27", SqlDbType.VarChar).Value = CB_47.Text
            Sql.Parameters.Add("@camp28", SqlDbType.VarChar).Value = "" 'código de banco
            Sql.Parameters.Add("@camp29", SqlDbType.VarChar).Value = Trim(TB_35.Text)
            Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = aa_fte_rte.ToString
            Sql.Parameters.Add("@camp31", SqlDbType.VarChar).Value = aa_rte_iva.ToString
            Sql.Parameters.Add("@camp32", SqlDbType.VarChar).Value = aa_rte_ica.ToString
            Sql.Parameters.Add("@camp33", SqlDbType.VarChar).Value = AA_actividades 'camp33 encuesta actividades económicas

            If modific = "NO" Then
                Sql.CommandText = "Exec spProcedimiento76W @camp1, @camp2, @camp3, @camp4, 'N', @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp11_2, @camp12, @camp13, @camp14, @camp15, @camp16, @camp17, @camp18, @camp19, @camp19_2, @camp20, @camp21, @camp22, @camp23, @camp24, @camp25, @camp26, @camp27, @camp28, @camp29, @camp30, @camp31, @camp32, @camp33"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                ' The procedure returns the new client code in the first column of its first row.
                ' No row leaves code_cliente empty, and the message then shows aviso20 alone.
                If recSet.HasRows = True Then
                    recSet.Read()
                    code_cliente = recSet.Item(0)
                Else
                    code_cliente = ""
                End If

                recSet.Close()

                mensajefin = aviso20 & code_cliente


                ' The local copy is written only when a local server path is set and contingency
                ' mode is "S".
                If ruta_local <> "N" And server_conting = "S" Then
                    ' The argument order fixes which column each value lands in through
                    ' guarda_local's @f1 to @f15. The code generated by the server becomes the
                    ' local APTO key.
                    guarda_local("2", "N", codempresa, code_cliente, Trim(TB_2.Text), TB_14.Text, tipo_u, TB_7.Text,
                             TB_8.Text, Trim(TB_16.Text), TB_5.Text, dcto_ccial.ToString, days_payment.ToString,
                             aa_fte_rte.ToString, aa_rte_iva.ToString, aa_rte_ica.ToString, ctipo_tributario)
                End If


                ' The server sync is skipped only when Swb is "001".
                If Swb <> "001" Then
                    Sinc_server001(codempresa, usuario, "2")
                End If

            ElseIf InStr(1, permisos, "02S") = 0 Then
                ' An existing client cannot be modified without "02S" in permisos. Only the
                ' message is shown, and nothing is written.
                mensajefin = av_100
            Else

                If modific = "SI" And InStr(1, permisos, "02S") > 0 Then
                    ' The update returns nothing that is read, so the reader is closed at once.
                    Sql.CommandText = "Exec spProcedimiento76W @camp1, @camp2, @camp3, @camp4, 'M', @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp11_2, @camp12, @camp13, @camp14, @camp15, @camp16, @camp17, @camp18, @camp19, @camp19_2, @camp20, @camp21, @camp22, @camp23, @camp24, @camp25, @camp26, @camp27, @camp28, @camp29, @camp30, @camp31, @camp32, @camp33"
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' For an update the message shows TB_1 as typed, not a code returned by the
                    ' server.
                    mensajefin = aviso19 & TB_1.Text

                    If ruta_local <> "N" And server_conting = "S" Then
                        guarda_local("2", "M", codempresa, TB_1.Text, Trim(TB_2.Text), TB_14.Text, tipo_u, TB_7.Text,
                             TB_8.Text, Trim(TB_16.Text), TB_5.Text, dcto_ccial.ToString, days_payment.ToString,
                             aa_fte_rte.ToString, aa_rte_iva.ToString, aa_rte_ica.ToString, ctipo_tributario)
                    End If

                    If Swb <> "001" Then
                        Sinc_server001(codempresa, usuario, "2")
                    End If

                End If
            End If

            ' Reached only after Yes. The form is cleared afterwards, whereas answering No keeps
            ' the entered data.
            MsgBox(mensajefin, vbInformation, "CysaRio")
            limpiar()

        End If

        datConnection.Close()

        Exit Sub

ManejadorErrores:
        ' Clearing keeps a half-filled parameter list out of the next use of the shared Sql
        ' command.
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        ' datConnection3 may still be open if guarda_local or Sinc_server001 failed part way.
        If datConnection3.State <> ConnectionState.Closed Then
            datConnection3.Close()
        End If
        MsgBox("error " & Err.Description)

    End Sub
    Private Sub Sinc_server001(f_1 As String, f_2 As String, f_3 As String)
        ' A connection left open by an earlier failed call is closed first.
        If datConnection3.State <> ConnectionState.Closed Then datConnection3.Close()
        ' The connection string is rebuilt on every call because datConnection3 is shared with
        ' guarda_local, which points it at a different server.
        datConnection3.ConnectionString = "data source = " & My.Settings.Servidor001 & "; initial catalog =12CON34RES2018; user id = <DB_USER>; password = <DB_PASSWORD>"

        datConnection3.Open()


        Sql3.CommandText = "EXEC [spProcedimiento21_N] @s1, @s3, @s2, 'W'"
        Sql3.Parameters.Clear()
        Sql3.Parameters.Add("@s1", SqlDbType.VarChar).Value = If(f_1, "")
        Sql3.Parameters.Add("@s2", SqlDbType.VarChar).Value = If(f_2, "")
        Sql3.Parameters.Add("@s3", SqlDbType.VarChar).Value = If(f_3, "")

        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()

    End Sub
    Private Sub guarda_local(bd_local As String, tipo_cliente_local As String, f_1 As String, f_2 As String, f_3 As String, f_4 As String, f_5 As String, f_6 As String, f_7 As String, f_8 As String, f_9 As String, f_10 As String, f_11 As String, f_12 As String, f_13 As String, f_14 As String, f_15 As String)
        If datConnection3.State <> ConnectionState.Closed Then datConnection3.Close()
        ' Connects to the local server with catalog master, so the unqualified tables Cliente and
        ' Novd are looked up there.
        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local

        datConnection3.Open()

        ' bd_local "2" targets Cliente and "3" targets Novd, while "N" inserts and "M" updates.
        ' Only these four combinations set Sql3.CommandText.
        If tipo_cliente_local = "N" And bd_local = "2" Then

            Sql3.CommandText = "insert into Cliente (Company, APTO, PASSW, [NAME], [TIPO], [PHONE1], [PHONE2], [ADRESS2], [MAIL], DCTO, DAYS, rte_fte, rte_iva, rte_ica, TIP_TRIB) " &
            "values(@f1, @f2, @f3, @f4, @f5, @f6, @f7, @f8, @f9, @f10, @f11, @f12, @f13, @f14, @f15)"


        ElseIf tipo_cliente_local = "M" And bd_local = "2" Then

            Sql3.CommandText = "UPDATE Cliente SET PASSW = @f3, [NAME] = @f4, [TIPO] = @f5, [PHONE1] = @f6, [PHONE2] = @f7, [ADRESS2] = @f8, [MAIL] = @f9, DCTO = @f10, DAYS = @f11, rte_fte = @f12, rte_iva = @f13, rte_ica = @f14, TIP_TRIB = @f15 WHERE Company = @f1 and APTO = @f2"

        ElseIf tipo_cliente_local = "N" And bd_local = "3" Then

            ' DOCUMENT is the company code joined to @f2; "E1" and "77" give "E177". Novd
            ' statements use only @f1 to @f11.
            Sql3.CommandText = "insert into Novd (Company, DOCUMENT, DESCR, PRICE1, PRICE2, GRUPO1, GRUPO2, GRUPO3, OBSERV, BODEGA, UND_MED, invMax, invMin, tiempoRep, Iva, Promedio_mens, REFERENCIA) " &
                                "values(@f1, @f1 + @f2, @f3, @f4, @f5, @f6, @f7, @f8, @f9, 'n', 'n', 0, 0, 0, @f10, 0, @f11)"

        ElseIf tipo_cliente_local = "M" And bd_local = "3" Then

            Sql3.CommandText = "UPDATE Novd SET DESCR = @f3, PRICE1 = @f4, PRICE2 = @f5, GRUPO1 = @f6, GRUPO2 = @f7, GRUPO3 = @f8, OBSERV = @f9, Iva = @f10, REFERENCIA = @f11 WHERE Company = @f1 and DOCUMENT = @f1 + @f2"
        End If

        ' All fifteen values are always bound as @f1 to @f15, whatever the statement uses. Nothing
        ' becomes "", so a missing argument stores an empty string rather than NULL.
        Dim valores() As String = {f_1, f_2, f_3, f_4, f_5, f_6, f_7, f_8, f_9, f_10, f_11, f_12, f_13, f_14, f_15}
        Sql3.Parameters.Clear()
        For i As Integer = 0 To valores.Length - 1
            Sql3.Parameters.Add("@f" & (i + 1).ToString, SqlDbType.VarChar).Value = If(valores(i), "")
        Next

        Sql3.Connection = datConnection3
        ' ExecuteReader runs a statement that returns no rows, so the reader is closed straight
        ' away and the connection released.
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
    End Sub
    ''' <summary>
    ''' Resets the form after a save. Every direct child control whose name does not start with "r"
    ''' (in either case, under Option Compare Text) is blanked; controls inside containers are not
    ''' reached by this loop.
    ''' </summary>
    Private Sub limpiar()
        For Each ctl In Me.Controls
            If Mid(ctl.Name, 1, 1) <> "r" Then
                ctl.Text = ""
            End If
        Next
        rChB_1.Checked = False
        ' The loop above also blanked these buttons, so their captions are restored from the av_
        ' texts.
        Button6.Text = av_114
        Button7.Text = av_126
        Button8.Text = av_127
        Button11.Text = av_304
        Button12.Text = av_305
        ' numero1 and numero2 feed @camp10 and @camp12 on the next save, so they must return to 0
        ' here.
        numero1 = 0
        numero2 = 0
        numero3 = 0
        tipo_u = "N"
        Lb_3.Text = Date.Today
        rrLbx_3.Visible = False
        rrLbx_3.Items.Clear()
        rLbx_2.Items.Clear()
        CB_47.Items.Clear()

        ' CB_30 is put back on its first item only in the USUARIOS variant of the form, where
        ' CB_42 is shown.
        If CB_42.Visible = True And nameform = "USUARIOS" Then
            CB_30.SelectedIndex = 0
        End If

        ' These shared fields are cleared so that the next save does not reuse values picked for
        ' the previous record; code_city, for instance, is sent as @camp15.
        nomina_par_empl = ""
        code_cuenta_gasto = ""
        tipo_gasto = ""
        observ_gasto = ""
        code_city = ""
    End Sub
End Class
