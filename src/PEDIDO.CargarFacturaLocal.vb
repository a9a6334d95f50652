' Loads a saved local invoice into the PEDIDO form. It opens datConnection3, can first resolve the
' newest document number for the selected type, then reads the header row joined with its
' numbering settings and fills the payment, tax and withholding boxes. The header's packed line
' string is split into rLbx_2 rows, and descripcion_local looks up each item's description over
' the same open connection and the shared Sql3 and recSet3 objects. A date check through
' bloquear_local can instead lock the company record and shut the application down. Option Compare
' Text makes the = and <> string comparisons here case-insensitive, such as the "S" annul flag and
' the form names.
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects CB_39 to hold the document type, and TextBox52 to hold the document number unless
    ''' tipo_consulta is "last_document". Any runtime error jumps to merr.
    ''' </summary>
    Private Sub call_fraInv_local()
        On Error GoTo merr
        Dim i As Integer
        Dim t As Integer
        Dim cp As Integer
        Dim xpl As Integer
        Dim pl As Integer
        tip_cons_llamado = CB_39.Text
        ' A new connection is opened on each call, so each exit path has to close it: the normal
        ' end, the shutdown branch and merr each do.
        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection3.Open()
        ' The aggregate query always returns one row, so a NULL maximum (no documents of this
        ' type) leaves TextBox52 empty, and the header lookup below then finds nothing.
        If tipo_consulta = "last_document" Then
            Sql3.CommandText = "Select MAX(DOC_COMP) from [cr_table7] WHERE Company = @camp3 AND IsNull([TIP_CONS],'') = @camp2"
            Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            ' Sql3 is one command reused for every query, so its parameters are cleared right
            ' after executing; otherwise the next Add calls would duplicate names.
            Sql3.Parameters.Clear()
            If recSet3.HasRows Then
                recSet3.Read()
                If Not IsDBNull(recSet3(0)) Then
                    TextBox52.Text = recSet3(0)
                Else
                    TextBox52.Text = ""
                End If
            End If
            ' The reader has to be closed before the same connection runs another command.
            recSet3.Close()
            Sql3.CommandText = "Select A.DOCUMENT, A.[NOW], A.[CAUSE_ANNUL], A.[ANNUL], A.[OBSERV], A.[FORMA_PAGO], A.[CAMPO1], A.[VALT1], A.[VALT2], A.[VALT4], A.[VALT5], A.DOC_COMP, A.FECHA_FRA, A.DCTO, C.HAB_CysaRio, C.titulo, C.Neifra, IsNull(A.RTE_ICA, 0) RTE_ICA, A.CadenaFra, A.CLIENTE from [cr_table7] A, [Consecutivos] C WHERE A.DOC_COMP = @camp1 AND C.COMPANY = A.COMPANY AND A.TIP_CONS = C.T_C AND A.Company = @camp3 AND IsNull(A.[TIP_CONS],'') = @camp2"
        Else
            Sql3.CommandText = "Select A.DOCUMENT, A.[NOW], A.[CAUSE_ANNUL], A.[ANNUL], A.[OBSERV], A.[FORMA_PAGO], A.[CAMPO1], A.[VALT1], A.[VALT2], A.[VALT4], A.[VALT5], A.DOC_COMP, A.FECHA_FRA, A.DCTO, C.HAB_CysaRio, C.titulo, C.Neifra, IsNull(A.RTE_ICA, 0) RTE_ICA, A.CadenaFra, A.CLIENTE from [cr_table7] A, [Consecutivos] C WHERE A.DOC_COMP = @camp1 AND C.COMPANY = A.COMPANY AND A.TIP_CONS = C.T_C AND A.Company = @camp3 AND IsNull(A.[TIP_CONS],'') = @camp2"
        End If
        ' The header lookup matches on document number, type and company. The join with
        ' Consecutivos supplies the flag, format title and name read further down.
        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        If recSet3.HasRows Then
            recSet3.Read()
            ' consec_id takes the DOCUMENT column. The check at the end loads details only when it
            ' is above zero.
            consec_id = recSet3(0)
            ' Column 3 is the annul flag. An "S" shows the cause from column 2 as a warning, but
            ' loading still continues.
            If Not IsDBNull(recSet3(3)) Then
                If recSet3(3) = "S" Then
                    Dim aa = recSet3(2)
                    MsgBox(aviso16 & aa, MsgBoxStyle.Exclamation, "CysaRio")
                End If
            End If
            fecha_pago = recSet3(12)
            Lb_3.Text = Format(fecha_pago, "yyyy/MM/dd")
            TB_10.Text = recSet3(4)
            TB_2.Text = ""
            If tipo_consulta = "last_document" Then
                ' Only in last_document mode is the box rewritten with the number from the row.
                TextBox52.Text = recSet3(11)
            End If
            CB_31.Text = recSet3(5)
            CB_30.Text = recSet3(6)
            NumBanco = recSet3(6)
            ' Warns when the combo text no longer equals the stored bank value after assignment
            ' and the payment form column equals 0.
            If CB_30.Text <> NumBanco And recSet3(5) = 0 Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If

            ' NULL numeric columns become 0, and the withholding and discount boxes are reset
            ' to "0" in that case.
            If Not IsDBNull(recSet3(7)) Then
                porc_iva = recSet3(7)
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2)

            If Not IsDBNull(recSet3(8)) Then
                val2 = recSet3(8)
            Else
                val2 = 0
            End If
            If Not IsDBNull(recSet3(9)) Then
                rte_fte = recSet3(9)
                TB_36.Text = FormatNumber(rte_fte, 2)
            Else
                rte_fte = 0
                TB_36.Text = "0"
            End If
            If Not IsDBNull(recSet3(10)) Then
                rte_iva = recSet3(10)
                TB_37.Text = FormatNumber(rte_iva, 2)
            Else
                rte_iva = 0
                TB_37.Text = "0"
            End If
            If Not IsDBNull(recSet3(13)) Then
                val10_dcto = recSet3(13)
                TB_42.Text = FormatNumber(val10_dcto, 2)
            Else
                val10_dcto = 0
                TB_42.Text = "0"
            End If
            TB_6.Text = FormatNumber(val2, 2)

            'todo o parte de factura electronica 02 JUNIO 2021
            If Not IsDBNull(recSet3(14)) Then   'HAB_CysaRio
                genera_fact_electr = recSet3(14)
            Else
                genera_fact_electr = "N"
            End If

            titulo_mail = recSet3(15) 'nombre del formato
            namefra_mail = recSet3(16)

            If Not IsDBNull(recSet3(17)) Then
                rte_ica = recSet3(17)    'rete_ica
                TB_38.Text = FormatNumber(rte_ica, 2)
            Else
                rte_ica = 0
                TB_38.Text = "0"
            End If
            camp_Final_w = recSet3(18)    'el campo final con los datos de la cadena enviada para esta factura
            Lb_12.Text = recSet3(19)    'id obtenido del 
            recSet3.Close()
            ' bloquear_local receives the invoice date. When diasvigencia is below 1 afterwards,
            ' the company is locked and the whole application closes instead of showing the
            ' invoice.
            bloquear_local(fecha_pago)
            If diasvigencia < 1 Then
                bloquedo_x_fecha = "S"
                Dim lst_k As String
                lst_k = "<ENCRYPTION_KEY>"
                ' Both the lock marker and the user's mail are encrypted with Simple3Des, so the
                ' UPDATE matches the Company row by its encrypted mail value.
                Dim sec As New Simple3Des(lst_k)
                Dim ActualUltFecha = sec.EncryptData("BLOQUEADO")
                Dim l_mail = sec.EncryptData(usuario)
                Sql3.CommandText = "UPDATE Company SET ActualUltFecha = @camp1 WHERE Company = @camp2 and Mail = @camp3"
                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = ActualUltFecha
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = l_mail
                Sql3.Connection = datConnection3
                ' The UPDATE runs through ExecuteReader, and the reader is closed at once so the
                ' connection can be closed next.
                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()
                recSet3.Close()
                MsgBox(av_76, MsgBoxStyle.Critical)
                datConnection3.Close()

                REPORTES.Close()
                CLIENTE.Close()
                Me.Text = ".......DISCONNECTED FROM SERVER..."
                Me.Cursor = Cursors.WaitCursor
                Dim app As Form
                ' Walks OpenForms from the last index down to 1, because each Close removes a form
                ' from the collection and walking upward would skip forms. Index 0 and the forms
                ' named AB and inicio are left for the steps below.
                For i = Application.OpenForms.Count - 1 To 1 Step -1
                    app = Application.OpenForms.Item(i)
                    If app.Name <> "AB" AndAlso app.Name <> "inicio" Then
                        Me.Text = ".......CLOSING SOFTWARE......" & app.Text
                        app.Close()
                    End If
                Next
                Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"
                ClearMemory()
                Me.Cursor = Cursors.Default
                inicio.Close()
                Me.Close()
                ' Skips the error handler so no error message follows the deliberate shutdown.
                GoTo fin_error
            End If
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' After a "¤¤" marker, camp_Final_w holds three characters with the line count t, and
            ' each line n starts with "n~". An empty string leaves both lists cleared.
            If camp_Final_w <> "" Then
                xpl = 0
                cp = 0
                t = 0
                Dim np As Integer
                pl = InStr(1, camp_Final_w, "¤¤")
                np = 1
                ' t gets those three characters through implicit conversion to Integer.
                ' Non-numeric text raises an error that lands in merr.
                t = Mid(camp_Final_w, pl + 2, 3)
                Dim cadena As String
                cadena = ""
                Dim xlong As Integer
                xlong = 0

                Dim e1 As String
                Dim e2 As String
                Dim e3 As String
                Dim e4 As String
                Dim e5 As String
                Dim e6 As String
                Dim e8 As String
                Dim e9 As String
                Dim e10 As String
                Dim e11 As String
                e1 = ""
                e2 = ""
                e3 = ""
                e4 = ""
                e5 = ""
                e6 = ""
                e8 = ""
                e9 = ""
                e10 = ""
                e11 = ""
                ' Each pass takes the text between "np~" and "(np+1)~". The last line therefore
                ' also needs a following marker numbered t+1 for its length to come out positive.
                While t >= np
                    ' xpl is the length of the "np~" prefix: 2 for 1-9, 3 for 10-99, 4 for 100 and
                    ' up. For np = 12, the segment starts at pl + 3, right after "12~", and ends
                    ' before "13~".
                    If np > 99 Then
                        xpl = 4
                    ElseIf np > 9 Then
                        xpl = 3
                    Else
                        xpl = 2
                    End If
                    pl = InStr(1, camp_Final_w, np.ToString & "~")
                    cp = InStr(1, camp_Final_w, (np + 1).ToString & "~")
                    cadena = Mid(camp_Final_w, pl + xpl, cp - pl - xpl)
                    ' Each field ends with "¬". The text before it is kept, then Mid from Len + 2
                    ' drops the field and its separator; for "AB¬7¬", e1 is "AB" and cadena
                    ' becomes "7¬". Field order is code, price, quantity, tax, total, e8, an
                    ' unused field, e5, an unused field, e9, a date, e10. The last field also
                    ' needs a trailing separator.
                    e1 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1) 'codigo
                    xlong = Len(e1)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    e6 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1) 'precio
                    xlong = Len(e6)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))

                    e2 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1) 'cantidad
                    xlong = Len(e2)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    e3 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1) 'iva
                    xlong = Len(e3)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    e4 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1) 'total
                    xlong = Len(e4)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    e8 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1)
                    xlong = Len(e8)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))

                    ' This field is consumed without being kept.
                    xlong = Len(Mid(cadena, 1, InStr(1, cadena, "¬") - 1))
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    e5 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1)
                    xlong = Len(e5)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))

                    xlong = Len(Mid(cadena, 1, InStr(1, cadena, "¬") - 1))
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    e9 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1)
                    xlong = Len(e9)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    e11 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1)
                    xlong = Len(e11)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))

                    e10 = Mid(cadena, 1, InStr(1, cadena, "¬") - 1)
                    xlong = Len(e10)
                    cadena = Mid(cadena, xlong + 2, Len(cadena))
                    '*****************************************
                    Dim lserv As New ListViewItem((rLbx_2.Items.Count + 1))
                    ' The displayed code is characters 6 to 15 of e1, trimmed, while
                    ' descripcion_local looks up the full e1.
                    c2 = Trim(Mid(e1, 6, 10))
                    lserv.SubItems.Add(c2)
                    lserv.SubItems.Add(descripcion_local(e1))
                    ' A list with more than 8 columns gets the wide layout: quantity, date, tax,
                    ' e5, total, price, price times e5, e8 and e10. Otherwise the narrow layout
                    ' shows e5, price, an amount, e8 or e9, and e10.
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = e2
                        lserv.SubItems.Add(FormatNumber(val1, 2))

                        ' fecha_pago is reused for each line's date, so after the loop it holds
                        ' the last line's date, not the invoice date.
                        fecha_pago = e11
                        lserv.SubItems.Add(Format(fecha_pago, "yyyy-MM-dd"))

                        val2 = e3
                        lserv.SubItems.Add(FormatNumber(val2, 2))
                        val4 = e5
                        lserv.SubItems.Add(FormatNumber(val4, 2))

                        val3 = e4
                        lserv.SubItems.Add(FormatNumber(val3, 2))

                        val5 = e6
                        val7 = e10
                        lserv.SubItems.Add(FormatNumber(val5, 2))

                        ' Example: price 2500 and e5 of 3 give 7,500.00, with separators following
                        ' the current culture.
                        lserv.SubItems.Add(FormatNumber((val5 * val4), 2))
                        lserv.SubItems.Add(e8)
                        lserv.SubItems.Add(val7)
                    Else
                        val4 = e5
                        val5 = e6
                        val7 = e10
                        lserv.SubItems.Add(FormatNumber(val4, 2))
                        lserv.SubItems.Add(FormatNumber(val5, 2))
                        ' When tipo_ico is "A", the amount column repeats the price instead of the
                        ' product of e5 and price.
                        If tipo_ico = "A" Then
                            lserv.SubItems.Add(FormatNumber(val5, 2))   'tipo ico 
                        Else
                            lserv.SubItems.Add(FormatNumber((val4 * val5), 2))
                        End If

                        ' The visibility of TB_17 decides whether e9 or e8 fills this column.
                        If TB_17.Visible = True Then
                            lserv.SubItems.Add(e9)
                        Else
                            lserv.SubItems.Add(e8)
                        End If

                        lserv.SubItems.Add(val7)
                    End If

                    rLbx_2.Items.Add(lserv)

                    np = np + 1
                End While
            End If
        Else
            ' When no header row is found, the number box is emptied and consec_id is set to 0, so
            ' no details load.
            MsgBox(av_97)
            TextBox52.Text = ""
            consec_id = 0
        End If
        ' The connection is closed before call_Detalles and calcpaque run.
        datConnection3.Close()
        If consec_id > 0 Then
            call_Detalles()
            calcpaque()
        End If
        Exit Sub
' Mirrors the normal cleanup: parameters are cleared, an open reader is closed and an open
' connection is closed before the error text is shown.
merr:
        Sql3.Parameters.Clear()
        If recSet3.IsClosed = False Then
            recSet3.Close()
        End If
        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If
        MsgBox("error " & Err.Description)
fin_error:
    End Sub
    ''' <summary>
    ''' Returns DESCR from the Novd row for the company and code, or an empty string when there is
    ''' none. It runs on datConnection3 with the shared Sql3 and recSet3, so the connection must be
    ''' open and the caller must have no reader still open; it also replaces the caller's recSet3.
    ''' </summary>
    Function descripcion_local(ByVal code_w As String) As String
        descripcion_local = ""
        Sql3.CommandText = "Select DESCR from Novd WHERE Company = @camp1 AND DOCUMENT = @camp2"
        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = code_w
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        If recSet3.HasRows Then
            recSet3.Read()
            descripcion_local = recSet3(0)
        End If
        recSet3.Close()
    End Function


End Class
