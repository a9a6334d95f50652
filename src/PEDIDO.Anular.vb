' Voids the document shown on the form, choosing the target table and the voiding method from
' nameform. After checking that a document is selected and getting confirmation, it does one of
' three things: deletes detail rows, asks spProcedimiento46 to void the document, or runs an
' Update that marks the row annulled with the time and the user's reason. Every path reuses the
' form's Sql command, reader and connections, clears parameters after running and calls limpiar on
' success. Option Compare Text makes every string test here case-insensitive, so "factura" matches
' "FACTURA".
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub anular()
        ' Any runtime error from here on, including SQL errors and bad indexes, jumps to MyError.
        On Error GoTo MyError
        ' ASIGNNOV works from the list rather than the text box, so it only needs at least one
        ' list row. The TextBox52 check below is skipped for it.
        If nameform = "ASIGNNOV" And rLbx_2.Items.Count < 1 Then

            MsgBox(aviso17, MsgBoxStyle.Critical, "CysaRio")


            Exit Sub
        End If

        If TextBox52.Text = "" And nameform <> "ASIGNNOV" Then


            MsgBox(aviso17, MsgBoxStyle.Critical, "CysaRio")


            Exit Sub
        End If

        ' When validacionSQL reports True for the document text, focus returns to the box and
        ' nothing is voided. ASIGNNOV also goes through this check.
        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If
        ' Maps each form kind to its table. Kinds that share a table, such as COBRO and
        ' ANTICIPO_CL, can still take different paths further down. An unlisted nameform leaves
        ' tabla with whatever value it held before.
        If nameform = "FACTURA" Then

            tabla = "[cr_table7]"
        ElseIf nameform = "PEDIDO" Then
            tabla = "[cr_table22]"
        ElseIf nameform = "ASIGNNOV" Then
            tabla = "[cr_table5det]"
        ElseIf nameform = "COBRO" Or nameform = "ANTICIPO_CL" Then
            tabla = "[cr_table8]"
        ElseIf nameform = "PAGO" Or nameform = "PAGO2" Or nameform = "ANTICIPO_PV" Then
            tabla = "[cr_table19]"
        ElseIf nameform = "GESTION" Then
            tabla = "[cr_table10]"
        ElseIf nameform = "GASTO" Then
            tabla = "[cr_table14]"
        ElseIf nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then
            tabla = "[cr_table16]"
        ElseIf nameform = "O_COMPRA" Then
            tabla = "[cr_table29]"
        ElseIf nameform = "NC" Then
            tabla = "[cr_table9]"
        ElseIf nameform = "NDE" Then
            tabla = "[cr_table34]"
        ElseIf nameform = "ND" Then
            tabla = "[cr_table17]"
        ElseIf nameform = "TRASLADO" Then
            tabla = "[cr_table20]"
        ElseIf nameform = "AJUSTE" Then
            tabla = "[cr_table18]"
        ElseIf nameform = "CRUCE_CL" Then
            tabla = "[cr_table8det_cr]"
        ElseIf nameform = "CRUCE_PV" Then
            tabla = "[cr_table19det_cr]"
        ElseIf nameform = "PRESTAMO" Then
            tabla = "[cr_table32]"
        ElseIf nameform = "PAGOPRESTAMO" Then
            tabla = "[cr_table33]"
        End If

        ' The user must confirm before any database access; any answer other than Yes leaves the
        ' data untouched.
        Mensaje = aviso44
        ' No has the focus, so a stray Enter does not void anything.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso23
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta <> vbYes Then

            Exit Sub
        End If

        If nameform = "ASIGNNOV" Then
            ' ASIGNNOV deletes rows instead of flagging them and asks for no reason. The key is
            ' the company code joined to the label text, so company "01" and label "000123" delete
            ' DOCUMENT "01000123".
            Call conexionppal()
            Sql.CommandText = "Delete from " & tabla & " WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            ' ExecuteReader runs the delete. The reader returns no rows and is closed straight
            ' away so the connection can be closed.
            recSet = Sql.ExecuteReader
            ' Sql is shared by every branch, so its parameters are cleared after each run and the
            ' next command starts from an empty collection.
            Sql.Parameters.Clear()
            recSet.Close()
            datConnection.Close()
            MsgBox(aviso33 & " " & Lb_12.Text, MsgBoxStyle.Information, "CysaRio")


            Call limpiar()
            Exit Sub
        End If

        ' The text typed here is stored as the cause of the void. An empty reply, which InputBox
        ' also returns on Cancel, stops the void with aviso25 and changes nothing.
        mynum = InputBox(aviso24, "CysaRio", "")
        If mynum = "" Then
            MsgBox(aviso25, MsgBoxStyle.Information, "CysaRio")


        ElseIf mynum = "Falso" Then
            ' A reply of exactly "Falso", in any letter case, is treated like an empty reply. Both
            ' cases fall through to the final Exit Sub without touching the database.
            MsgBox(aviso25, MsgBoxStyle.Information, "CysaRio")

        Else

            ' Local-only mode connects an invoice to the master catalog at ruta_local instead of
            ' the main connection. The local server holds only invoices.
            If ing_solo_local = "S" And nameform = "FACTURA" Then
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()
            Else
                Call conexionppal()
            End If
            If nameform = "FACTURA" Then

                If ing_solo_local = "S" Then

                    ' The local write flags the invoice directly instead of calling the procedure.
                    ' It matches on company, the type from CB_39 and the document number.
                    Sql3.CommandText = "Update cr_table7 set [ANNUL] = 'S', CAUSE_ANNUL = @camp3, NOW_ANNUL = GETDATE(), USER_ANNUL = @camp5, P_VERS_ANU = @camp6 WHERE Company = @camp2 AND TIP_CONS = @camp4 AND DOC_COMP = @camp1"
                    Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    ' Mid keeps at most the first 100 characters of the reason; shorter replies
                    ' pass unchanged.
                    Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                    Sql3.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_39.Text
                    Sql3.Parameters.Add("@camp5", SqlDbType.VarChar).Value = usuario
                    ' The version tag is "W_" plus the last 8 characters of av_40. With a
                    ' 20-character av_40, Mid starts at 13 and takes characters 13 to 20. av_40
                    ' needs at least 8 characters, or the start drops to zero or below and Mid
                    ' raises an error.
                    Sql3.Parameters.Add("@camp6", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)


                    Sql3.Connection = datConnection3

                    recSet3 = Sql3.ExecuteReader
                    Sql3.Parameters.Clear()
                    recSet3.Close()
                    datConnection3.Close()
                    MsgBox(aviso33 & " " & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")

                    Call limpiar()
                    Exit Sub

                End If

                ' On the main server an invoice is voided by spProcedimiento46 with kind "venta",
                ' which also receives the type from CB_39 and the user.
                Sql.CommandText = "exec spProcedimiento46 @camp1,@camp2,@camp3,@camp4,@camp5,@camp6"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "venta"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                ' The procedure answers in its first column: "S" means voided and the form is
                ' cleared. Any other text is shown after aviso46 and the form keeps its data. With
                ' no rows, nothing is shown and the form is not cleared.
                If recSet.HasRows Then
                    recSet.Read()
                    If recSet.Item(0) = "S" Then
                        MsgBox(aviso33 & " " & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
                        Call limpiar()
                    Else
                        MsgBox(aviso46 + " " + recSet.Item(0), MsgBoxStyle.Critical, "CysaRio")
                    End If
                End If

                recSet.Close()
                datConnection.Close()

                Exit Sub

            ElseIf nameform = "CRUCE_CL" Then
                ' Cross documents take their number from subitem 4 of the first row of rLbx_2, not
                ' from TextBox52, and record the user in [USER MODIFIC]. An empty list makes the
                ' index fail and sends control to MyError.
                Sql.CommandText = "Update " & tabla & " Set [NOW ANNUL] = GETDATE(), [CAUSE ANNUL] = @camp2, ANNUL = 'S',[USER MODIFIC] = @camp3 WHERE DOCUMENT = @camp5  AND COMPANY = @camp4"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(4).Text
            ElseIf nameform = "CRUCE_PV" Then
                Sql.CommandText = "Update " & tabla & " Set [NOW ANNUL] = GETDATE(), [CAUSE ANNUL] = @camp2, ANNUL = 'S',[USER MODIFIC] = @camp3 WHERE DOCUMENT = @camp5  AND COMPANY = @camp4"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = rLbx_2.Items(0).SubItems(4).Text
            ElseIf nameform = "PAGO" Then
                ' PAGO and COBRO also stamp the annulling user and the "W_" version tag. Here the
                ' tag is joined into the SQL text, while the reason, user and company stay
                ' parameters. @camp1 is bound later, before the command runs.
                Sql.CommandText = "Update " & tabla & " Set [NOW ANNUL] = GETDATE(), [CAUSE ANNUL] = @camp2, ANNUL = 'S',[USER ANNUL] = @camp3" &
                                    ", P_VERS_ANNUL = 'W_" & Mid(av_40, Len(av_40) - 7, 8) & "'" &
                                " WHERE DOC_COMP = @camp1 AND 
                            COMPANY = @camp4"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "COBRO" Then
                Sql.CommandText = "Update " & tabla & " Set [NOW ANNUL] = GETDATE(), [CAUSE ANNUL] = @camp2, ANNUL = 'S',[USER ANNUL] = @camp3" &
                                    ", P_VERS_ANNUL = 'W_" & Mid(av_40, Len(av_40) - 7, 8) & "'" &
                                " WHERE DOC_COMP = @camp1 AND 
                            COMPANY = @camp4"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "PAGOPRESTAMO" Then
                ' PAGOPRESTAMO records the user but no version tag.
                Sql.CommandText = "Update " & tabla & " Set [NOW ANNUL] = GETDATE(), [CAUSE ANNUL] = @camp2, ANNUL = 'S',[USER ANNUL] = @camp3" &
                                " WHERE DOC_COMP = @camp1 AND 
                            COMPANY = @camp4"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa
            ElseIf nameform = "NUEVO_GASTO" And hpm2 = "E" Then

                Sql.CommandText = "exec spProcedimiento46 @camp1,@camp2,@camp3,@camp4,'',@camp5"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "nomina"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = usuario

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                If recSet.HasRows Then
                    recSet.Read()
                    If recSet.Item(0) = "S" Then
                        MsgBox(aviso33 & " " & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
                        Call limpiar()
                    Else
                        ' Failures from the procedure for expenses, purchases and loans show
                        ' aviso45; only the invoice path uses aviso46.
                        MsgBox(aviso45 + " " + recSet.Item(0), MsgBoxStyle.Critical, "CysaRio")
                    End If
                End If

                recSet.Close()
                datConnection.Close()

                Exit Sub

            ElseIf nameform = "NUEVO_GASTO" Then
                ' A plain NUEVO_GASTO is voided as kind "gasto" and, unlike the "nomina" case,
                ' passes the CB_39 type.
                Sql.CommandText = "exec spProcedimiento46 @camp1,@camp2,@camp3,@camp4,@camp5,@camp6"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "gasto"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                If recSet.HasRows Then
                    recSet.Read()
                    If recSet.Item(0) = "S" Then
                        MsgBox(aviso33 & " " & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
                        Call limpiar()
                    Else
                        MsgBox(aviso45 + " " + recSet.Item(0), MsgBoxStyle.Critical, "CysaRio")
                    End If
                End If

                recSet.Close()
                datConnection.Close()

                Exit Sub
            ElseIf nameform = "COMPRA" Then

                ' Purchases are voided by the procedure with kind "compra", no type and the
                ' current user.
                Sql.CommandText = "exec spProcedimiento46 @camp1,@camp2,@camp3,@camp4,'',@camp5"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "compra"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = usuario

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                If recSet.HasRows Then
                    recSet.Read()
                    If recSet.Item(0) = "S" Then
                        MsgBox(aviso33 & " " & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
                        Call limpiar()
                    Else
                        MsgBox(aviso45 + " " + recSet.Item(0), MsgBoxStyle.Critical, "CysaRio")
                    End If
                End If

                recSet.Close()
                datConnection.Close()

                Exit Sub
            ElseIf nameform = "PRESTAMO" Then

                ' Loans are voided by the procedure with kind "prestamo", using the same result
                ' handling as the other procedure calls.
                Sql.CommandText = "exec spProcedimiento46 @camp1,@camp2,@camp3,@camp4,'',@camp5"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "prestamo"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = usuario

                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                If recSet.HasRows Then
                    recSet.Read()
                    If recSet.Item(0) = "S" Then
                        MsgBox(aviso33 & " " & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")
                        Call limpiar()
                    Else
                        MsgBox(aviso45 + " " + recSet.Item(0), MsgBoxStyle.Critical, "CysaRio")
                    End If
                End If

                recSet.Close()
                datConnection.Close()

                Exit Sub
            Else
                ' Every other form, including PAGO2, ANTICIPO_CL, ANTICIPO_PV, NC, ND and GASTO,
                ' only gets the time, the reason and the annulled flag; no user or version is
                ' stored.
                Sql.CommandText = "Update " & tabla & " Set [NOW ANNUL] = GETDATE(), [CAUSE ANNUL] = @camp2, ANNUL = 'S' WHERE DOC_COMP = @camp1 AND COMPANY = @camp4"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Mid(mynum, 1, 100)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa
            End If

            ' Only the FACTURA branch writes to the local database, and it has exited above, so
            ' every form that gets here runs its command on the main connection.
            If ing_solo_local = "S" And nameform = "FACTURA" Then
                Sql.Parameters.Clear()
                datConnection3.Close()
            Else
                ' @camp1 is added only now, after the branch has set its command text. The Update
                ' statements that match on DOC_COMP find the document number here.
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Connection = datConnection

                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
            End If
            ' The Update paths report success once the command runs without error, whether or not
            ' any row matched.
            MsgBox(aviso33 & " " & TextBox52.Text, MsgBoxStyle.Information, "CysaRio")

            Call limpiar()
            Exit Sub
        End If

        ' Reached after an empty or "Falso" reply, so normal exits never fall into the handler
        ' below.
        Exit Sub

' The handler clears parameters and closes the reader and the main and local connections if they
' are still open, then shows the error text.
MyError:
        Sql.Parameters.Clear()
        ' Sql3 is cleared as well because the local invoice path may fail after adding its
        ' parameters.
        Sql3.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
