' Saves a product from the form to cr_table5. Text fields are checked first, then the record key
' is looked up to decide between insert and update, and the user must confirm before anything is
' written. The Sql command, recSet reader and datConnection are shared fields, so parameters are
' cleared and the reader closed after each execution before the command is reused. After a new
' product is created, the user may open the CODIGOS form for the returned code. Option Compare
' Text makes every = and <> string test here ignore case, so "si" passes as "SI".
Option Compare Text
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Private Sub savNoved()
        ' Any runtime error jumps to AtrapaError, which cleans up the shared command, reader and
        ' connection.
        On Error GoTo AtrapaError
        If TB_14.Text = "" Then
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
        Else
            ' A True result from validacionSQL stops the save and focuses the offending control.
            ' The order of these checks decides which field is reported first.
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
            ' The SI/NO check applies only while CB_32 is visible. When it is hidden, any text
            ' passes, and only "NO" later gives Activador "0".
            If CB_32.Text <> "SI" And CB_32.Text <> "NO" And CB_32.Visible = True Then
                MsgBox(aviso9 + " " + rLb_32.Text + " " + aviso10, MsgBoxStyle.Critical)
                CB_32.Focus()
            Else

                ' Maps the selected tax type to a code: av_295 gives "04", av_327 gives "00", and
                ' anything else, including blank, gives "01".
                If CB_46.Text = av_295 Then
                    tipo_impuesto = "04"
                ElseIf CB_46.Text = av_327 Then
                    tipo_impuesto = "00"
                Else
                    tipo_impuesto = "01"
                End If

                conexionppal()
                ' The lookup key is codempresa followed by TB_1, the same value later bound as
                ' @camp30. For example, "01" and "123" give "01123".
                Sql.CommandText = "Select DOCUMENT from cr_table5 Where DOCUMENT = @camp1"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' Parameters are cleared right after execution so the later Add calls don't
                ' collide with an existing @camp1.
                Sql.Parameters.Clear()
                ' modific selects the branch below: "SI" updates the existing row and "NO" inserts
                ' a new one. The warning only informs; the confirmation still follows.
                If recSet.HasRows Then
                    modific = "SI"
                    MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
                Else
                    modific = "NO"
                End If
                ' The reader must be closed before the command runs again on the same connection.
                recSet.Close()
                Mensaje = aviso14
                ' Yes/No with a question icon and No as the default, so pressing Enter does not
                ' save.
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = aviso13
                Respuesta = MsgBox(Mensaje, Estilo, Título)

                If CB_32.Text = "NO" Then
                    Activador = "0"
                Else
                    Activador = "1"
                End If

                ' Declining writes nothing, but the connection is still closed below.
                If Respuesta = vbYes Then
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_14.Text) 'Descr
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text) 'IVA PORCENT
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = numero1.ToString 'PRECIO01 
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = numero2.ToString 'VALOR 2 
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Trim(CB_30.Text) 'DISPONIBLE EN
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Trim(CB_31.Text) 'UNIDAD 
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = Trim(TB_7.Text) 'PAIS ORIGEN
                    Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = Activador 'ACTIVO
                    Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = numero4_IVA.ToString 'IVA
                    Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Trim(TB_8.Text) 'CODIGO DE BARRA
                    ' Takes the last 8 characters of av_40: for a 10-character value, Mid starts
                    ' at 3 and returns characters 3 to 10. A value shorter than 8 gives a start
                    ' below 1, which raises an error and ends in AtrapaError.
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "W_" + Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = numero3.ToString 'VALOR 3
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = usuario 'USUARIOS CREATE
                    Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = tipo_impuesto 'TIPO IMPUESTO
                    Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = TB_48.Text 'BRANDNAME
                    Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = TB_49.Text 'MODELNAME
                    Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = numero4.ToString 'valor 4
                    Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = numero5.ToString 'DESCUENTO

                    ' Both branches bind these two parameters. The insert batch uses only @camp31,
                    ' while the update uses @camp30 as its WHERE key.
                    Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = codempresa & TB_1.Text ' guardado en doc
                    Sql.Parameters.Add("@camp31", SqlDbType.VarChar).Value = codempresa 'EMPRESA

                    If modific = "NO" Then
                        ' Both procedures run as one batch. code_produc comes from the second
                        ' column (index 1) of the first row the reader exposes.
                        Sql.CommandText = "exec [spProcedimiento21_N] " _
                            & "@camp31,'3',@camp17 , 'W' " _
                            & "exec [spProcedimiento16_N2] " _
                            & "@camp31, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp11, @camp12, @camp14, @camp15, @camp16, @camp17, @camp18, @camp19, @camp20, @camp21, @camp22"
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        If recSet.HasRows Then
                            recSet.Read()
                            code_produc = recSet.Item(1)
                        Else
                            ' An empty code leaves the CODIGOS prompt below switched off.
                            code_produc = ""
                        End If
                        recSet.Close()
                        mensajefin = aviso20 + code_produc
                        ' A local copy is written only when ruta_local is not "N" and
                        ' server_conting is "S". "N" marks a new record here, and "M" marks a
                        ' modification in the update branch.
                        If ruta_local <> "N" And server_conting = "S" Then
                            guarda_local("3", "N", codempresa, code_produc, Trim(TB_14.Text), numero1.ToString, numero2.ToString, Trim(CB_30.Text), Trim(CB_31.Text), Trim(TB_7.Text), Trim(TB_10.Text), numero4_IVA.ToString, Trim(TB_8.Text), "", "", "", "")
                        End If
                        ' Synchronisation is skipped when Swb is "001".
                        If Swb <> "001" Then
                            Sinc_server001(codempresa, usuario, "3")
                        End If
                    ElseIf modific = "SI" Then
                        ' The update matches the row by the full company-prefixed key and stamps
                        ' the modification time with the server's getdate().
                        Sql.CommandText = "exec [spProcedimiento21_N] " _
                            & "@camp31,'3'," _
                            & "@camp17, 'W' " _
                            & "Update cr_table5 Set  DESCR = @camp3, VALOR1 = @camp5, VALOR2 = @camp6, VALOR3 = @camp16, OBSERV = @camp4, GRUPO1 = @camp7, GRUPO2 = @camp8, GRUPO3 = @camp9, ACTIVO = @camp11, REFERENCIA = @camp14, IVA = @camp12, [NOW MODIFI] = getdate(), P_VERS_MODIF = @camp15, [USER MODIFIC] = @camp17, BRANDNAME = @camp19, MODELNAME = @camp20, TIP_IMPUESTO = @camp18, VALOR4 = @camp21, DESCUENTO = @camp22  WHERE DOCUMENT = @camp30"
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                        ' The update message reuses TB_1, because no new code is produced.
                        mensajefin = aviso19 + TB_1.Text
                        If ruta_local <> "N" And server_conting = "S" Then
                            guarda_local("3", "M", codempresa, TB_1.Text, Trim(TB_14.Text), numero1.ToString, numero2.ToString, Trim(CB_30.Text), Trim(CB_31.Text), Trim(TB_7.Text), Trim(TB_10.Text), numero4_IVA.ToString, Trim(TB_8.Text), "", "", "", "")
                        End If
                        If Swb <> "001" Then
                            Sinc_server001(codempresa, usuario, "3")
                        End If
                    End If

                    MsgBox(mensajefin, MsgBoxStyle.Information, "CysaRio")

                    limpiar()
                End If
                ' Closed whether or not the user confirmed. Validation failures return before the
                ' connection is ever opened.
                datConnection.Close()
            End If
        End If
        ' code_produc is filled only by the insert branch and cleared at the end of each normal
        ' run, so on those runs this prompt appears only after an insert that returned a code.
        If code_produc <> "" And modific = "NO" Then
            Mensaje = "CARGAR " + " CODIGOS"
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Título = "CARGAR" + " CODIGOS"
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then

                ' Closing the default instance before setting nameform and codeProd makes Show
                ' open a fresh form for this product.
                CODIGOS.Close()
                CODIGOS.nameform = "PRODUCTO"
                CODIGOS.codeProd = code_produc
                CODIGOS.Show()
            End If
        End If
        code_produc = ""
        Exit Sub
AtrapaError:
        ' Parameters are cleared first so the next call starts with an empty collection even after
        ' a mid-build failure.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
