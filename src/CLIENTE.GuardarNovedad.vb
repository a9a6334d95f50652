' Saves the record edited on the CLIENTE form into cr_table5. It checks the input fields, then
' looks up whether the key made from codempresa and TB_1 already exists, and asks the user to
' confirm. It then runs either a stored-procedure batch that creates the row or an UPDATE that
' changes it, using one set of parameters on the shared Sql command and datConnection. After
' saving it may write a local copy, calls Sinc_server001 and clears the form. For a new row it
' offers to open CODIGOS with the returned code. Option Compare Text makes string comparisons
' case-insensitive, so "si" passes the SI/NO check below.
Option Compare Text

Imports System.Data.SqlClient

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Private Sub savNoved()
        ' Any runtime error jumps to A1, which releases the command parameters, the reader and the
        ' connection.
        On Error GoTo A1

        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
        Else

            ' A True result from validacionSQL for any of these six fields stops the save and puts
            ' focus back on that field. No later field is checked.
            If validacionSQL(TB_14.Text, av_154) = True Then
                TB_14.Focus()
                Exit Sub
            End If

            If validacionSQL(TB_10.Text, av_154) = True Then
                TB_10.Focus()
                Exit Sub
            End If

            If validacionSQL(CB_30.Text, av_154) = True Then
                CB_30.Focus()
                Exit Sub
            End If

            If validacionSQL(TB_7.Text, av_154) = True Then
                TB_7.Focus()
                Exit Sub
            End If

            If validacionSQL(CB_31.Text, av_154) = True Then
                CB_31.Focus()
                Exit Sub
            End If

            If validacionSQL(TB_1.Text, av_154) = True Then
                TB_1.Focus()
                Exit Sub
            End If

            ' Any text other than SI or NO is rejected only while CB_32 is visible. A hidden CB_32
            ' passes with any text.
            If CB_32.Text <> "SI" And CB_32.Text <> "NO" And CB_32.Visible = True Then
                MsgBox(aviso9 & " " & rLb_32.Text & " " & aviso10, MsgBoxStyle.Critical)
                CB_32.Focus()
            Else

                ' Text matching av_295 gives "04", text matching av_327 gives "00", and anything
                ' else, including empty text, gives "01".
                If CB_46.Text = av_295 Then
                    tipo_impuesto = "04"
                ElseIf CB_46.Text = av_327 Then
                    tipo_impuesto = "00"
                Else
                    tipo_impuesto = "01"
                End If

                conexionppal()

                Sql.CommandText = "Select DOCUMENT from cr_table5 Where DOCUMENT = @camp1"
                ' The stored key is codempresa followed by TB_1, so codempresa "01" with TB_1
                ' "123" looks up "01123".
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' Clearing here means the shared command holds only the parameters added for the
                ' next statement.
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    ' modific chooses the branch below: "SI" means the update path, "NO" means the
                    ' insert batch.
                    modific = "SI"
                    MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
                Else
                    modific = "NO"
                End If
                recSet.Close()

                ' vbDefaultButton2 makes No the default answer, so pressing Enter does not save.
                Mensaje = aviso14 : Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Título = aviso13
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                ' Only the exact text NO (in any case) gives "0". Every other value, including an
                ' empty hidden box, gives "1".
                If CB_32.Text = "NO" Then
                    Activador = "0"
                Else
                    Activador = "1"
                End If

                If Respuesta = vbYes Then
                    ' Every parameter is added before the branch is chosen. The insert batch does
                    ' not use @camp30, and the update uses neither @camp30's twin @camp31 in its
                    ' SET list nor @camp31 outside the first call.
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_14.Text)
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = numero1.ToString
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = numero2.ToString
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Trim(CB_30.Text)
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Trim(CB_31.Text)
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = Trim(TB_7.Text)
                    Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = Activador
                    Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = numero4_IVA.ToString
                    Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Trim(TB_8.Text)
                    ' Takes the last 8 characters of av_40. For a 20-character value, Mid starts
                    ' at 13 and reads 13 through 20. A value shorter than 8 characters makes Mid
                    ' raise an error, which lands in A1.
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = numero3.ToString
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = tipo_impuesto
                    Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = TB_48.Text
                    Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = TB_49.Text
                    Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = numero4.ToString
                    Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = numero5.ToString
                    Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = codempresa & TB_1.Text
                    Sql.Parameters.Add("@camp31", SqlDbType.VarChar).Value = codempresa

                    If modific = "NO" Then
                        Sql.CommandText = "exec [spProcedimiento21_N] @camp31,'3',@camp17 , 'W' exec [spProcedimiento16_N2] @camp31, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp11, @camp12, @camp14, @camp15, @camp16, @camp17, @camp18, @camp19, @camp20, @camp21, @camp22"
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        If recSet.HasRows Then
                            recSet.Read()
                            ' code_produc takes column index 1 of the first row the reader
                            ' returns. It stays empty when no rows come back, and the CODIGOS
                            ' offer below depends on it.
                            code_produc = recSet(1)
                        Else
                            code_produc = ""
                        End If
                        recSet.Close()

                        mensajefin = aviso20 & code_produc

                        ' The local copy is written only when ruta_local is not "N" and
                        ' server_conting is "S". The flag "N" here and "M" in the update branch
                        ' tell guarda_local whether the row is new or modified.
                        If ruta_local <> "N" And server_conting = "S" Then
                            Call guarda_local("3", "N", codempresa, code_produc, Trim(TB_14.Text), numero1.ToString, numero2.ToString, Trim(CB_30.Text), Trim(CB_31.Text), Trim(TB_7.Text), Trim(TB_10.Text), numero4_IVA.ToString, Trim(TB_8.Text), "", "", "", "")
                        End If
                        ' Sinc_server001 runs after every save unless Swb is "001".
                        If Swb <> "001" Then
                            Sinc_server001(codempresa, usuario, "3")
                        End If
                    ElseIf modific = "SI" Then
                        ' The update stamps the server time and the user, and matches the row by
                        ' the full key in @camp30.
                        Sql.CommandText = "exec [spProcedimiento21_N] @camp31,'3',@camp17, 'W' " &
                            "Update cr_table5 Set  DESCR = @camp3, VALOR1 = @camp5, VALOR2 = @camp6, " &
                            "VALOR3 = @camp16, OBSERV = @camp4, GRUPO1 = @camp7, GRUPO2 = @camp8, " &
                            "GRUPO3 = @camp9, ACTIVO = @camp11, REFERENCIA = @camp14, IVA = @camp12, " &
                            "[NOW MODIFI] = getdate(), P_VERS_MODIF = @camp15, [USER MODIFIC] = @camp17, " &
                            "BRANDNAME = @camp19, MODELNAME = @camp20, TIP_IMPUESTO = @camp18, VALOR4 = @camp21, DESCUENTO = @camp22 " &
                            " WHERE DOCUMENT = @camp30"
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                        mensajefin = aviso19 & TB_1.Text

                        If ruta_local <> "N" And server_conting = "S" Then
                            Call guarda_local("3", "M", codempresa, TB_1.Text, Trim(TB_14.Text), numero1.ToString, numero2.ToString, Trim(CB_30.Text), Trim(CB_31.Text), Trim(TB_7.Text), Trim(TB_10.Text), numero4_IVA.ToString, Trim(TB_8.Text), "", "", "", "")
                        End If
                        If Swb <> "001" Then
                            Sinc_server001(codempresa, usuario, "3")
                        End If
                    End If
                    MsgBox(mensajefin, MsgBoxStyle.Information, "CysaRio")
                    ' limpiar runs only after a confirmed save. Declining keeps the entered data
                    ' on screen.
                    limpiar()
                End If
                ' The connection is closed whether or not the user confirmed the save.
                datConnection.Close()
            End If
        End If

        ' The offer appears only after a new row produced a code. Modified rows never reach it.
        If code_produc <> "" And modific = "NO" Then
            Mensaje = "CARGAR  CODIGOS" : Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Título = "CARGAR CODIGOS"
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                ' The form is closed first, so its nameform and codeProd are set fresh before it
                ' is shown again.
                CODIGOS.Close()
                CODIGOS.nameform = "PRODUCTO"
                CODIGOS.codeProd = code_produc
                CODIGOS.Show()
            End If
        End If

        ' Resetting code_produc keeps a code from this call from triggering the CODIGOS offer on a
        ' later call.
        code_produc = ""

        Exit Sub
A1:
        Sql.Parameters.Clear()
        ' Closes the reader only if it is still open, so an error raised after the reader was
        ' closed does not cause a second close.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)

    End Sub

End Class
