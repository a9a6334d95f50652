' Loads a saved document for the company in codempresa, keyed by the number typed in TextBox52,
' into the order form for viewing or editing. Each loader runs two reads on the shared Sql
' command, recSet reader and datConnection opened by conexionppal: the header row fills labels,
' text boxes and combos, and the detail rows fill rLbx_2. Parameters are cleared after every
' ExecuteReader because the same command object is reused. If no header is found the number box is
' emptied, which stops the follow-up calls (llamardatos, call_Detalles, calcpaque) that run only
' after the connection is closed.
Option Compare Text
Imports System.Data.SqlClient
Imports System.ComponentModel
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads a header from cr_table9 and its detail lines from cr_table9det, then refreshes
    ''' dependent data through llamardatos and calcpaque.
    ''' </summary>
    Private Sub call_notac()
        On Error GoTo errores

        conexionppal()

        Sql.CommandText = "Select DOCUMENT, [NOW], [CAUSE ANNUL], [ANNUL], OBSERV, BANK, FORMA_PAGO, CLIENTE, RESPONSECODE, DCTO, Isnull(CustomizationID, '20') from [cr_table9] " & _
            "WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        ' Clearing here lets the second query add @camp1 and @camp2 again without a duplicate-name
        ' error.
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet(0)
            ' A voided document is still loaded, but the user is first shown the stored
            ' cancellation cause.
            If Not IsDBNull(recSet(3)) Then
                If recSet(3) = "S" Then
                    Dim mensaje As Object
                    mensaje = recSet(2)
                    MsgBox(aviso16 & mensaje, MsgBoxStyle.Exclamation, "CysaRio")
                End If
            End If
            Lb_3.Text = Format(recSet(1), "yyyy/MM/dd")
            TB_10.Text = recSet(4)
            ' Shows characters 6 to 19 of BANK, trimmed, so the first five characters of the
            ' stored code are skipped; the full value is kept in NumBanco below.
            CB_30.Text = Trim(Mid(recSet(5), 6, 14))
            CodCliente = recSet(7)
            code_client = CodCliente
            Lb_12.Text = CodCliente

            NumBanco = recSet(5)
            NumForma_pago = recSet(6)

            If Not IsDBNull(recSet(8)) Then
                ' RESPONSECODE is one-based and the combo index zero-based, so code 3 selects item
                ' 2; a null code selects item 1.
                CB_51.SelectedIndex = recSet(8) - 1
            Else
                CB_51.SelectedIndex = 1
            End If

            If Not IsDBNull(recSet(9)) Then
                val10_dcto = recSet(9)
                TB_42.Text = FormatNumber(val10_dcto, 2)
            Else
                val10_dcto = 0
                TB_42.Text = FormatNumber(val10_dcto, 2)
            End If

            ' The query turns a null CustomizationID into "20", so null selects the first item;
            ' any value other than "20" or "22" leaves CB_57 as it was.
            custo_ID = recSet(10)
            If custo_ID = "20" Then
                CB_57.SelectedIndex = 0
            ElseIf custo_ID = "22" Then
                CB_57.SelectedIndex = 1
            End If

            ' The header reader must be closed before the detail query runs on the same
            ' connection.
            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            Dim Data_3 As ListViewItem

            Sql.CommandText = "Select B9.DOCUMENT, B9.COMPANY, B9.FACTURA, B9.PTO, B9.VR_1, B9.VR_2, B9.VR_3, B9.VR_4, B9.VR_5, A5.DESCR, A9.[TOTAL_NC], A9.[IVA], IsNull(B9.TIP_CONS,''), IsNull(B9.IVA_PTO, 0) " & _
                "from [cr_table9] A9, [cr_table9det] B9, [cr_table5] A5 " & _
                "WHERE A9.DOCUMENT = B9.DOCUMENT AND A5.DOCUMENT = B9.PTO AND A9.DOC_COMP = @camp1 AND A9.COMPANY = @camp2 ORDER BY IsNull(B9.ORDENPTOS, 0)"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read()
                    ' The first column is a running row number: count before adding plus one.
                    Data_3 = New ListViewItem(rLbx_2.Items.Count + 1)
                    Data_3.SubItems.Add(recSet(2))
                    Data_3.SubItems.Add(Trim(Mid(recSet(3), 6, 10)))
                    Data_3.SubItems.Add(recSet(9))
                    Data_3.SubItems.Add(FormatNumber(recSet(7), 0))
                    Data_3.SubItems.Add(FormatNumber(recSet(8), 2))
                    Data_3.SubItems.Add(FormatNumber(recSet(4), 2))
                    ' TIP_CONS and IVA_PTO are added only when the list view has more than seven
                    ' columns.
                    If rLbx_2.Columns.Count > 7 Then
                        Data_3.SubItems.Add(recSet(12))
                        Data_3.SubItems.Add(recSet(13))
                    End If
                    rLbx_2.Items.Add(Data_3)

                    ' These header and withholding values are rewritten for every row, so the text
                    ' boxes keep those of the last detail row read.
                    If Not IsDBNull(recSet(11)) Then
                        porc_iva = recSet(11)
                    Else
                        porc_iva = 0
                    End If
                    TB_7.Text = FormatNumber(porc_iva, 2)
                    TB_1.Text = recSet(2)
                    If Not IsDBNull(recSet(5)) Then
                        rte_fte = recSet(5)
                        TB_36.Text = FormatNumber(rte_fte, 2)
                    Else
                        rte_fte = 0
                        TB_36.Text = FormatNumber(rte_fte, 2)
                    End If

                    If Not IsDBNull(recSet(6)) Then
                        rte_iva = recSet(6)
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
        ' Closes the detail reader, or the empty header reader when nothing was found.
        recSet.Close()
        datConnection.Close()

        If TextBox52.Text = "" Then Exit Sub
        llamardatos()

        calcpaque()
        Exit Sub
