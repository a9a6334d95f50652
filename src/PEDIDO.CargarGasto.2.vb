' Two form routines reload a saved document by the number typed in TextBox52 for the company in
' codempresa: one for purchases (TIPO 'C') and one for expenses (TIPO 'G' or 'E'). Each runs a
' header query on the shared Sql command and datConnection, copies header columns into form fields
' and module variables such as porc_iva, rte_fte and rte_iva, and closes that reader. It then runs
' a detail query whose rows fill a list. Both close the connection and call calcpaque
' (call_Detalles too, always for purchases, conditionally for expenses), so those helpers see the
' values loaded here. Option Compare Text makes the flag checks on "S", "A", "E" and "1"
' case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices.ComTypes
Imports System.Data.SqlClient
Imports TwoSelectionDataGridView
Imports ThoughtWorks.QRCode.Codec
Imports VB = Microsoft.VisualBasic

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads a purchase header and its product lines. An unknown number shows av_97 and clears
    ''' TextBox52, yet call_Detalles and calcpaque still run afterwards.
    ''' </summary>
    Private Sub call_compra()
        ' A runtime error jumps to NumeroError, which clears parameters and closes the reader and
        ' connection so the shared objects can be used on the next call.
        On Error GoTo NumeroError
        conexionppal()
        Sql.CommandText = "Select * from [cr_table16] WHERE DOC_COMP = @camp1 AND COMPANY = @emp AND TIPO = 'C'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        ' Parameters are cleared right after executing because Sql is reused, and adding @camp1
        ' again for the next query would otherwise clash with the existing name.
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()

            ' A column 11 value of "S" flags the document, and its note from column 10 is shown
            ' after aviso16. A null flag shows nothing.
            If IsDBNull(recSet(11)) = False Then
                If recSet(11) = "S" Then
                    Dim mensaje As Object = recSet(10)
                    MsgBox(aviso16 & mensaje, vbExclamation, "CalvaTo")
                End If
            End If

            consec_id = recSet(0)
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_1.Text = recSet(4)
            TB_40.Text = recSet(18)
            Lb_12.Text = recSet(6)
            CB_30.Text = recSet(8)
            ' The stored bank is read again into NumBanco and compared with what CB_30 ends up
            ' displaying. If the combo does not show it, the user is warned that a newly assigned
            ' bank will have its balance changed.
            NumBanco = recSet(8)
            If CB_30.Text <> NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos,  tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If
            CB_31.Text = recSet(9)
            TB_10.Text = recSet(12)
            If IsDBNull(recSet(13)) = False Then
                porc_iva = recSet(13)
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2)
            If IsDBNull(recSet(14)) = False Then
                rte_fte = recSet(14)
                TB_36.Text = FormatNumber(rte_fte, 2)
            Else
                rte_fte = 0
            End If
            If IsDBNull(recSet(17)) = False Then
                fecha_pago = recSet(17)
                TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            Else
                TB_4.Text = Format(recSet(2), "yyyy/MM/dd")
            End If
            If IsDBNull(recSet(15)) = False Then
                rte_iva = recSet(15)
                TB_37.Text = rte_iva
            Else
                rte_iva = 0
                TB_37.Text = "0"
            End If
            If IsDBNull(recSet(24)) = False Then
                CB_45.Text = recSet(24)
            Else
                CB_45.Text = "1"
            End If
            ' The header reader is closed before the next ExecuteReader on the same connection,
            ' since SqlClient allows one open reader per connection unless MARS is enabled.
            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' Products are matched by taking characters 6 to 20 of cr_table5.DOCUMENT and
            ' comparing them with the line's PTO, within the header's company.
            Sql.CommandText = "Select B16.PTO, B16.CANT, B16.PRECIO, A5.DESCR from [cr_table16] A16, [cr_table16det] B16, [cr_table5] A5 WHERE SUBSTRING(A5.DOCUMENT,6,15) = B16.PTO AND A16.DOCUMENT = B16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY =  @emp AND A16.COMPANY = A5.COMPANY"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Dim ITEM_1 As ListViewItem
                While recSet.Read
                    ' Each row is numbered from the current count plus one, giving 1, 2, 3 in read
                    ' order.
                    ITEM_1 = New ListViewItem(rLbx_2.Items.Count + 1)
                    ITEM_1.SubItems.Add(recSet(0))
                    ITEM_1.SubItems.Add(recSet(3))
                    val4 = recSet(1)
                    val5 = recSet(2)
                    ITEM_1.SubItems.Add(FormatNumber(val4, 2))
                    ITEM_1.SubItems.Add(FormatNumber(val5, 2))
                    ' When tipo_ico is "A" the total column repeats the price. Otherwise it is
                    ' quantity times price, e.g. 3 × 2,500.00 = 7,500.00.
                    If tipo_ico = "A" Then
                        ITEM_1.SubItems.Add(FormatNumber(val5, 2))
                    Else
                        ITEM_1.SubItems.Add(FormatNumber(val4 * val5, 2))
                    End If
                    rLbx_2.Items.Add(ITEM_1)
                End While
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        ' Closes whichever reader is open: the detail reader when the document was found, the
        ' header reader when it was not.
        recSet.Close()
        datConnection.Close()
        Call call_Detalles()
        Call calcpaque()
        Exit Sub

