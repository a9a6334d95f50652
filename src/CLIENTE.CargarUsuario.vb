' Fills the form's controls from SQL Server rows looked up by the document typed in TB_1.
' call_user reads one row of cr_table2 and then, through the shared code_city field, the city name
' from cr_table28. call_noved reads one row of cr_table5. Both methods share the Sql command, the
' recSet reader and datConnection. They clear parameters after each execute so the command can be
' reused, and they close the reader and connection on both the normal path and the Err_doc path.
' Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Public Sub call_user()
        On Error GoTo Err_doc
        ' A True result from validacionSQL with av_154 stops the lookup and sends focus back to
        ' TB_1.
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
        Else

            conexionppal()
            ' Values are read by ordinal 0 to 30, so adding or reordering a selected column shifts
            ' every index used below. PAIS is selected twice, at 24 and 26.
            Sql.CommandText = "Select [MAIL], [PASSW], [NAME], [APTO], [PHONE1], [PHONE2], [TIPO], CUOTA, [ADRESS], [PARK], ENV_MAIL, IMPRM, FECHA_NAC, ADRESS2, CODE_CITY, [DCTO_CCIAL], [DAYS_PAYMENT], [ACTIVO], IsNull([TIP_TRIB],''), IsNull(MUNICIPIO,''), IsNull([STRING1],''), IsNull([STRING2],''), IsNull([STRING3],''), IsNull([STRING4],''), IsNull([PAIS],''), IsNull([BARRIO],''), IsNull([PAIS],''), IsNull([MAT_MERCANT],''), IsNull([RUTA],'0'), IsNull([SINC_I],'0'), IsNull([SINC_W],'0')from cr_table2 WHERE DOCUMENT = @camp1"
            ' The key joins company code, underscore and typed document, so codempresa "01" with
            ' TB_1 "123" looks up "01_123".
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa + "_" + TB_1.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Clearing right after ExecuteReader lets the city query below add @camp1 again
            ' without a duplicate-parameter error. The open reader is unaffected.
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                recSet.Read()

                ' Types A and V are refused with av_98 and the form is cleared through limpiar.
                tipo_u = recSet(6)
                If tipo_u = "A" Or tipo_u = "V" Or tipo_u = "a" Or tipo_u = "v" Then
                    MsgBox(av_98)
                    limpiar()
                Else
                    TB_5.Text = recSet(0)
                    TB_2.Text = recSet(1)
                    TB_14.Text = recSet(2)
                    ' TB_1 is overwritten with the APTO column of the row found.
                    TB_1.Text = recSet(3)
                    TB_7.Text = recSet(4)
                    TB_8.Text = recSet(5)
                    ' tipo_u ends up as type plus MAIL, so type "C" with mail "abc" gives "Cabc".
                    tipo_u = recSet(6) + recSet(0)
                    CB_32.Text = recSet(6)
                    numero1 = recSet(7)
                    ' Zero decimals, so a CUOTA of 1500.6 is shown rounded to 1,501.
                    TB_4.Text = FormatNumber(numero1, 0)
                    If IsDBNull(recSet(8)) Then
                        TB_10.Text = ""
                    Else
                        TB_10.Text = recSet(8)
                    End If
                    numero2 = recSet(9)
                    TB_9.Text = FormatNumber(numero2, 0)
                    ' An ENV_MAIL other than "N" is taken as a 1-based position in CB_30, so "2"
                    ' selects index 1. Nothing changes unless CB_42 is visible.
                    If (recSet(10) <> "N") And CB_42.Visible = True Then
                        CB_30.SelectedIndex = recSet(10) - 1
                    ElseIf CB_42.Visible = True Then
                        CB_30.SelectedIndex = 0
                    End If

                    If IsDBNull(recSet(11)) Then
                        CB_31.Text = ""
                    Else
                        CB_31.Text = recSet(11)
                    End If

                    If IsDBNull(recSet(12)) Then
                        ' A missing birth date is shown as 1910-01-01 rather than left blank.
                        date_birthday = CDate("1910-01-01")
                        TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                    Else
                        date_birthday = recSet(12)
                        TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                    End If

                    If IsDBNull(recSet(13)) Then
                        TB_16.Text = ""
                    Else
                        TB_16.Text = recSet(13)
                    End If
                    If IsDBNull(recSet(14)) Then
                        code_city = ""
                    Else
                        code_city = recSet(14)
                    End If
                    If IsDBNull(recSet(15)) Then
                        dcto_ccial = 0
                        TB_18.Text = FormatNumber(dcto_ccial, 2)
                    Else
                        dcto_ccial = recSet(15)
                        TB_18.Text = FormatNumber(dcto_ccial, 2)
                    End If

                    ' DAYS_PAYMENT falls back to 0 when NULL, so TB_19 always gets a number.
                    If IsDBNull(recSet(16)) Then
                        days_payment = 0
                        TB_19.Text = days_payment
                    Else
                        days_payment = recSet(16)
                        TB_19.Text = days_payment
                    End If

                    ' Only an ACTIVO of "0" shows NO. Any other value, and NULL, shows SI.
                    If Not IsDBNull(recSet(17)) Then
                        If recSet(17) = "0" Then
                            CB_33.Text = "NO"
                        Else
                            CB_33.Text = "SI"
                        End If
                    Else
                        CB_33.Text = "SI"
                    End If

                    ' NULL TIP_TRIB arrives as '' from IsNull and, like any unlisted code such as
                    ' "4", leaves CB_42 empty.
                    If recSet(18) = "2" Then 'TIP_TRIB
                        CB_42.Text = "PERSONA NATURAL(CÉDULA)"
                    ElseIf recSet(18) = "1" Then
                        CB_42.Text = "PERSONA TRIBUTARIA(NIT)"
                    ElseIf recSet(18) = "3" Then
                        CB_42.Text = "CÉDULA"
                    ElseIf recSet(18) = "5" Then
                        CB_42.Text = "PASAPORTE"
                    ElseIf recSet(18) = "6" Then
                        CB_42.Text = "ID EXTRANJERA"
                    ElseIf recSet(18) = "7" Then
                        CB_42.Text = "CÉDULA EXTRANJERÍA"
                    ElseIf recSet(18) = "8" Then
                        CB_42.Text = "NIT OTRO PAÍS"
                    Else
                        CB_42.Text = ""
                    End If

                    'string1, string2, string3, string4, pais, 
                    TB_34.Text = recSet(19)

                    TB_38.Text = recSet(20)
                    TB_39.Text = recSet(21)
                    TB_40.Text = recSet(22)
                    TB_41.Text = recSet(23)
                    CB_47.Text = recSet(24)

                    TB_36.Text = recSet(25)

                    TB_37.Text = recSet(26)

                    TB_35.Text = recSet(27)


                    ' NULL comes back as '0'. Non-numeric text fails IsNumeric and also becomes 0,
                    ' so the three withholding fields never stay unset.
                    If IsNumeric(recSet(28)) Then 'ReteFuente C
                        rte_fte_c = recSet(28)
                    Else
                        rte_fte_c = 0
                    End If
                    If IsNumeric(recSet(29)) Then 'ReteIVA C
                        rte_iva_c = recSet(29)
                    Else
                        rte_iva_c = 0
                    End If
                    If IsNumeric(recSet(30)) Then 'ReteICA C
                        rte_ica_c = recSet(30)
                    Else
                        rte_ica_c = 0
                    End If

                    TB_43.Text = FormatNumber(rte_fte_c, 2)
                    TB_44.Text = FormatNumber(rte_iva_c, 2)
                    TB_45.Text = FormatNumber(rte_ica_c, 2)

                End If
            Else
                ' With no row, code_city is emptied so the city lookup below is skipped and TB_17
                ' is cleared.
                MsgBox(av_97)
                TB_1.Text = ""
                code_city = ""
            End If
            recSet.Close()

            ' The city query reuses the same command and connection; the first reader must already
            ' be closed for it to run.
            If code_city <> "" Then

                Sql.CommandText = "Select CITY from cr_table28 WHERE DOCUMENT = @camp1"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = code_city
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                ' When the city code has no match in cr_table28, TB_17 keeps whatever text it
                ' already had.
                If recSet.HasRows = True Then
                    recSet.Read()
                    TB_17.Text = recSet(0)
                End If
            Else
                TB_17.Text = ""
            End If
            datConnection.Close()

            Exit Sub