errores:
        ' Cleanup repeats the normal path, because an error may occur after parameters were added
        ' but before they were cleared, or while a reader is still open.
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Reads the same cr_table19 header as call_pago, but fills detail rows from cr_table19det2
    ''' with supplier NAME from cr_table12 and account DESCR from cr_table11; only calcpaque
    ''' follows.
    ''' </summary>
    Private Sub call_pago2()
        On Error GoTo errores

        conexionppal()

        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], OBSERV, FECHAPAGO, BANK, IsNull(TIP_COMP,'') from [cr_table19] " & _
            "WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            If Not IsDBNull(recSet(6)) Then
                If recSet(6) = "S" Then
                    Dim mensaje As Object
                    mensaje = recSet(5)
                    MsgBox(aviso16 & mensaje, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            consec_id = recSet(0)
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_10.Text = recSet(7)
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))
            ' TIP_COMP comes back as an empty string when null, so the combo text is cleared, not
            ' set to a null value.
            CB_39.Text = recSet(10)

            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            Dim Data_3 As ListViewItem

            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.FECHAPAGO, B8.FACTURA, B8.PROVEEDOR, B8.CUENTA, B8.VR_1, B8.VR_2, B8.VR_3, B8.VR_4, B8.VR_5, B8.VR_6, A12.NAME, A11.DESCR " & _
                "from [cr_table19] A8, [cr_table19det2] B8, [cr_table12] A12, [cr_table11] A11 " & _
                "WHERE A8.DOCUMENT = B8.DOCUMENT AND A11.DOCUMENT = B8.CUENTA AND A12.DOCUMENT = B8.PROVEEDOR AND A8.DOC_COMP = @camp1 AND A8.COMPANY = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read()
                    Data_3 = New ListViewItem(rLbx_2.Items.Count + 1)
                    ' fecha_pago is overwritten per row and ends holding the last row's payment
                    ' date.
                    fecha_pago = recSet(2)
                    Data_3.SubItems.Add(Format(fecha_pago, "yyyy/MM/dd"))
                    ' Supplier and account codes are cut like the bank code: characters 6 to 19,
                    ' trimmed.
                    Data_3.SubItems.Add(Trim(Mid(recSet(4), 6, 14)))
                    Data_3.SubItems.Add(recSet(12))
                    Data_3.SubItems.Add(Trim(Mid(recSet(5), 6, 14)))
                    Data_3.SubItems.Add(recSet(13))
                    Data_3.SubItems.Add(recSet(3))
                    ' Only VR_1 to VR_3 of the six value columns are displayed.
                    Data_3.SubItems.Add(FormatNumber(recSet(6), 2))
                    Data_3.SubItems.Add(FormatNumber(recSet(7), 2))
                    Data_3.SubItems.Add(FormatNumber(recSet(8), 2))
                    rLbx_2.Items.Add(Data_3)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()

        If TextBox52.Text = "" Then Exit Sub

        calcpaque()
        Exit Sub
errores:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads a payment header from cr_table19 and its cr_table19det lines, then runs call_Detalles
    ''' and calcpaque.
    ''' </summary>
    Private Sub call_pago()
        On Error GoTo errores

        conexionppal()

        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], OBSERV, FECHAPAGO, BANK, IsNull(TIP_COMP,'') from [cr_table19] " & _
            "WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet(0)
            If Not IsDBNull(recSet(6)) Then
                If recSet(6) = "S" Then
                    Dim mensaje As Object
                    mensaje = recSet(5)
                    MsgBox(aviso16 & mensaje, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_10.Text = recSet(7)
            ' Here the header FECHAPAGO, not a detail row, sets fecha_pago.
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))
            ' NumBanco holds the bank code as read, independent of what the combo accepts.
            NumBanco = Trim(Mid(recSet(9), 6, 14))
            ' The two differ only when the combo does not keep the text assigned to it, for
            ' example when it is limited to its list and the stored bank is no longer an item; the
            ' user is then warned that the balance of whichever bank is chosen instead will be
            ' changed.
            If CB_30.Text <> NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If
            Lb_15.Text = recSet(10)

            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            Dim Data_3 As ListViewItem

            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.COMPRA, B8.VR_1, B8.VR_2, B8.VR_3, B8.VR_4, B8.VR_5, B8.TIPO " & _
                "from [cr_table19] A8, [cr_table19det] B8 " & _
                "WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.DOC_COMP = @camp1 AND A8.COMPANY = @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read()
                    Data_3 = New ListViewItem(rLbx_2.Items.Count + 1)
                    Data_3.SubItems.Add(recSet(2))
                    Data_3.SubItems.Add(FormatNumber(recSet(3), 2))
                    Data_3.SubItems.Add(FormatNumber(recSet(4), 2))
                    Data_3.SubItems.Add(FormatNumber(recSet(5), 2))
                    Data_3.SubItems.Add(FormatNumber(recSet(6), 2))
                    Data_3.SubItems.Add(FormatNumber(recSet(7), 2))
                    Data_3.SubItems.Add(recSet(8))
                    ' Each loaded line gets a trailing "N" column.
                    Data_3.SubItems.Add("N")
                    rLbx_2.Items.Add(Data_3)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()

        If TextBox52.Text = "" Then Exit Sub
        ' call_Detalles runs before calcpaque, so calcpaque sees whatever call_Detalles has filled
        ' in.
        call_Detalles()
        calcpaque()
        Exit Sub
errores:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
