' Loads a saved document into the form from SQL Server, using the number typed in TextBox52 and
' the current company code codempresa. Each Sub follows the same pattern on shared objects. It
' opens datConnection through conexionppal, runs a parameterized query on the shared Sql command,
' and reads the results through the shared recSet reader. It then fills the header controls,
' rebuilds rLbx_2 row by row, and closes the reader and the connection. Afterwards some Subs hand
' off to calcpaque, and call_O_compra also to call_Detalles. Option Compare Text makes comparisons
' such as the annulment flag test against "S" case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Security.Cryptography

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Joins the cr_table8det_cr detail rows to their cr_table8 header, and to the cr_table2 row
    ''' whose APTO equals the header's NIT_CLIENT in the same company. Each detail row becomes one
    ''' row in rLbx_2.
    ''' </summary>
    Private Sub call_cruce_cl()
        On Error GoTo error1
        Call conexionppal()
        Sql.CommandText = "Select C8.DOCUMENT, C8.COMPANY, C8.FACTURA, C8.TIP_CONS, C8.VR_1, C8.USUARIO, C8.[NOW], C8.[USER MODIFIC], " &
                          "C8.[NOW MODIFI], C8.[NOW ANNUL], C8.[CAUSE ANNUL], C8.[ANNUL], A8.[NIT_CLIENT], A2.NAME from [" & "cr_table8det_cr" &
                          "] C8, [" & "cr_table8" & "] A8, [" & "cr_table2" & "] A2 WHERE A8.DOCUMENT = C8.DOCUMENT AND A8.DOCUMENT = @camp1 AND A8.[NIT_CLIENT]" &
                          " = A2.APTO AND A8.COMPANY = A2.COMPANY AND C8.COMPANY = @camp2"

        ' The shared command may still hold parameters from an earlier query, which is why they
        ' are cleared as soon as the reader is open. The next query that reuses Sql then starts
        ' with an empty collection.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' The lists are cleared only when the document exists. If it is not found, the old rows
        ' stay on screen, av_97 is shown, and TextBox52 is emptied, which later stops calcpaque
        ' from running.
        If recSet.HasRows Then
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            If recSet.HasRows Then
                Do While recSet.Read
                    ' Column 11 is the ANNUL flag and column 10 its cause. The check runs for
                    ' every detail row, so an annulled document with three rows shows the warning
                    ' three times.
                    If Not IsDBNull(recSet.Item(11)) Then
                        If recSet.Item(11) = "S" Then
                            Dim av_01 = recSet.Item(10)
                            MsgBox(aviso16 & av_01, MsgBoxStyle.Exclamation, "CalvaTo")
                        End If
                    End If
                    ' These header controls are reassigned on every row, so the values from the
                    ' last row read are the ones left on screen. A DBNull in NIT_CLIENT or NAME
                    ' cannot convert to text and jumps to error1.
                    Lb_3.Text = Format(recSet.Item(6), "yyyy/MM/dd")
                    Lb_15.Text = recSet.Item(12)
                    TB_14.Text = recSet.Item(13)
                    ' The row number is the current count plus one, so the first row is "1" and
                    ' the second "2".
                    Dim item As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                    item.SubItems.Add(recSet.Item(2))
                    item.SubItems.Add(recSet.Item(3))
                    val3 = recSet.Item(4)
                    ' A digit count of -1 tells FormatNumber to use the regional default number of
                    ' decimals. The columns end up as FACTURA, TIP_CONS, VR_1, DOCUMENT.
                    item.SubItems.Add(FormatNumber(val3, -1))

                    item.SubItems.Add(recSet.Item(0))
                    rLbx_2.Items.Add(item)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        ' TextBox52 is empty here only when no rows were found, so calcpaque runs only after a
        ' successful load.
        If TextBox52.Text = "" Then Exit Sub
        Call calcpaque()
        Exit Sub
' Any run-time error above lands here. The handler releases the shared parameters, reader and
' connection so later queries can reuse them, then shows the error text.
error1:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Same flow as call_cruce_cl, over cr_table19det_cr and its cr_table19 header. Each detail
    ''' row's COMPRA and TIPO are matched to a cr_table16 row to fetch its FACTURA.
    ''' </summary>
    Private Sub call_cruce_pv()
        On Error GoTo error1
        Call conexionppal()
        ' SubString in T-SQL is 1-based, so TIP_COMP is compared with A12.DOCUMENT from its sixth
        ' character onward, up to 25 characters. For a DOCUMENT of "ABCDE777" the compared part is
        ' "777".
        Sql.CommandText = "Select C19.DOCUMENT, C19.COMPANY, C19.COMPRA, A16.FACTURA, C19.VR_1, C19.USUARIO, C19.[NOW], C19.[USER MODIFIC], 
	        C19.[NOW MODIFI], C19.[NOW ANNUL], C19.[CAUSE ANNUL], C19.[ANNUL], A19.[TIP_COMP], A12.[NAME], C19.TIPO
	        from [" & "cr_table19det_cr" & "] C19, [" & "cr_table19" & "] A19, [" & "cr_table12" & "] A12, [" & "cr_table16" & "] A16 WHERE A19.DOCUMENT = C19.DOCUMENT AND A16.COMPANY = C19.COMPANY 
	        AND A16.DOC_COMP = C19.COMPRA AND A19.DOCUMENT = @camp1 AND A19.[TIP_COMP] = SubString(A12.DOCUMENT,6,25) AND A19.COMPANY = A12.COMPANY AND C19.COMPANY =@camp2 AND A16.TIPO = C19.TIPO"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            If recSet.HasRows Then
                Do While recSet.Read
                    If Not IsDBNull(recSet.Item(11)) Then
                        If recSet.Item(11) = "S" Then
                            Dim av_01 = recSet.Item(10)
                            MsgBox(aviso16 & av_01, MsgBoxStyle.Exclamation, "CalvaTo")
                        End If
                    End If
                    Lb_3.Text = Format(recSet.Item(6), "yyyy/MM/dd")
                    ' Lb_15 receives TIP_COMP and TB_14 the cr_table12 NAME.
                    Lb_15.Text = recSet.Item(12)
                    TB_14.Text = recSet.Item(13)
                    Dim item As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                    item.SubItems.Add(recSet.Item(2))
                    item.SubItems.Add(recSet.Item(3))
                    val3 = recSet.Item(4)
                    item.SubItems.Add(FormatNumber(val3, -1))
                    item.SubItems.Add(recSet.Item(0))
                    ' Unlike the call_cruce_cl rows, these carry a sixth column holding the detail
                    ' TIPO.
                    item.SubItems.Add(recSet.Item(14))
                    rLbx_2.Items.Add(item)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        If TextBox52.Text = "" Then Exit Sub
        Call calcpaque()
        Exit Sub
error1:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Loads an adjustment from cr_table18 in two passes. The first row of Select * fills the
    ''' header, then a second query lists its products.
    ''' </summary>
    Private Sub call_ajuste()
        On Error GoTo error1
        Call conexionppal()
        Sql.CommandText = "Select * from [" & "cr_table18" & "] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            ' Select * is read by position: 5 is the annulment flag, 4 its cause, and 2 the date.
            ' Column 7 goes to TB_10 and column 18 to CB_45. Reordering the table's columns would
            ' shift these indexes.
            If Not IsDBNull(recSet.Item(5)) Then
                If recSet.Item(5) = "S" Then
                    Dim av_01 = recSet.Item(4)
                    MsgBox(aviso16 & av_01, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            TB_10.Text = recSet.Item(7)
            If Not IsDBNull(recSet.Item(18)) Then CB_45.Text = recSet.Item(18)
            ' The reader must be closed before Sql and recSet run a second query, because the
            ' connection holds one open reader at a time.
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' Products are matched to cr_table5 by DOCUMENT from its sixth character, up to 15
            ' characters. A null ORDENPTOS sorts as 0, ahead of rows with a positive order.
            Sql.CommandText = "Select A18.PTO, A18.COMPRA, A18.CANT, A5.DESCR from [" & "cr_table18" & "] A18, [" & "cr_table5" & "] A5 WHERE SUBSTRING(A5.DOCUMENT,6,15) = A18.PTO AND A18.DOC_COMP = @camp1 AND A18.COMPANY =  @camp2 AND A18.COMPANY = A5.COMPANY ORDER BY ISNULL(A18.ORDENPTOS,0) ASC"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read
                    Dim item As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                    item.SubItems.Add(recSet.Item(0))
                    item.SubItems.Add(recSet.Item(3))
                    val3 = recSet.Item(1)
                    item.SubItems.Add(FormatNumber(val3, -1))
                    val5 = recSet.Item(2)
                    ' COMPRA uses regional default decimals and CANT always shows two. This Sub
                    ' does not call calcpaque.
                    item.SubItems.Add(FormatNumber(val5, 2))
                    rLbx_2.Items.Add(item)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
error1:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Loads a transfer from cr_table20 with the same two-pass approach as call_ajuste. The product
    ''' list is not given an explicit order.
    ''' </summary>
    Private Sub call_trasl()
        On Error GoTo error1
        Call conexionppal()
        Sql.CommandText = "Select * from [" & "cr_table20" & "] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(11)) Then
                If recSet.Item(11) = "S" Then
                    Dim av_01 = recSet.Item(10)
                    MsgBox(aviso16 & av_01, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            ' Columns 7 and 6 are copied only when present, so a null leaves CB_31 or CB_45 as it
            ' was. Column 8 has no null check, so a null date goes to error1.
            If Not IsDBNull(recSet.Item(7)) Then CB_31.Text = recSet.Item(7)
            If Not IsDBNull(recSet.Item(6)) Then CB_45.Text = recSet.Item(6)
            fecha_pago = recSet.Item(8)
            ' This date uses dashes, while Lb_3 uses slashes.
            TB_4.Text = Format(fecha_pago, "yyyy-MM-dd")
            TB_10.Text = recSet.Item(12)
            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            Sql.CommandText = "Select A20.PTO, A20.CANT, A5.DESCR from [" & "cr_table20" & "] A20, [" & "cr_table5" & "] A5 WHERE SUBSTRING(A5.DOCUMENT,6,15) = A20.PTO AND A20.DOC_COMP = @camp1 AND A20.COMPANY =  @camp2 AND A20.COMPANY = A5.COMPANY"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read
                    Dim item As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                    item.SubItems.Add(recSet.Item(0))
                    item.SubItems.Add(recSet.Item(2))
                    val5 = recSet.Item(1)
                    ' Each row shows PTO, the cr_table5 DESCR, and CANT with two decimals.
                    item.SubItems.Add(FormatNumber(val5, 2))
                    rLbx_2.Items.Add(item)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
error1:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Loads a purchase order header from cr_table29 and its lines from cr_table29det. It then
    ''' always runs call_Detalles and calcpaque, even when the document was not found.
    ''' </summary>
    Private Sub call_O_compra()
        On Error GoTo error1
        Call conexionppal()
        Sql.CommandText = "Select * from [" & "cr_table29" & "] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            If Not IsDBNull(recSet.Item(8)) Then
                If recSet.Item(8) = "S" Then
                    Dim av_01 = recSet.Item(7)
                    MsgBox(aviso16 & av_01, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If
            ' Column 0 is kept in consec_id for later use by other members of the form.
            consec_id = recSet.Item(0)
            Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            Lb_12.Text = recSet.Item(4)
            CB_31.Text = recSet.Item(6)
            TB_10.Text = recSet.Item(9)

            ' A missing VAT percentage is treated as 0, so TB_7 shows 0 formatted with two
            ' decimals.
            If Not IsDBNull(recSet.Item(10)) Then
                porc_iva = recSet.Item(10)
            Else
                porc_iva = 0
            End If
            TB_7.Text = FormatNumber(porc_iva, 2)

            ' When column 11 is null, rte_fte becomes 0 but TB_36 keeps whatever text it already
            ' had.
            If Not IsDBNull(recSet.Item(11)) Then
                rte_fte = recSet.Item(11)
                TB_36.Text = FormatNumber(rte_fte, 2)
            Else
                rte_fte = 0
            End If

            ' If no payment date is stored, TB_4 falls back to the document date in column 2, and
            ' fecha_pago is left unchanged.
            If Not IsDBNull(recSet.Item(14)) Then
                fecha_pago = recSet.Item(14)
                TB_4.Text = Format(fecha_pago, "yyyy/MM/dd")
            Else
                TB_4.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            End If

            recSet.Close()
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' Header and lines are linked by DOCUMENT. The company filter applies only to the
            ' header.
            Sql.CommandText = "Select B29.PTO, B29.CANT, B29.PRECIO, B29.DESCR from [" & "cr_table29" & "] A29, [" & "cr_table29det" & "] B29 WHERE A29.DOCUMENT = B29.DOCUMENT AND A29.DOC_COMP = @camp1 AND A29.COMPANY =  @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read
                    Dim item As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                    item.SubItems.Add(recSet.Item(0))
                    ' codeProd is overwritten on each row, so after the loop it holds the last
                    ' line's PTO.
                    codeProd = recSet.Item(0)
                    item.SubItems.Add(recSet.Item(3))	'DESCRIPCIÓN PRODUCTO
                    val4 = recSet.Item(1)
                    val5 = recSet.Item(2)
                    item.SubItems.Add(FormatNumber(val4, 2))
                    item.SubItems.Add(FormatNumber(val5, 2))
                    ' When tipo_ico is "A", the total column repeats the price. Otherwise it is
                    ' quantity times price, so 3 units at 1500 give 4500 with two decimals in the
                    ' regional format.
                    If tipo_ico = "A" Then
                        item.SubItems.Add(FormatNumber(val5, 2))
                    Else
                        item.SubItems.Add(FormatNumber(val4 * val5, 2))
                    End If
                    ' Two more columns are added, a blank one and a zero amount, so these rows
                    ' have seven subitems.
                    item.SubItems.Add("")
                    item.SubItems.Add(FormatNumber(0, 2))
                    rLbx_2.Items.Add(item)
                Loop
            End If
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        Call call_Detalles()
        Call calcpaque()
        Exit Sub
error1:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