Err_doc:
            ' The handler clears parameters so the next call starts with an empty collection. It
            ' closes the reader before the connection and then reports Err.Description.
            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            MsgBox("error " + Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Reads cr_table5 with Select *, so the table's column order decides which value lands in
    ''' which control. Ordinals 0, 2, 10 and 14 to 19 are not used.
    ''' </summary>
    Private Sub call_noved()
        On Error GoTo Err_doc
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
        Else

            conexionppal()
            Sql.CommandText = "Select * from cr_table5 WHERE DOCUMENT = @camp1"
            ' Unlike call_user there is no underscore: "01" and "123" give "01123".
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa + TB_1.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                recSet.Read()
                TB_14.Text = recSet(1)
                TB_10.Text = recSet(3)
                If Not IsDBNull(recSet(4)) Then
                    numero1 = recSet(4)
                    ' Amounts here use two decimals, where call_user uses zero for the same TB_4
                    ' and TB_9.
                    TB_4.Text = FormatNumber(numero1, 2)
                End If
                If Not IsDBNull(recSet(5)) Then
                    numero2 = recSet(5)
                    TB_9.Text = FormatNumber(numero2, 2)
                End If
                ' A NULL in any of these optional columns leaves that control's previous text in
                ' place.
                If Not IsDBNull(recSet(6)) Then
                    CB_30.Text = recSet(6)
                End If
                If Not IsDBNull(recSet(7)) Then
                    CB_31.Text = recSet(7)
                End If
                If Not IsDBNull(recSet(8)) Then
                    TB_7.Text = recSet(8)
                End If
                If Not IsDBNull(recSet(9)) Then
                    numero3 = recSet(9)
                    TB_15.Text = FormatNumber(numero3, 2)
                End If

                If Not IsDBNull(recSet(11)) Then
                    ' Column 11 of "0" shows NO. Any other value or NULL shows SI.
                    If recSet(11) = "0" Then
                        CB_32.Text = "NO"
                    Else
                        CB_32.Text = "SI"
                    End If
                Else
                    CB_32.Text = "SI"
                End If
                ' IsDBNull returns a Boolean, and True converts to -1, so this branch runs exactly
                ' when column 12 is NULL.
                If IsDBNull(recSet(12)) = -1 Then
                    TB_8.Text = ""
                Else
                    TB_8.Text = recSet(12)
                End If


                If Not IsDBNull(recSet(13)) Then
                    numero4_IVA = recSet(13)
                    TB_25.Text = FormatNumber(numero4_IVA, 2)
                End If

                If Not IsDBNull(recSet(20)) Then
                    tipo_impuesto = recSet(20)

                    ' "04" selects av_295 and "00" selects av_327; any other code selects av_294.
                    ' A NULL code leaves CB_46 unchanged.
                    If tipo_impuesto = "04" Then
                        CB_46.Text = av_295 ' pinta el combo a No Aplica
                    ElseIf tipo_impuesto = "00" Then
                        CB_46.Text = av_327 'pinta el combo a Excluido
                    Else
                        CB_46.Text = av_294 ''Responsable IVA
                    End If
                End If
                If Not IsDBNull(recSet(21)) Then
                    TB_48.Text = recSet(21) 'Codigo Impuesto
                End If
                If Not IsDBNull(recSet(22)) Then
                    TB_49.Text = recSet(22) 'porcentaje impuesto
                End If

                ' Columns 23 and 24 default to 0, so TB_50 and TB_51 always show a formatted
                ' amount, such as 0.00.
                If Not IsDBNull(recSet(23)) Then
                    numero4 = recSet(23)
                Else
                    numero4 = 0
                End If
                TB_50.Text = FormatNumber(numero4, 2)

                If Not IsDBNull(recSet(24)) Then
                    numero5 = recSet(24)
                Else
                    numero5 = 0
                End If
                TB_51.Text = FormatNumber(numero5, 2)

            Else
                ' With no row, only TB_1 is cleared; every other control keeps the values from the
                ' previous lookup.
                MsgBox(av_97)
                TB_1.Text = ""
            End If

            ' The reader is closed before the connection it depends on.
            recSet.Close()
            datConnection.Close()

            Exit Sub
Err_doc:
            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            MsgBox("error " + Err.Description)
        End If

    End Sub

End Class