NumeroError:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads an expense header and its account lines, also filtering by the consecutive type in
    ''' CB_39. It fills the exchange rate and currency as well.
    ''' </summary>
    Private Sub call_Nuevo_Gasto()
        On Error GoTo NumeroError
        conexionppal()
        ' ISNULL lets a header with no TIP_CONS match when CB_39 is blank.
        Sql.CommandText = "Select * from [cr_table16] WHERE DOC_COMP = @camp1 AND COMPANY = @emp AND IsNull(TIP_CONS, '') = @camp2 AND (TIPO = 'G' OR TIPO = 'E')"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()

            If IsDBNull(recSet(11)) = False Then
                If recSet(11) = "S" Then
                    Dim mensaje As Object = recSet(10)
                    MsgBox(aviso16 & mensaje, vbExclamation, "CysaRio")
                End If
            End If

            consec_id = recSet(0)
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_40.Text = recSet(18)
            Lb_12.Text = recSet(6)
            CB_30.Text = recSet(8)
            CB_31.Text = recSet(9)
            TB_10.Text = recSet(12)

            If IsDBNull(recSet(13)) = False Then
                porc_iva = recSet(13)
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2)
            'tipificar retenciones
            If IsDBNull(recSet(14)) = False Then
                rte_fte = recSet(14)
                TB_36.Text = FormatNumber(rte_fte, 2)
            Else
                rte_fte = 0
            End If
            If IsDBNull(recSet(17)) = False Then
                fecha_pago = recSet(17)
                TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            Else
                TB_4.Text = Format(recSet(2), "yyyy/MM/dd")
            End If
            If IsDBNull(recSet(15)) = False Then
                rte_iva = recSet(15)
                TB_37.Text = rte_iva
            Else
                rte_iva = 0
                TB_37.Text = "0"
            End If

            ' A null exchange rate becomes 0, and a null currency in column 32 defaults to COP
            ' before being shown in CB_53.
            If IsDBNull(recSet(31)) = False Then
                trm_valor = recSet(31)
            Else
                trm_valor = 0
            End If
            TB_54.Text = FormatNumber(trm_valor, 2)

            If IsDBNull(recSet(32)) = False Then
                moneda_exp = recSet(32)
            Else
                moneda_exp = "COP"
            End If

            CB_53.Text = moneda_exp
            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            rrLbx_5.Items.Clear()
            ' When hpm2 is "E", accounts come from cr_table11 rows of company 'NOMIN' rather than
            ' the header's company. Both variants take characters 6 to 31 of the account.
            If hpm2 = "E" Then
                Sql.CommandText = "Select SUBSTRING(C16.[CUENTA],6,26), C16.[VR_1], C16.[OBSERV], A11.DESCR, C16.CANTIDAD, C16.VR_UND, C16.PORCENT, C16.FECHA_HORA_INI, C16.FECHA_HORA_FIN from [cr_table16] A16, [cr_table16det3] C16, [cr_table11] A11 WHERE A11.DOCUMENT = C16.CUENTA AND A16.DOCUMENT = C16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY =  @emp AND A11.COMPANY = 'NOMIN' AND IsNull(A16.TIP_CONS, '') = @camp2 AND (A16.TIPO = 'G' OR A16.TIPO = 'E')"
            Else
                Sql.CommandText = "Select SUBSTRING(C16.[CUENTA],6,26), C16.[VR_1], C16.[OBSERV], A11.DESCR, C16.CANTIDAD, C16.VR_UND, C16.PORCENT, C16.FECHA_HORA_INI, C16.FECHA_HORA_FIN from [cr_table16] A16, [cr_table16det3] C16, [cr_table11] A11 WHERE A11.DOCUMENT = C16.CUENTA AND A16.DOCUMENT = C16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY =  @emp AND A16.COMPANY = A11.COMPANY AND IsNull(A16.TIP_CONS, '') = @camp2 AND (A16.TIPO = 'G' OR A16.TIPO = 'E')"
            End If
            ' SqlClient binds by parameter name, so the order of these Add calls does not matter.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                Dim ITEM_1 As ListViewItem
                While recSet.Read

                    ' These lines go to rrLbx_5 with percent, quantity, unit value, a total of
                    ' quantity times unit, e.g. 8 × 12,500.00 = 100,000.00, and start and end
                    ' times to the minute.
                    If hpm2 = "E" Then
                        ITEM_1 = New ListViewItem(rrLbx_5.Items.Count + 1)
                        ITEM_1.SubItems.Add(recSet(0))
                        ITEM_1.SubItems.Add(recSet(3))
                        ITEM_1.SubItems.Add(recSet(2))
                        val1 = recSet(6)
                        ITEM_1.SubItems.Add(FormatNumber(val1, 2))
                        val2 = recSet(4)
                        ITEM_1.SubItems.Add(FormatNumber(val2, 2))
                        val3 = recSet(5)
                        ITEM_1.SubItems.Add(FormatNumber(val3, 2))
                        ITEM_1.SubItems.Add(FormatNumber(val2 * val3, 2))
                        fecha_ini_nom = recSet(7)
                        ITEM_1.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                        fecha_fin_nom = recSet(8)
                        ITEM_1.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))
                        rrLbx_5.Items.Add(ITEM_1)
                    Else
                        ' Other expenses go to rLbx_2 as account, description, the VR_1 amount
                        ' with two decimals, and the observation.
                        ITEM_1 = New ListViewItem(rLbx_2.Items.Count + 1)
                        ITEM_1.SubItems.Add(recSet(0))
                        val5 = recSet(1)
                        ITEM_1.SubItems.Add(recSet(3))
                        ITEM_1.SubItems.Add(FormatNumber(val5, 2))
                        ITEM_1.SubItems.Add(recSet(2))
                        rLbx_2.Items.Add(ITEM_1)
                    End If

                End While
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        ' call_Detalles runs only when the first character of ParametrosAndroid is "1". calcpaque
        ' always runs.
        If Mid(ParametrosAndroid, 1, 1) = "1" Then
            Call call_Detalles()
        End If
        Call calcpaque()
        Exit Sub

' Same cleanup as the purchase routine; after an error neither helper is called.
NumeroError:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub

End Class
