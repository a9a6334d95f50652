' Loads a saved invoice from the local SQL Server into this order form and shows its header values
' and item lines. call_fraInv_local opens datConnection3 and, in "last_document" mode, first finds
' the highest DOC_COMP for the company and consecutive type. It then reads the invoice header
' joined with Consecutivos and fills controls and shared fields. If the validity check finds no
' days left, it writes an encrypted block marker and shuts the application down. Otherwise it
' splits the packed CadenaFra string into rows of rLbx_2, calling descripcion_local on the same
' command and open connection for each row.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub call_fraInv_local()

        ' Any runtime error jumps to label 100, which clears parameters, closes the reader and
        ' connection, and shows Err.Description.
        On Error GoTo 100
        tip_cons_llamado = CB_39.Text
        datConnection3.ConnectionString = "data source = " & ruta_local & "; " &
"initial catalog =master; " &
"user id = " & user_local & "; " &
"password = " & passw_ser_local

        datConnection3.Open()

        ' With Option Compare Text, "last_document" and later "S" are matched without regard to
        ' case.
        If tipo_consulta = "last_document" Then
            Sql3.CommandText = "Select MAX(DOC_COMP) from [cr_table7] " &
                    "WHERE Company = @camp3 AND IsNull([TIP_CONS],'') = @camp2"
            Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            ' Sql3 is one shared command, so its parameters are cleared right after each
            ' execution; otherwise the next Add of @camp1 to @camp3 would add duplicate names.
            Sql3.Parameters.Clear()
            If recSet3.HasRows Then
                recSet3.Read()
                If IsDBNull(recSet3(0)) Then
                    TextBox52.Text = ""
                Else
                    TextBox52.Text = recSet3(0)
                End If
            End If
            recSet3.Close()
            Sql3.CommandText = "Select A.DOCUMENT, A.[NOW], A.[CAUSE_ANNUL], A.[ANNUL], A.[OBSERV], A.[FORMA_PAGO], A.[CAMPO1], A.[VALT1], A.[VALT2], A.[VALT4]," &
            " A.[VALT5], A.DOC_COMP, A.FECHA_FRA, A.DCTO, C.HAB_CysaRio, C.titulo, C.Neifra, IsNull(A.RTE_ICA, 0) RTE_ICA, A.CadenaFra, A.CLIENTE from [cr_table7] A, [Consecutivos] C " &
                    "WHERE A.DOC_COMP = @camp1 AND C.COMPANY = A.COMPANY AND A.TIP_CONS = C.T_C AND A.Company = @camp3 AND IsNull(A.[TIP_CONS],'') = @camp2"


        Else
            Sql3.CommandText = "Select A.DOCUMENT, A.[NOW], A.[CAUSE_ANNUL], A.[ANNUL], A.[OBSERV], A.[FORMA_PAGO], A.[CAMPO1], A.[VALT1], A.[VALT2], A.[VALT4]," &
             " A.[VALT5], A.DOC_COMP, A.FECHA_FRA, A.DCTO, C.HAB_CysaRio, C.titulo, C.Neifra, IsNull(A.RTE_ICA, 0) RTE_ICA, A.CadenaFra, A.CLIENTE from [cr_table7] A, [Consecutivos] C " &
                    "WHERE A.DOC_COMP = @camp1 AND C.COMPANY = A.COMPANY AND A.TIP_CONS = C.T_C AND A.Company = @camp3 AND IsNull(A.[TIP_CONS],'') = @camp2"
        End If
        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()

        If recSet3.HasRows Then

            recSet3.Read()
            ' Column 0 (DOCUMENT) becomes consec_id; a value above 0 later triggers call_Detalles
            ' and calcpaque.
            consec_id = recSet3(0)
            If Not IsDBNull(recSet3(3)) Then
                ' An annulled invoice only raises a warning showing CAUSE_ANNUL; loading
                ' continues.
                If recSet3(3) = "S" Then
                    Dim CANCELA As Object = recSet3(2)

                    MsgBox(aviso16 &
             CANCELA, MsgBoxStyle.Exclamation, "CysaRio")
                End If

            End If
            ' fecha_pago starts as the invoice date and is overwritten later with each line's date
            ' when the wide column layout is used.
            fecha_pago = recSet3(12)
            Lb_3.Text = Format(fecha_pago, "yyyy/MM/dd")
            TB_10.Text = recSet3(4)
            TB_2.Text = ""
            If tipo_consulta = "last_document" Then
                ' In "last_document" mode TextBox52 is reset to the DOC_COMP actually returned by
                ' the header query.
                TextBox52.Text = recSet3(11)
            End If
            CB_31.Text = recSet3(5)
            CB_30.Text = recSet3(6)
            NumBanco = recSet3(6)
            If CB_30.Text <> NumBanco And recSet3(5) = 0 Then

                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo",
    MsgBoxStyle.OkOnly)
            End If
            ' NULL tax and discount columns become 0 in the variables.
            If Not IsDBNull(recSet3(7)) Then
                porc_iva = recSet3(7)
            Else
                porc_iva = 0
            End If

            TB_7.Text = FormatNumber(porc_iva, 2)    'bas
            If Not IsDBNull(recSet3(8)) Then
                val2 = recSet3(8)
            Else
                val2 = 0
            End If
            ' When VALT4, VALT5's partner fields or DCTO are NULL, only the variable is zeroed;
            ' TB_36, TB_42 and later TB_38 keep their previous text, while TB_37 is set to "0".
            If Not IsDBNull(recSet3(9)) Then

                rte_fte = recSet3(9)
                TB_36.Text = FormatNumber(rte_fte, 2)    'bas

            Else
                rte_fte = 0
            End If
            If Not IsDBNull(recSet3(10)) Then

                rte_iva = recSet3(10)
                TB_37.Text = FormatNumber(rte_iva, 2)    'bas

            Else
                rte_iva = 0
                TB_37.Text = "0"    'bas

            End If
            If Not IsDBNull(recSet3(13)) Then

                val10_dcto = recSet3(13)

                TB_42.Text = FormatNumber(val10_dcto, 2)    'bas

            Else
                val10_dcto = 0

            End If

            ' val2 here holds VALT2 for the header; the wide layout reuses val2 for each line's
            ' str2 value.
            TB_6.Text = FormatNumber(val2, 2)    'bas

            If Not IsDBNull(recSet3(14)) Then
                genera_fact_electr = recSet3(14)
            Else
                ' A missing HAB_CysaRio is treated as "N".
                genera_fact_electr = "N"
            End If
            titulo_mail = recSet3(15)
            namefra_mail = recSet3(16)

            If Not IsDBNull(recSet3(17)) Then

                rte_ica = recSet3(17)
                TB_38.Text = FormatNumber(rte_ica, 2)    'bas

            Else
                rte_ica = 0
            End If

            camp_Final_w = recSet3(18)


            Lb_12.Text = recSet3(19)

            recSet3.Close()
            ' bloquear_local is given the invoice date, and diasvigencia is read right after it; a
            ' value below 1 triggers the lockout branch.
            bloquear_local(fecha_pago)
            If diasvigencia < 1 Then
                bloquedo_x_fecha = "S"
                Dim digiID As String = "YOUR_ENCRYPTION_KEY"
                Dim Conexion3Des As New Simple3Des(digiID)
                ' The marker and the user are both encrypted with the same Simple3Des instance, so
                ' the WHERE on Mail matches only rows whose Mail was stored encrypted the same
                ' way.
                Dim pass1w As String = Conexion3Des.EncryptData("BLOQUEADO")
                Dim useremail_w As String
                useremail_w = Conexion3Des.EncryptData(usuario)

                Sql3.CommandText = "UPDATE Company SET ActualUltFecha = @camp1 WHERE Company = @camp2 and Mail = @camp3"
                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = pass1w
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = useremail_w
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()

                recSet3.Close()
                MsgBox(av_76, MsgBoxStyle.Critical)
                ' The connection is closed here because Exit Sub below skips the normal close.
                datConnection3.Close()
                REPORTES.Close()


                CLIENTE.Close()
                Me.Text = ".......DISCONNECTED FROM SERVER..."
                Me.Cursor = Cursors.WaitCursor

                ' The loop runs from the last open form down to index 1, so closing a form does
                ' not shift the indexes still to be visited; index 0 and forms named "AB" and
                ' "inicio" are left open until inicio and Me are closed explicitly.
                For I As Integer = Application.OpenForms.Count - 1 To 1 Step -1

                    If Not Application.OpenForms(I).Name = "AB" And Not Application.OpenForms(I).Name = "inicio" Then
                        Me.Text = ".......CLOSING SOFTWARE......" & Application.OpenForms(I).Text
                        Application.OpenForms(I).Close()

                    End If

                Next I
                Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"

                ClearMemory()
                Me.Cursor = Cursors.Default

                inicio.Close()
                Me.Close()

                Exit Sub
            End If


            ' Both lists are cleared first, so the row number taken from rLbx_2.Items.Count + 1
            ' starts again at 1.
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()


            If camp_Final_w <> "" Then
                Dim span, i1, i2 As Integer
                span = 0
                i1 = 0
                i2 = 0
                ' The row count is the three characters after the first "¤¤", converted to
                ' Integer.
                i1 = InStr(1, camp_Final_w, "¤¤")
                Dim cta_filas As Integer = 1
                Dim items As Integer = Mid(camp_Final_w, i1 + 2, 3)
                Dim span2 As Integer
                Dim unidades, str1, str2, str5, str6, str7, str8, str9, str10, str11, str13 As String
                unidades = ""
                span2 = 0
                str2 = ""
                str1 = ""
                str5 = ""
                str6 = ""
                str7 = ""
                str8 = ""
                str9 = ""
                str10 = ""
                str11 = ""
                str13 = ""
                ' Row n runs from the marker "n~" to the marker "n+1~", so the string must also
                ' hold a marker after the last row; otherwise i2 is 0, Mid gets a negative length,
                ' and the error handler runs.
                While (items >= cta_filas)
                    ' span is the marker length, which is the digits plus "~": "7~" gives 2, "12~"
                    ' gives 3, "120~" gives 4. i1 + span is therefore the first character of the
                    ' row's fields.
                    If cta_filas > 99 Then
                        span = 4
                    ElseIf cta_filas > 9 Then
                        span = 3
                    Else
                        span = 2
                    End If

                    i1 = InStr(1, camp_Final_w, cta_filas.ToString & "~")
                    i2 = InStr(1, camp_Final_w, (cta_filas + 1).ToString & "~")

                    unidades = Mid(camp_Final_w, i1 + span, i2 - i1 - span)
                    ' Fields are separated by "¬" and read in the order str9, str10, str1, str2,
                    ' str5, str8, one skipped field, str6, another skipped field, str7, str13 and
                    ' str11. Each step takes the text before the next "¬", then drops it and the
                    ' separator with Mid(..., span2 + 2), because Mid is 1-based.
                    str9 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str9)
                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str10 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str10)

                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str1 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str1)

                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str2 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str2)

                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str5 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str5)

                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str8 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str8)

                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    ' This field and the one at 264 are measured only to be stepped over and are
                    ' never stored.
                    span2 = Len(Mid(unidades, 1, InStr(1, unidades, "¬") - 1))
                    unidades = Mid(unidades, span2 + 2, Len(unidades))

                    str6 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str6)

                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    span2 = Len(Mid(unidades, 1, InStr(1, unidades, "¬") - 1))
                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str7 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str7)
                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str13 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str13)
                    unidades = Mid(unidades, span2 + 2, Len(unidades))
                    str11 = Mid(unidades, 1, InStr(1, unidades, "¬") - 1)
                    span2 = Len(str11)
                    unidades = Mid(unidades, span2 + 2, Len(unidades))

                    Dim lista_camp As ListViewItem
                    lista_camp = New ListViewItem(rLbx_2.Items.Count + 1)

                    ' The second column shows characters 6 to 15 of the item code, trimmed; the
                    ' full code is used to look up the description.
                    c2 = Trim(Mid(str9, 6, 10))    'bas
                    lista_camp.SubItems.Add(c2)

                    lista_camp.SubItems.Add(descripcion_local(str9))

                    ' More than 8 columns selects the wide layout with str1, line date, str2,
                    ' str6, str5, str10, the product str10 × str6, str8 and str11. Otherwise the
                    ' layout is str6, str10, a total, str7 or str8, and str11.
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = str1
                        lista_camp.SubItems.Add(FormatNumber(val1, 2))

                        fecha_pago = str13
                        lista_camp.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))

                        val2 = str2
                        lista_camp.SubItems.Add(FormatNumber(val2, 2))    'bas


                        val4 = str6
                        lista_camp.SubItems.Add(FormatNumber(val4, 2))    'bas
                        val3 = str5
                        lista_camp.SubItems.Add(FormatNumber(val3, 2))

                        val5 = str10
                        val7 = str11    'bas
                        lista_camp.SubItems.Add(FormatNumber(val5, 2))
                        ' For example, str10 = "1500" and str6 = "3" add FormatNumber(4500, 2) as
                        ' the line total.
                        lista_camp.SubItems.Add(FormatNumber(val5 * val4, 2))
                        lista_camp.SubItems.Add(str8)
                        lista_camp.SubItems.Add(val7)
                    Else
                        val4 = str6
                        val5 = str10
                        val7 = str11    'bas
                        lista_camp.SubItems.Add(FormatNumber(val4, 2))
                        lista_camp.SubItems.Add(FormatNumber(val5, 2))
                        ' With tipo_ico "A" the total column repeats val5 unmultiplied; any other
                        ' value shows val4 × val5.
                        If tipo_ico = "A" Then
                            lista_camp.SubItems.Add(FormatNumber(val5, 2))
                        Else
                            lista_camp.SubItems.Add(FormatNumber((val4 * val5), 2))    'bas
                        End If
                        ' A visible TB_17 chooses str7 for this column; otherwise str8 is shown.
                        If TB_17.Visible Then
                            lista_camp.SubItems.Add(str7)
                        Else
                            lista_camp.SubItems.Add(str8)
                        End If

                        lista_camp.SubItems.Add(val7)

                    End If
                    rLbx_2.Items.Add(lista_camp)

                    cta_filas = cta_filas + 1
                End While

            End If
        Else
            MsgBox(av_97, MsgBoxStyle.OkOnly)

            ' When no header row is found, consec_id is set to 0 so the detail loading below is
            ' skipped.
            TextBox52.Text = ""
            consec_id = 0
        End If
        ' call_Detalles and calcpaque run only after the local connection is closed.
        datConnection3.Close()
        If consec_id > 0 Then

            call_Detalles()
            calcpaque()

        End If

        Exit Sub
100:
        Sql3.Parameters.Clear()
        ' The reader and connection may or may not be open depending on where the error occurred,
        ' so each is checked before closing.
        If Not recSet3.IsClosed Then
            recSet3.Close()
        End If
        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub


    End Sub


    ''' <summary>
    ''' Returns DESCR from Novd for the current company and the given code, or "" when there is no
    ''' row. It reuses Sql3 and recSet3 on datConnection3, so the connection must already be open
    ''' and no other reader may be open on it.
    ''' </summary>
    Public Function descripcion_local(ByVal code_w As String) As String

        descripcion_local = ""
        Sql3.CommandText = "Select DESCR from Novd WHERE Company = @camp1 AND DOCUMENT = @camp2"
        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = code_w
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        ' Parameters are cleared right after execution so the caller's next use of Sql3 starts
        ' with an empty collection.
        Sql3.Parameters.Clear()

        If recSet3.HasRows Then
            recSet3.Read()
            ' Only the first matching row is read.
            descripcion_local = recSet3(0)
        End If
        recSet3.Close()
    End Function

End Class
