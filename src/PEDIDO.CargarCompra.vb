' Loads a stored document, chosen by the number in TextBox52 for the company in codempresa, and
' shows it on the form. There is one loader for each of four header tables: cr_table18,
' cr_table20, cr_table29, and cr_table16 (the last only for rows with TIPO 'C'). Every loader
' follows the same path: call conexionppal, read the header row through the shared Sql command and
' recSet reader on datConnection, and warn if the voided flag is 'S'. It then copies header
' columns into controls and shared fields, closes that reader, clears rLbx_1 and rLbx_2, and fills
' rLbx_2 with numbered detail rows from a second query. The cr_table29 and cr_table16 loaders then
' call call_Detalles and calcpaque after the connection is closed, and Option Compare Text makes
' the string comparisons here, such as against "S" and "A", ignore case.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads a cr_table18 document: header values go into Lb_3, TB_10 and CB_45, and detail rows of
    ''' PTO, DESCR, COMPRA and CANT go into rLbx_2.
    ''' </summary>
    Private Sub call_ajuste()
        ' Any runtime error jumps to ERR001, which shows the error text; controls already filled
        ' before the error keep their new values.
        On Error GoTo ERR001

        conexionppal()

        Sql.CommandText = "Select * from [cr_table18] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        ' The Sql command is shared by every query, so parameters are added for each query and
        ' cleared right after ExecuteReader; otherwise the next query would send @camp1 and @camp2
        ' twice.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        ' Only the first matching header row is read; when none matches, av_97 is shown and
        ' TextBox52 is emptied, and the other fields and lists keep what they held.
        If recSet.HasRows = True Then
            recSet.Read()

            ' Column positions follow the table's SELECT * column order, so adding or reordering
            ' table columns shifts every index used below.
            If IsDBNull(recSet(5)) = False Then 'ANULADA
                ' A voided document only triggers a warning with aviso16 followed by column 4, and
                ' loading still continues.
                If recSet(5) = "S" Then
                    Dim noaut = recSet(4)
                    MsgBox(aviso16 & noaut, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            ' In the pattern yyyy/MM/dd each '/' is replaced by the current culture's date
            ' separator, so the shown text depends on regional settings.
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd") 'FECHA SERVRIDOR
            ' Columns read without an IsDBNull check must hold a value; a DBNull fails the
            ' conversion to String and sends control to ERR001.
            TB_10.Text = recSet(7) 'NOTAS
            If IsDBNull(recSet(18)) = False Then
                CB_45.Text = recSet(18) 'Estado esdo
            End If

            ' The header reader has to be closed before the next ExecuteReader on the same
            ' connection, because a SqlConnection without multiple active result sets allows one
            ' open reader.
            recSet.Close()

            ' Both lists are cleared so rows of an earlier document never mix with this one,
            ' though only rLbx_2 is refilled.
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            ' SUBSTRING(A5.DOCUMENT,6,15) keeps up to 15 characters starting at the sixth, so a
            ' PTO matches a DOCUMENT with its first five characters dropped; ISNULL sorts rows
            ' with no ORDENPTOS first, as order 0.
            Sql.CommandText = "Select A18.PTO, A18.COMPRA, A18.CANT, A5.DESCR from [cr_table18] A18, [cr_table5] A5 WHERE SUBSTRING(A5.DOCUMENT,6,15) = A18.PTO AND A18.DOC_COMP = @camp1 AND A18.COMPANY =  @camp2 AND A18.COMPANY = A5.COMPANY ORDER BY ISNULL(A18.ORDENPTOS,0) ASC"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                While recSet.Read()
                    ' The item text is a running row number; the list was just cleared, so rows
                    ' are numbered 1, 2, 3 in read order.
                    Dim row1 As New ListViewItem((rLbx_2.Items.Count + 1))
                    row1.SubItems.Add(recSet(0))
                    row1.SubItems.Add(recSet(3))

                    val3 = recSet(1)
                    ' No digit count is passed here, unlike the quantity column, so the decimal
                    ' places follow the regional default.
                    row1.SubItems.Add(FormatNumber(val3, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))

                    val5 = recSet(2)
                    row1.SubItems.Add(FormatNumber(val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))

                    rLbx_2.Items.Add(row1)

                End While
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        ' In the found path this closes the detail reader, and in the not-found path it closes the
        ' empty header reader.
        recSet.Close()
        datConnection.Close()
        Exit Sub

' Clearing parameters here covers an error raised between Add and Clear, so the next query on the
' shared command starts with none.
ERR001:

        Sql.Parameters.Clear()

        ' The reader and connection are each closed only if still open, so the cleanup works
        ' whether the error came before or after the normal closes.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()

        End If

        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Loads a cr_table20 document: header values go into Lb_3, CB_31, CB_45, TB_4 and TB_10, and
    ''' detail rows of PTO, DESCR and CANT go into rLbx_2.
    ''' </summary>
    Private Sub call_trasl()
        On Error GoTo ERR001

        conexionppal()

        Sql.CommandText = "Select * from [cr_table20] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()

            ' In this table the voided flag is column 11, and the number appended to the warning
            ' is column 10.
            If IsDBNull(recSet(11)) = False Then 'ANULADA
                If recSet(11) = "S" Then
                    Dim noaut = recSet(10)
                    MsgBox(aviso16 & noaut, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd") 'FECHA SERVRIDOR

            If IsDBNull(recSet(7)) = False Then
                CB_31.Text = recSet(7)
            End If

            If IsDBNull(recSet(6)) = False Then
                CB_45.Text = recSet(6) 'Estado doc
            End If

            ' With no stored payment date, the payment date box is left empty.
            If IsDBNull(recSet(8)) = False Then
                fecha_pago = recSet(8)
                ' This box uses dashes (yyyy-MM-dd), while the other loaders fill TB_4 with the
                ' slash pattern.
                TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")  'FECHA PAGO
            Else
                ' fecha_pago is not touched in this branch, so it keeps whatever value it held
                ' before this load.
                TB_4.Text = ""
            End If

            TB_10.Text = recSet(12) 'NOTAS


            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            ' This detail query has no ORDER BY, so row numbering follows whatever order the
            ' server returns.
            Sql.CommandText = "Select A20.PTO, A20.CANT, A5.DESCR from [cr_table20] A20, [cr_table5] A5 WHERE SUBSTRING(A5.DOCUMENT,6,15) = A20.PTO AND A20.DOC_COMP = @camp1 AND A20.COMPANY =  @camp2 AND A20.COMPANY = A5.COMPANY"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                While recSet.Read()
                    Dim row1 As New ListViewItem((rLbx_2.Items.Count + 1))
                    row1.SubItems.Add(recSet(0))
                    row1.SubItems.Add(recSet(2))

                    val5 = recSet(1)
                    row1.SubItems.Add(FormatNumber(val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))

                    rLbx_2.Items.Add(row1)

                End While
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()
        Exit Sub

ERR001:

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
    ''' Loads a cr_table29 document and its cr_table29det rows, and sets consec_id, porc_iva,
    ''' rte_fte and fecha_pago, before calling call_Detalles and calcpaque.
    ''' </summary>
    Private Sub call_O_compra()
        On Error GoTo ERR001

        conexionppal()

        Sql.CommandText = "Select * from [cr_table29] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()

            If IsDBNull(recSet(8)) = False Then 'ANULADA
                If recSet(8) = "S" Then
                    Dim noaut = recSet(7)
                    MsgBox(aviso16 & noaut, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            consec_id = recSet(0)
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd") 'FECHA SERVRIDOR

            Lb_12.Text = recSet(4) 'PROVEEDOR
            CB_31.Text = recSet(6) 'FP

            TB_10.Text = recSet(9) 'NOTAS

            'IVA -----------------------------------------------------------------------------------
            If IsDBNull(recSet(10)) = False Then
                ' A null rate becomes 0, which TB_7 shows as 0.00.
                porc_iva = recSet(10) 'PROC IVA
            Else
                porc_iva = 0
            End If

            TB_7.Text = FormatNumber(porc_iva, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault) 'PROC IVA
            '--------------------------------------------------------------------------------------

            'TARIFA RETEFUENTE
            If IsDBNull(recSet(11)) = False Then
                rte_fte = recSet(11) 'VALOR RETE
                TB_36.Text = FormatNumber(rte_fte, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault) 'RETEFUENTE
            Else
                rte_fte = 0
                ' This branch formats without the named options, but it still gives two decimals,
                ' so 0 shows as 0.00.
                TB_36.Text = FormatNumber(rte_fte, 2)
            End If

            If IsDBNull(recSet(14)) = False Then
                fecha_pago = recSet(14) 'FECHA PAGO
                TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            Else
                ' With no stored payment date, the header date is used in its place.
                fecha_pago = recSet(2)
                TB_4.Text = Format(recSet(2), "yyyy/MM/dd") 'FECHA SERVRIDOR
            End If

            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            ' Header and detail join on DOCUMENT only, the company filter applies to the header,
            ' and DESCR comes from the detail row rather than from cr_table5.
            Sql.CommandText = "Select B29.PTO, B29.CANT, B29.PRECIO, B29.DESCR from [cr_table29] A29, [cr_table29det] B29 WHERE A29.DOCUMENT = B29.DOCUMENT AND A29.DOC_COMP = @camp1 AND A29.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                While recSet.Read()
                    Dim row1 As New ListViewItem((rLbx_2.Items.Count + 1))
                    row1.SubItems.Add(recSet(0))
                    ' codeProd is overwritten for each row, so after the loop it holds the last
                    ' row's PTO, or keeps its earlier value when no rows came back.
                    codeProd = recSet(0)
                    row1.SubItems.Add(recSet(3))

                    val4 = recSet(1)
                    val5 = recSet(2)

                    row1.SubItems.Add(FormatNumber(val4, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))
                    row1.SubItems.Add(FormatNumber(val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))

                    ' With tipo_ico 'A' the total column repeats the price; otherwise it is
                    ' quantity times price, so CANT 3 and PRECIO 1500 give 4,500.00.
                    If tipo_ico = "A" Then
                        row1.SubItems.Add(FormatNumber(val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))
                    Else
                        row1.SubItems.Add(FormatNumber(val4 * val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))
                    End If

                    ' Only this loader appends an empty column and a 0.00 column, which gives its
                    ' rows eight subitems against six for the cr_table16 rows.
                    row1.SubItems.Add("")
                    row1.SubItems.Add(FormatNumber(0, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))


                    rLbx_2.Items.Add(row1)

                End While
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()

        ' These two calls run after the connection is closed, and also when no header matched and
        ' the lists were left as they were; an error skips them through ERR001.
        call_Detalles()
        calcpaque()

        Exit Sub

ERR001:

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
    ''' Loads a cr_table16 document of TIPO 'C': header values go into the form and shared fields,
    ''' including the payment account, retentions and status, and detail rows of PTO, DESCR, CANT,
    ''' PRECIO and a total go into rLbx_2.
    ''' </summary>
    Private Sub call_compra()
        On Error GoTo ERR001

        conexionppal()

        Sql.CommandText = "Select * from [cr_table16] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 AND TIPO = 'C'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()

            If IsDBNull(recSet(11)) = False Then 'ANULADA
                If recSet(11) = "S" Then
                    Dim noaut = recSet(10)
                    MsgBox(aviso16 & noaut, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            consec_id = recSet(0)
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd") 'FECHA SERVRIDOR
            TB_1.Text = recSet(4) 'NUM FACTURA externo

            TB_40.Text = recSet(18) 'CUFE

            Lb_12.Text = recSet(6) 'PROVEEDOR
            CB_30.Text = recSet(8) 'CUENTA PAGO
            NumBanco = recSet(8) 'num banco
            ' CB_30 is given the stored value and then compared with it, so the two differ only
            ' when the control does not take the assigned text, such as a drop-down list that
            ' lacks the entry; then the user is warned.
            If CB_30.Text <> NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos,  tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If
            CB_31.Text = recSet(9) 'FP
            TB_10.Text = recSet(12) 'NOTAS



            'IVA----------------------------------------------------------------------------------------------------------------
            If IsDBNull(recSet(13)) = False Then
                porc_iva = recSet(13) 'PROC IVA
            Else
                porc_iva = 0
            End If

            TB_7.Text = FormatNumber(porc_iva, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault) 'PROC IVA
            '-------------------------------------------------------------------------------------------------------------------

            'TARIFA RETEFUENTE
            If IsDBNull(recSet(14)) = False Then
                rte_fte = recSet(14) 'VALOR RETE
                TB_36.Text = FormatNumber(rte_fte, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault) 'RETEFUENTE
            Else
                rte_fte = 0
                TB_36.Text = FormatNumber(rte_fte, 2)
            End If


            If IsDBNull(recSet(17)) = False Then
                fecha_pago = recSet(17) 'FECHA PAGO
                TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            Else
                ' With no stored payment date, both fecha_pago and TB_4 fall back to the header
                ' date in column 2.
                fecha_pago = recSet(2)
                TB_4.Text = Format(recSet(2), "yyyy/MM/dd") 'FECHA SERVRIDOR
            End If

            'RETE IVA 
            If IsDBNull(recSet(15)) = False Then
                rte_iva = recSet(15)
                ' This value goes through CStr without fixed decimals, unlike TB_36, so 19 shows
                ' as 19 rather than 19.00.
                TB_37.Text = CStr(rte_iva)
            Else
                rte_iva = 0
                TB_37.Text = "0"
            End If


            If IsDBNull(recSet(24)) = False Then
                CB_45.Text = recSet(24) 'Estado
            Else
                ' A null status shows as 1 here, while the other loaders leave CB_45 unchanged
                ' when the column is null.
                CB_45.Text = "1"
            End If

            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            ' Each detail PTO must also match a cr_table5 row of the same company through
            ' characters 6 to 20 of DOCUMENT, so detail lines with no such row are left out of the
            ' list.
            Sql.CommandText = "Select B16.PTO, B16.CANT, B16.PRECIO, A5.DESCR from [cr_table16] A16, [cr_table16det] B16, [cr_table5] A5 WHERE SUBSTRING(A5.DOCUMENT,6,15) = B16.PTO AND A16.DOCUMENT = B16.DOCUMENT AND A16.DOC_COMP = @camp1 AND A16.COMPANY =  @camp2 AND A16.TIPO = 'C' AND A16.COMPANY = A5.COMPANY"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows = True Then
                While recSet.Read()
                    Dim row1 As New ListViewItem((rLbx_2.Items.Count + 1))
                    row1.SubItems.Add(recSet(0))
                    row1.SubItems.Add(recSet(3))

                    val4 = recSet(1)
                    val5 = recSet(2)

                    row1.SubItems.Add(FormatNumber(val4, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))
                    row1.SubItems.Add(FormatNumber(val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))

                    ' Same total rule as the cr_table29 loader, but with no trailing columns after
                    ' it.
                    If tipo_ico = "A" Then
                        row1.SubItems.Add(FormatNumber(val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))
                    Else
                        row1.SubItems.Add(FormatNumber(val4 * val5, 2, GroupDigits:=TriState.UseDefault, Includeleadingdigit:=TriState.UseDefault, UseParensfornegativenumbers:=TriState.UseDefault))
                    End If

                    rLbx_2.Items.Add(row1)

                End While
            End If

        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()

        ' Same follow-up calls as the cr_table29 loader, which also run when no header matched.
        call_Detalles()
        calcpaque()

        Exit Sub

ERR001:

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
