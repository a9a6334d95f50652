' Loads one customer's data into the CLIENTE form's controls. call_user reads the cr_table2 row
' keyed by company code plus the document typed in TB_1, then looks up its city code in
' cr_table28. call_noved fills overlapping controls from the cr_table5 row for the same document.
' Both methods share the command Sql, the reader recSet and the connection datConnection, so each
' adds @camp1, executes, clears the parameters before any further query, and closes the reader
' before the connection. Option Compare Text makes every string comparison here case-insensitive,
' so "n" equals "N".
Option Compare Text
Imports System.Data.SqlClient
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    '-------------------------
    '-------------------------
    '-------------------------

    Public Sub call_user()
        ' Any runtime error jumps to error_t, which releases the reader and connection. One
        ' example is a DBNull in a column that is read without an IsDBNull check.
        On Error GoTo error_t
        ' A True result from validacionSQL rejects the typed text before any query runs and
        ' returns focus to TB_1 so the user can retype it.
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        conexionppal()
        Sql.CommandText = "Select [MAIL], [PASSW], [NAME], [APTO], [PHONE1], [PHONE2], [TIPO], CUOTA, [ADRESS], [PARK], ENV_MAIL, IMPRM, " _
         & "FECHA_NAC, ADRESS2, CODE_CITY, [DCTO_CCIAL], [DAYS_PAYMENT], [ACTIVO], IsNull([TIP_TRIB],''), IsNull(MUNICIPIO,''), " _
         & "IsNull([STRING1],''), IsNull([STRING2],''), IsNull([STRING3],''), IsNull([STRING4],''), IsNull([PAIS],''), IsNull([BARRIO],''), " _
         & "IsNull([PAIS],''), IsNull([MAT_MERCANT],''), IsNull([RUTA],'0'), IsNull([SINC_I],'0'), IsNull([SINC_W],'0')" _
         & "from cr_table2 WHERE DOCUMENT = @camp1"
        ' Keys in cr_table2 are the company code, an underscore and the document, e.g. company 01
        ' and document 900 give 01_900.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Cleared right after executing so the shared command can take a fresh @camp1 for the city
        ' lookup or the next call.
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()
            tipo_u = recSet(6)
            ' Types A and V are not loaded here; the user gets av_98 and limpiar resets the form.
            If tipo_u = "A" Or tipo_u = "V" Or tipo_u = "a" Or tipo_u = "v" Then
                MsgBox(av_98)
                limpiar()
            Else
                ' Columns 0 to 7, 9 and 10 are assigned without a null check, so a DBNull there
                ' raises a cast error and lands in error_t with the form partly filled.
                TB_5.Text = recSet(0)
                TB_2.Text = recSet(1)
                TB_14.Text = recSet(2)
                ' TB_1, which held the search document, is replaced with the APTO column.
                TB_1.Text = recSet(3)
                TB_7.Text = recSet(4)
                TB_8.Text = recSet(5)
                '-------------------------------
                tipo_u = recSet(6) + recSet(0)
                ' tipo_u was just overwritten with TIPO joined to MAIL, while CB_32 shows TIPO
                ' alone.
                CB_32.Text = recSet(6)
                '-------------------------------
                numero1 = recSet(7)
                ' CUOTA is shown with no decimals, e.g. 1234.6 becomes 1,235 under en-US settings.
                TB_4.Text = FormatNumber(numero1, 0)
                If IsDBNull(recSet(8)) = True Then
                    TB_10.Text = ""
                Else
                    TB_10.Text = recSet(8)
                End If
                numero2 = recSet(9)
                TB_9.Text = FormatNumber(numero2, 0)
                ' ENV_MAIL holds a 1-based option, so "3" selects index 2, and "N" selects index
                ' 0. Both branches need CB_42 to be visible; otherwise CB_30 keeps its previous
                ' selection.
                If recSet(10) <> "N" And CB_42.Visible = True Then
                    CB_30.SelectedIndex = recSet(10) - 1
                ElseIf CB_42.Visible = True Then
                    CB_30.SelectedIndex = 0
                End If
                If IsDBNull(recSet(11)) = True Then
                    CB_31.Text = ""
                Else
                    CB_31.Text = recSet(11)
                End If
                ' A missing birth date shows as 1910-01-01 rather than an empty box.
                If IsDBNull(recSet(12)) = True Then
                    date_birthday = "1910-01-01"
                    TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                Else
                    date_birthday = recSet(12)
                    TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                End If
                If IsDBNull(recSet(13)) = True Then
                    TB_16.Text = ""
                Else
                    TB_16.Text = recSet(13)
                End If
                If IsDBNull(recSet(14)) = True Then
                    code_city = ""
                Else
                    code_city = recSet(14)
                End If
                If IsDBNull(recSet(15)) = True Then
                    dcto_ccial = 0
                    TB_18.Text = FormatNumber(dcto_ccial, 2)
                Else
                    dcto_ccial = recSet(15)
                    TB_18.Text = FormatNumber(dcto_ccial, 2)
                End If
                If IsDBNull(recSet(16)) = True Then
                    days_payment = 0
                    TB_19.Text = days_payment
                Else
                    days_payment = recSet(16)
                    TB_19.Text = days_payment
                End If
                ' An ACTIVO value of "0" shows NO; any other value, or NULL, shows SI.
                If IsDBNull(recSet(17)) = False Then
                    If recSet(17) = "0" Then
                        CB_33.Text = "NO"
                    Else
                        CB_33.Text = "SI"
                    End If
                Else
                    CB_33.Text = "SI"
                End If
                ' TIP_TRIB codes map to fixed labels. Any code not listed, including the empty
                ' string the query substitutes for NULL, blanks CB_42.
                If recSet(18) = "2" Then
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
                '--------------------------------------------
                TB_34.Text = recSet(19)
                '--------------------------------------------
                TB_38.Text = recSet(20)
                TB_39.Text = recSet(21)
                TB_40.Text = recSet(22)
                TB_41.Text = recSet(23)
                ' PAIS is selected twice, at positions 24 and 26, so CB_47 and TB_37 receive the
                ' same value.
                CB_47.Text = recSet(24)
                TB_36.Text = recSet(25) 'BARRIO
                TB_37.Text = recSet(26) 'PAIS
                TB_35.Text = recSet(27) 'MATRICULA_MERCANTIL
                '---------------RETENCION----------------------
                If IsNumeric(recSet(28)) = True Then
                    rte_fte_c = recSet(28)
                Else
                    rte_fte_c = 0
                End If
                If IsNumeric(recSet(29)) = True Then
                    rte_iva_c = recSet(29)
                Else
                    rte_iva_c = 0
                End If
                If IsNumeric(recSet(30)) = True Then
                    rte_ica_c = recSet(30)
                Else
                    rte_ica_c = 0
                End If
                TB_43.Text = FormatNumber(rte_fte_c, 2) 'rte_fte_c
                TB_44.Text = FormatNumber(rte_iva_c, 2)
                TB_45.Text = FormatNumber(rte_ica_c, 2)

                '-----------------------------------
            End If
        Else
            ' Clearing code_city makes the block after the reader closes blank TB_17 instead of
            ' looking up a city.
            MsgBox(av_97)
            TB_1.Text = ""
            code_city = ""
        End If
        ' The reader must be closed before the city query, because a connection without multiple
        ' active result sets allows only one open reader.
        recSet.Close()
        If code_city <> "" Then
            Sql.CommandText = "Select CITY from cr_table28 WHERE DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = code_city
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            ' When the city code has no match in cr_table28, TB_17 keeps whatever it showed
            ' before.
            If recSet.HasRows = True Then
                recSet.Read()
                TB_17.Text = recSet(0)
            End If
        Else
            TB_17.Text = ""
        End If

        datConnection.Close()
        Exit Sub
