' Loads previously saved records back into the PEDIDO form: the note-detail list, the payroll
' adjustment header and lines, and the debit-note header and lines. Each query runs on the shared
' Sql command and datConnection. The parameters are cleared right after execution so the next
' query starts empty. call_ajuste_NE and call_notad fill Lb_12 and other fields first, then call
' llamardatos, which reads Lb_12 to fill TB_14, and finally calcpaque. Option Compare Text makes
' every string comparison below, such as nameform checks and the "S" flag, case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the detail rows of the cr_table5 document keyed by the company code followed by
    ''' Lb_12.Text, restricted to the current company.
    ''' </summary>
    Private Sub call_asigNov()
        On Error GoTo errores
        ' The list is cleared first so that the 1-based row number, taken from the item count,
        ' restarts at 1.
        rLbx_2.Items.Clear()

        conexionppal()
        Sql.CommandText = "Select SUBSTRING(B5.DOCUMENT2, 6,10), A5.DESCR, B5.VALOR1 from [cr_table5] A5, [cr_table5det] B5 WHERE A5.DOCUMENT = B5.DOCUMENT2 AND B5.DOCUMENT = @camp1 AND B5.COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared as soon as the reader exists, because the shared command is
        ' reused by the next query and duplicate parameter names would fail.
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            Do While recSet.Read
                Dim fila As ListViewItem
                ' The first column holds the running row number, so the third row read shows 3.
                fila = New ListViewItem(CInt(rLbx_2.Items.Count + 1))
                ' SUBSTRING(…,6,10) in the query dropped the first five characters of DOCUMENT2,
                ' and Trim removes any padding left over.
                fila.SubItems.Add(Trim(CStr(recSet.Item(0))))
                fila.SubItems.Add(recSet.Item(1))
                fila.SubItems.Add(FormatNumber(recSet.Item(2), 2))
                rLbx_2.Items.Add(fila)
            Loop
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
errores:
        ' The handler clears parameters again, since the error may have occurred before the clear
        ' that follows ExecuteReader. It then releases the reader and connection only if they are
        ' still open.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Fills TB_14 with a description or name, choosing the table by nameform. Modes other than the
    ''' four branches leave TB_14 unchanged and only close the connection. It has no handler of its
    ''' own, so an error here goes to the active handler of the caller.
    ''' </summary>
    Private Sub llamardatos()
        If nameform = "ASIGNNOV" Then

            conexionppal()
            Sql.CommandText = "Select DESCR from [cr_table5] WHERE DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                recSet.Read()
                TB_14.Text = CStr(recSet.Item(0))
            End If
            recSet.Close()

        ElseIf nameform = "GASTO" Then
            conexionppal()
            Sql.CommandText = "Select DESCR from [cr_table11] WHERE DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                recSet.Read()
                TB_14.Text = CStr(recSet.Item(0))
            End If
            recSet.Close()
        ElseIf nameform = "ND" Or nameform = "AJUSTE_ANE" Then

            conexionppal()
            Sql.CommandText = "Select [NAME] from [cr_table12] WHERE DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                recSet.Read()
                TB_14.Text = CStr(recSet.Item(0))
            End If
            recSet.Close()
        ElseIf nameform = "NC" Or nameform = "NDE" Then

            conexionppal()
            Sql.CommandText = "Select [NAME] from [cr_table2] WHERE DOCUMENT = @camp1"
            ' Only this branch builds its key from CodCliente with an underscore separator instead
            ' of from Lb_12.Text.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & CodCliente
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                recSet.Read()
                TB_14.Text = CStr(recSet.Item(0))
            End If
            recSet.Close()

        End If
        ' Runs after every branch. If no branch matched, the connection is closed without having
        ' been opened here.
        datConnection.Close()
    End Sub


    ''' <summary>
    ''' Loads a payroll adjustment by the document number typed in TextBox52, the company and the
    ''' consecutive type in CB_39, then loads its lines. If nothing is found, TextBox52 is cleared,
    ''' and that clearing is what stops the follow-up calls.
    ''' </summary>
    Private Sub call_ajuste_NE()
        On Error GoTo errores


        conexionppal()
        ' IsNull turns missing cause, annul flag and VR_1 values into empty text or 0, so the
        ' assignments below need no DBNull checks for those columns.
        Sql.CommandText = "Select DOCUMENT, IsNull([CAUSE ANNUL], ''), IsNull([ANNUL], ''), CAST(IsNull([NOW ANNUL], '') AS VARCHAR), FECHA_FRA, IsNull(VR_1, 0), PROVEEDOR, GASTO, TIPO_AJUSTE_NOMINA from [cr_table17] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 AND TIP_CONS = @camp3"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()
            ' consec_id keeps the internal DOCUMENT key, which the line query below needs after
            ' the header reader is closed.
            consec_id = CStr(recSet.Item(0))

            If recSet.Item(2) = "S" Then
                Dim motiv As Object
                motiv = recSet.Item(1)
                MsgBox(aviso16 & motiv & " Date:  " & recSet.Item(4), MsgBoxStyle.Exclamation, "CysaRio")
            End If

            Lb_3.Text = Format(recSet.Item(4), "yyyy/MM/dd")
            rte_fte = recSet.Item(5)
            TB_36.Text = FormatNumber(rte_fte, 2)

            ' Lb_12 receives the supplier here, and llamardatos later uses it to build its lookup
            ' key.
            Lb_12.Text = recSet.Item(6)
            TB_1.Text = CStr(recSet.Item(7))
            If Not IsDBNull(recSet.Item(8)) Then
                ' The stored adjustment type is 1-based while SelectedIndex is 0-based, so a
                ' stored 2 selects index 1. A null value also falls back to index 1.
                CB_51.SelectedIndex = recSet.Item(8) - 1
            Else
                CB_51.SelectedIndex = 1
            End If

            ' The header reader must be closed before the same connection runs another reader.
            recSet.Close()

            rrLbx_5.Items.Clear()

            ' Lines are joined to cr_table11 rows of the fixed company 'NOMIN' to get each account
            ' description. SUBSTRING(CUENTA,6,26) drops the first five characters of the account.
            Sql.CommandText = "Select C.[DOCUMENT], C.[COMPANY], C.[FACTURA], SUBSTRING(C.[CUENTA],6,26), C.VR_1, C.OBSEERV, C.CANTIDAD,  C.VR_UND, C.PORCENT, C.FECHA_HORA_INI, C.FECHA_HORA_FIN, A11.DESCR from [cr_table17det3] C, [cr_table11] A11 WHERE A11.DOCUMENT = C.CUENTA AND A11.COMPANY = 'NOMIN' AND C.DOCUMENT = @camp1 AND C.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Do While recSet.Read
                    Dim fila As ListViewItem
                    fila = New ListViewItem(CInt(rrLbx_5.Items.Count + 1))
                    fila.SubItems.Add(recSet.Item(3))
                    fila.SubItems.Add(recSet.Item(11))
                    fila.SubItems.Add(recSet.Item(5))
                    val1 = recSet.Item(8)
                    fila.SubItems.Add(FormatNumber(val1, 2))
                    val2 = recSet.Item(6)
                    fila.SubItems.Add(FormatNumber(val2, 2))
                    val3 = recSet.Item(7)
                    fila.SubItems.Add(FormatNumber(val3, 2))
                    ' The total column is unit value times quantity, so 3 units at 1,500 show
                    ' 4,500.00.
                    fila.SubItems.Add(FormatNumber(val3 * val2, 2))
                    fecha_ini_nom = recSet.Item(9)
                    fila.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                    fecha_fin_nom = recSet.Item(10)
                    fila.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))

                    rrLbx_5.Items.Add(fila)

                Loop
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        ' In the found case this closes the line reader, and in the not-found case the header
        ' reader.
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If

        ' Runs only after the fields above are set, because TB_14 depends on Lb_12.
        llamardatos()
        calcpaque()
        Exit Sub
errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Loads a debit note by the document number in TextBox52 and the company, and fills rLbx_2
    ''' with its lines.
    ''' </summary>
    Private Sub call_notad()
        On Error GoTo errores


        conexionppal()
        ' Select * is read by position, so Item(2), Item(4), Item(5) and Item(7) depend on the
        ' column order of cr_table17.
        Sql.CommandText = "Select * from [cr_table17] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()
            consec_id = CStr(recSet.Item(0))
            ' The annul flag is tested for DBNull first, because comparing DBNull with "S" would
            ' raise an error.
            If Not IsDBNull(recSet.Item(5)) Then
                If recSet.Item(5) = "S" Then
                    Dim motiv As Object
                    motiv = recSet.Item(4)
                    MsgBox(aviso16 & motiv, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")

            TB_10.Text = CStr(recSet.Item(7))

            recSet.Close()

            rLbx_2.Items.Clear()


            ' Each line row repeats the header's TOTAL_ND, IVA, VR_1 and VR_2 through the join
            ' with A17.
            Sql.CommandText = "Select B17.[DOCUMENT],B17.[COMPANY],B17.[COMPRA],B17.[PTO],B17.[PRECIO],B17.[CANT],B17.[VR_3],  A5.DESCR, A17.[TOTAL_ND], A17.[IVA],A17.[VR_1],A17.[VR_2] from [cr_table17] A17, [cr_table17det] B17, [cr_table5] A5 WHERE A17.DOCUMENT = B17.DOCUMENT AND A5.DOCUMENT = B17.PTO AND A17.DOCUMENT = @camp1 AND A17.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                Do While recSet.Read
                    Dim fila As ListViewItem
                    fila = New ListViewItem(CInt(rLbx_2.Items.Count + 1))
                    fila.SubItems.Add(recSet.Item(2))
                    ' PTO keeps characters 6 to 15 and drops its five-character prefix, the same
                    ' cut the first query makes in SQL.
                    fila.SubItems.Add(Trim(Mid(CStr(recSet.Item(3)), 6, 10)))
                    fila.SubItems.Add(recSet.Item(7))
                    fila.SubItems.Add(FormatNumber(recSet.Item(5), 2))
                    fila.SubItems.Add(FormatNumber(recSet.Item(4), 2))
                    rLbx_2.Items.Add(fila)
                    ' The header values are reassigned on every row. TB_1 ends up with the COMPRA
                    ' of the last row read, and a null tax value becomes 0.
                    If Not IsDBNull(recSet.Item(9)) Then
                        porc_iva = recSet.Item(9)
                    Else
                        porc_iva = 0
                    End If

                    TB_7.Text = FormatNumber(porc_iva, 2)
                    TB_1.Text = recSet.Item(2)
                    If Not IsDBNull(recSet.Item(10)) Then
                        rte_fte = recSet.Item(10)
                        TB_36.Text = FormatNumber(rte_fte, 2)
                    Else
                        rte_fte = 0
                        TB_36.Text = FormatNumber(rte_fte, 2)
                    End If
                    If Not IsDBNull(recSet.Item(11)) Then
                        rte_iva = recSet.Item(11)
                        TB_37.Text = rte_iva
                    Else
                        rte_iva = 0
                        TB_37.Text = "0"
                    End If
                Loop
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then
            Exit Sub
        End If
        ' bandera is True only for the duration of call_nd and is reset right after it.
        bandera = True
        call_nd()
        bandera = False

        llamardatos()
        calcpaque()
        Exit Sub
' The handler clears parameters, releases the reader and connection only if they are still open,
' and then reports the error text.
errores:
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
