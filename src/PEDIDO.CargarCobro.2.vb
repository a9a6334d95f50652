' Loads a previously saved payment, collection or advance document, found by the number typed in
' TextBox52 and the current company, into the order form. Each loader runs the same sequence: open
' the shared connection, read the header row, fill the date, notes and bank controls, close that
' reader, then read the detail rows through the same shared command and reader. When a document is
' found, each loader hands off to call_Detalles, and the payment and collection loaders then also
' call calcpaque. Option Compare Text makes every string comparison here case-insensitive, so an
' ANNUL value of "s" also counts as annulled.
Option Compare Text

Imports System.Net.Mail
Imports Microsoft.VisualBasic.ControlChars
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Math
Imports System.Type
Imports System.Drawing.Color
Imports System.Drawing.Font

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads a payment document from cr_table19 and lists each of its detail lines in rLbx_2. The
    ''' first column of each line is a running number, and the last column is the TIPO value
    ''' followed by the marker "N".
    ''' </summary>
    Private Sub call_pago()
        On Error GoTo Errores
        conexionppal()
        ' Concatenating "" onto codempresa passes an empty string, not Nothing, when no company is
        ' set.
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], OBSERV, FECHAPAGO, BANK, IsNull(TIP_COMP,'') from [cr_table19] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after execution because Sql is reused for the next query,
        ' which adds the same parameter names again.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet.Item(0)
            ' The IsDBNull test comes first so that a NULL in ANNUL never reaches the string
            ' comparison. AndAlso skips that comparison when the value is NULL.
            If Not IsDBNull(recSet(6)) AndAlso recSet(6) = "S" Then
                Dim msg = recSet(5)
                MsgBox(aviso16 & msg, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_10.Text = recSet(7)
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            ' Skips the first five characters of BANK and keeps the next fourteen, trimmed. For
            ' example, a 20-character value yields characters 6 to 19, and a value shorter than
            ' six characters yields "".
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))
            NumBanco = Trim(Mid(recSet(9), 6, 14))
            ' Both sides come from the same substring, so they differ only when the combo box does
            ' not keep the text assigned to it. That case triggers the deleted-bank warning.
            If Not CB_30.Text = NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If
            Lb_15.Text = recSet(10)
            ' The header reader must be closed before the detail query runs, because the same
            ' connection cannot execute a new command while a reader is still open on it.
            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            ' Joins the header table to its detail table on DOCUMENT, so only the lines of the
            ' matching document number and company are returned.
            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.COMPRA, B8.VR_1, B8.VR_2, B8.VR_3, B8.VR_4, B8.VR_5, B8.TIPO from [cr_table19] A8, [cr_table19det] B8 WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.DOC_COMP = @camp1 AND A8.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read()
                    ' Numbering uses the current item count, so rows are labelled 1, 2, 3 and so
                    ' on in read order. Clearing rLbx_2 first guarantees the numbering restarts at
                    ' 1.
                    Dim abc As New ListViewItem(CStr(rLbx_2.Items.Count + 1))

                    abc.SubItems.Add(recSet(2))
                    ' FormatNumber with 2 gives two decimals and culture grouping, so 1234.5 shows
                    ' as "1,234.50" under an English culture.
                    abc.SubItems.Add(FormatNumber(recSet(3), 2))
                    abc.SubItems.Add(FormatNumber(recSet(4), 2))
                    abc.SubItems.Add(FormatNumber(recSet(5), 2))
                    abc.SubItems.Add(FormatNumber(recSet(6), 2))
                    abc.SubItems.Add(FormatNumber(recSet(7), 2))
                    abc.SubItems.Add(recSet(8))
                    abc.SubItems.Add("N")

                    rLbx_2.Items.Add(abc)
                Loop

            End If
        Else
            ' The document was not found: TextBox52 is emptied, which makes the check below skip
            ' call_Detalles and calcpaque.
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        ' Closes whichever reader is current: the detail reader on success, or the header reader
        ' when nothing matched.
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then Exit Sub

        call_Detalles()
        calcpaque()

        Exit Sub
' Any runtime error jumps here. The handler releases the parameters, reader and connection so the
' next load starts clean, and skips the follow-up calls.
Errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Same flow as call_pago, but reads collections from cr_table8, where the detail reference is
    ''' FACTURA and there is an extra VR_6 amount.
    ''' </summary>
    Private Sub call_cobro()
        On Error GoTo Errores
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], [OBSERV],  [FECHAPAGO], [BANK], [NIT_CLIENT] from [cr_table8] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet.Item(0)
            If Not IsDBNull(recSet(6)) AndAlso recSet(6) = "S" Then
                Dim msg = recSet(5)
                MsgBox(aviso16 & msg, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")

            TB_10.Text = recSet(7)
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))
            NumBanco = Trim(Mid(recSet(9), 6, 14))
            If Not CB_30.Text = NumBanco Then
                MsgBox("El Banco: " & NumBanco & " Fue Eliminado de la base de datos, tenga en cuenta que al banco nuevo que lo asigne, se le modificará el saldo")
            End If

            ' NIT_CLIENT is not wrapped in IsNull in the query, so a NULL value leaves the
            ' previous Lb_15 text in place.
            If Not IsDBNull(recSet(10)) Then
                Lb_15.Text = recSet(10)
            End If
            recSet.Close()

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.FACTURA, B8.VR_1, B8.VR_2, B8.VR_3, B8.VR_4, B8.VR_5, B8.VR_6, IsNull(B8.TIP_CONS, '') from [cr_table8] A8, [cr_table8det] B8 WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.DOC_COMP = @camp1 AND A8.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read()
                    Dim abc As New ListViewItem(CStr(rLbx_2.Items.Count + 1))

                    abc.SubItems.Add(recSet(2))
                    abc.SubItems.Add(FormatNumber(recSet(3), 2))
                    abc.SubItems.Add(FormatNumber(recSet(4), 2))
                    abc.SubItems.Add(FormatNumber(recSet(5), 2))
                    abc.SubItems.Add(FormatNumber(recSet(6), 2))
                    abc.SubItems.Add(FormatNumber(recSet(7), 2))
                    ' A NULL VR_6 is shown as "0" so that the column is still filled and the later
                    ' columns do not shift left.
                    If Not IsDBNull(recSet(8)) Then
                        abc.SubItems.Add(recSet(8))
                    Else
                        abc.SubItems.Add("0")
                    End If
                    ' TIP_CONS is added only when the list has at least nine columns. With fewer
                    ' columns, the extra subitem is left out.
                    If rLbx_2.Columns.Count > 8 Then
                        abc.SubItems.Add(recSet(9))
                    End If

                    rLbx_2.Items.Add(abc)
                Loop

            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then Exit Sub

        call_Detalles()
        calcpaque()

        Exit Sub
Errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads a client advance from cr_table8. Unlike call_cobro, it does not fill rLbx_2 or run
    ''' calcpaque, and it puts a single advance amount into TB_5.
    ''' </summary>
    Private Sub call_Anticipo_Cl()
        On Error GoTo Errores
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], [OBSERV],  [FECHAPAGO], [BANK], [NIT_CLIENT] from [cr_table8] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet.Item(0)
            If Not IsDBNull(recSet(6)) AndAlso recSet(6) = "S" Then
                Dim msg = recSet(5)
                MsgBox(aviso16 & msg, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")

            TB_10.Text = recSet(7)
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            ' NumBanco is not updated here and the deleted-bank check is not run. CB_30 simply
            ' takes whatever text it accepts.
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))

            If Not IsDBNull(recSet(10)) Then
                Lb_15.Text = recSet(10)
            End If
            recSet.Close()

            rLbx_1.Items.Clear()
            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.FACTURA, B8.VR_1, B8.VR_2, B8.VR_3, B8.VR_4, B8.VR_5, B8.VR_6, IsNull(B8.TIP_CONS, '') from [cr_table8] A8, [cr_table8det] B8 WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.DOC_COMP = @camp1 AND A8.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' Only the first detail row is read. Its FACTURA value goes into ant_select, and its
            ' VR_1 amount is formatted into TB_5.
            If recSet.HasRows Then
                recSet.Read()
                ant_select = recSet(2)
                TB_5.Text = FormatNumber(recSet(3), 2)
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        ' call_Detalles runs only when a document was found, and it runs while ant_select still
        ' holds the detail reference.
        If Not TextBox52.Text = "" Then
            call_Detalles()
        End If
        ' ant_select is reset after call_Detalles, so its value lasts only for this load. Its
        ' previous value is also kept if an error jumps to Errores before this line.
        ant_select = ""

        Exit Sub
Errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Supplier-side counterpart of call_Anticipo_Cl: it reads the advance from cr_table19 and
    ''' takes COMPRA as the reference.
    ''' </summary>
    Private Sub call_Anticipo_Pv()
        On Error GoTo Errores
        conexionppal()
        Sql.CommandText = "Select DOCUMENT, DOC_COMP, [NOW], COMPANY, [NOW ANNUL], [CAUSE ANNUL], [ANNUL], OBSERV, FECHAPAGO, BANK, IsNull(TIP_COMP,'') from [cr_table19] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet.Item(0)
            If Not IsDBNull(recSet(6)) AndAlso recSet(6) = "S" Then
                Dim msg = recSet(5)
                MsgBox(aviso16 & msg, MsgBoxStyle.Exclamation, "CalvaTo")
            End If
            Lb_3.Text = Format(recSet(2), "yyyy/MM/dd")
            TB_10.Text = recSet(7)
            fecha_pago = recSet(8)
            TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            CB_30.Text = Trim(Mid(recSet(9), 6, 14))

            If Not IsDBNull(recSet(10)) Then
                ' The header query already turns a NULL TIP_COMP into "" with IsNull, so this test
                ' never triggers for that column.
                Lb_15.Text = recSet(10)
            End If
            recSet.Close()

            rLbx_1.Items.Clear()

            Sql.CommandText = "Select B8.DOCUMENT, B8.COMPANY, B8.COMPRA, B8.VR_1, B8.VR_2, B8.VR_3, B8.VR_4, B8.VR_5 from [cr_table19] A8, [cr_table19det] B8 WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.DOC_COMP = @camp1 AND A8.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "" & codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' Only the first detail line is used. Any further lines of the same document are
            ' ignored.
            If recSet.HasRows Then
                recSet.Read()

                ant_select = recSet(2)
                TB_5.Text = FormatNumber(recSet(3), 2)
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If Not TextBox52.Text = "" Then
            call_Detalles()
        End If
        ant_select = ""

        Exit Sub
Errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