error_t:
        ' An error between adding and clearing the parameter would leave @camp1 on the shared
        ' command, so it is cleared here.
        Sql.Parameters.Clear()
        ' recSet may still be Nothing if the error came before the first ExecuteReader.
        If recSet IsNot Nothing AndAlso recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub
    ''' <summary>
    ''' Reads cr_table5 with Select *, so every field below depends on the table's column order.
    ''' Columns 0, 2, 10 and 14 to 19 are skipped.
    ''' </summary>
    Private Sub call_noved()
        On Error GoTo error_t
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        conexionppal()
        Sql.CommandText = "Select * from cr_table5 WHERE DOCUMENT = @camp1"
        ' Unlike call_user, this key joins company code and document with no underscore, e.g. 01
        ' and 900 give 01900.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()

            ' Columns 1 and 3 have no null check, so a NULL in either goes to error_t.
            TB_14.Text = recSet(1)
            TB_10.Text = recSet(3)
            ' Where a column is NULL, the matching control keeps its earlier value. The exceptions
            ' are TB_8, CB_32, TB_50 and TB_51, which get explicit defaults.
            If IsDBNull(recSet(4)) = False Then
                numero1 = recSet(4)
                TB_4.Text = FormatNumber(numero1, 2)
            End If
            If IsDBNull(recSet(5)) = False Then
                numero2 = recSet(5)
                TB_9.Text = FormatNumber(numero2, 2)
            End If
            If IsDBNull(recSet(6)) = False Then
                CB_30.Text = recSet(6)
            End If
            If IsDBNull(recSet(7)) = False Then
                CB_31.Text = recSet(7)
            End If
            If IsDBNull(recSet(8)) = False Then
                TB_7.Text = recSet(8)
            End If
            If IsDBNull(recSet(9)) = False Then
                numero3 = recSet(9)
                TB_15.Text = FormatNumber(numero3, 2)
            End If
            If IsDBNull(recSet(11)) = False Then
                ' A column 11 value of "0" shows NO in CB_32; anything else, or NULL, shows SI.
                If recSet(11) = "0" Then
                    CB_32.Text = "NO"
                Else
                    CB_32.Text = "SI"
                End If
            Else
                CB_32.Text = "SI"

            End If
            If IsDBNull(recSet(12)) = True Then
                TB_8.Text = ""
            Else
                TB_8.Text = recSet(12)
            End If
            If IsDBNull(recSet(13)) = False Then
                numero4_IVA = recSet(13)
                TB_25.Text = FormatNumber(numero4_IVA, 2)
            End If
            If IsDBNull(recSet(20)) = False Then
                tipo_impuesto = recSet(20)
                ' Tax types 04 and 00 pick av_295 and av_327; any other non-null code picks
                ' av_294.
                If tipo_impuesto = "04" Then
                    CB_46.Text = av_295
                ElseIf tipo_impuesto = "00" Then
                    CB_46.Text = av_327
                Else
                    CB_46.Text = av_294
                End If
            End If
            If IsDBNull(recSet(21)) = False Then
                TB_48.Text = recSet(21)
            End If
            If IsDBNull(recSet(22)) = False Then
                TB_49.Text = recSet(22)
            End If
            ' Columns 23 and 24 default to 0 when NULL, so TB_50 and TB_51 always show a number,
            ' e.g. 0.00.
            If IsDBNull(recSet(23)) = False Then
                numero4 = recSet(23)
            Else
                numero4 = 0
            End If
            TB_50.Text = FormatNumber(numero4, 2)
            If IsDBNull(recSet(24)) = False Then
                numero5 = recSet(24)
            Else
                numero5 = 0
            End If
            TB_51.Text = FormatNumber(numero5, 2)
        Else
            ' When no row matches, TB_1 is emptied so the user must enter the document again.
            MsgBox(av_97)
            TB_1.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
error_t:
        ' Clears @camp1 in case the error came between adding and clearing it, so later queries on
        ' the shared command start clean.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

End Class
