' Loads saved records into the PEDIDO form. Each loader finds a header by the DOC_COMP typed in
' TextBox52 within the company codempresa, copies its fields into labels, text boxes and combo
' boxes, and fills a ListView with its detail rows numbered from 1. Every query reuses the shared
' Sql command, recSet reader and datConnection. Parameters are cleared right after each
' ExecuteReader, and each reader is closed before the next query. Once a header is found, the
' loaders call llamardatos, which writes the party's name into TB_14 using the key just stored in
' Lb_12 or CodCliente, and then calcpaque. When nothing matches, TextBox52 is emptied and both
' calls are skipped; Option Compare Text makes the nameform tests and "S" flag checks ignore case.
Option Compare Text

Imports System.Runtime.CompilerServices
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.ToolStripItem
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports System.Drawing


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

#Region "VARIABLES"

#End Region

#Region "AJUSTE CREDITO A PROVEEDOR"
    ''' <summary>
    ''' Fills rLbx_2 with the cr_table5det rows whose DOCUMENT is the company code followed by the
    ''' code in Lb_12, one item per row: a running number, DOCUMENT2 with its first five characters
    ''' skipped, the matching cr_table5 description, and VALOR1 with two decimals. Any error jumps
    ''' to label 80.
    ''' </summary>
    Private Sub call_asigNov()
        On Error GoTo 80

        Dim it4 As ListViewItem
        rLbx_2.Items.Clear()

        conexionppal()
        Sql.CommandText = "Select SUBSTRING(B5.DOCUMENT2, 6,10), A5.DESCR, B5.VALOR1 from [cr_table5] A5, [cr_table5det] B5 WHERE A5.DOCUMENT = B5.DOCUMENT2 AND B5.DOCUMENT = @camp1 AND B5.COMPANY = @camp2"
        ' The key is codempresa joined directly to Lb_12's text with no separator, so company ABC
        ' and code 77 look up ABC77.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Me.Lb_12.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Clearing the parameters as soon as the reader exists means the next query on the shared
        ' command starts with an empty parameter list.
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            While recSet.Read = True
                ' Items.Count + 1 numbers the rows from 1 in reading order, and numbering restarts
                ' on each call because the list was cleared first.
                it4 = New ListViewItem(rLbx_2.Items.Count + 1)
                it4.SubItems.Add(Trim(recSet.Item(0)))
                it4.SubItems.Add(recSet.Item(1))
                it4.SubItems.Add(FormatNumber(recSet.Item(2), 2))
                rLbx_2.Items.Add(it4)
            End While
        End If

        recSet.Close()
        datConnection.Close()

        Exit Sub
80:
        ' The parameters are cleared here as well, because a failure inside ExecuteReader skips
        ' the Clear above; the reader and connection are closed only if they are still open.
        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)

    End Sub

#End Region

#Region "TRAER NOMBRE DEL TERCERO"
    ''' <summary>
    ''' Writes into TB_14 the name linked to the current document, choosing the table by nameform.
    ''' If no row is found, TB_14 keeps its old text. With no handler of its own, a failure is
    ''' raised to the calling procedure's On Error handler.
    ''' </summary>
    Private Sub llamardatos()
        If nameform = "ASIGNNOV" Then
            conexionppal()
            Sql.CommandText = "Select DESCR from [cr_table5] WHERE DOCUMENT = @camp1"
            ' Callers must set Lb_12 first; call_ajuste_NE and call_notad_e do so from the header
            ' they have just read.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Me.Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                Me.TB_14.Text = recSet.Item(0)
            End If
            recSet.Close()
        ElseIf nameform = "GASTO" Then
            conexionppal()
            Sql.CommandText = "Select DESCR from [cr_table11] WHERE DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Me.Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                Me.TB_14.Text = recSet().Item(0)
            End If
            recSet.Close()
        ElseIf nameform = "ND" Or nameform = "AJUSTE_ANE" Then
            conexionppal()
            Sql.CommandText = "Select [NAME] from [cr_table12] WHERE DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Me.Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                Me.TB_14.Text = recSet.Item(0)
            End If
            recSet.Close()
        ElseIf nameform = "NC" Or nameform = "NDE" Then
            conexionppal()
            Sql.CommandText = "Select [NAME] from [cr_table2] WHERE DOCUMENT = @camp1"
            ' NC and NDE build the key from CodCliente with an underscore between company and
            ' client, unlike the other branches, which use Lb_12 with no separator.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & "_" & CodCliente
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                Me.TB_14.Text = recSet.Item(0)
            End If
            recSet.Close()
        End If
        ' This runs for every nameform, including one that matched no branch; closing an already
        ' closed SqlConnection does nothing.
        datConnection.Close()
    End Sub

#End Region

#Region "TRAER INFORMACION PARA AJUSTES DEBIDO A NOMINA"
    '****************LISTAR NOTAS DEBIDO DE COMPENSACION NIENGUN PRODUCTO *******************
    Private Sub call_ajuste_NE()
        ' Loads a payroll adjustment note selected by DOC_COMP (TextBox52), type CB_39 and
        ' company. The header is read first, then its cr_table17det3 lines go into rrLbx_5, then
        ' the name lookup and calcpaque run.
        On Error GoTo 40

        conexionppal()
        ' IsNull turns a null ANNUL into an empty string and a null VR_1 into 0, so the "S" test
        ' and the rte_fte assignment below never meet DBNull.
        Sql.CommandText = "Select DOCUMENT, IsNull([CAUSE ANNUL], ''), IsNull([ANNUL], ''), CAST(IsNull([NOW ANNUL], '') AS VARCHAR), FECHA_FRA, IsNull(VR_1, 0), PROVEEDOR, GASTO, TIPO_AJUSTE_NOMINA from [cr_table17] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 AND TIP_CONS = @camp3"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Me.CB_39.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            ' consec_id keeps the header's DOCUMENT, which is the key of the detail query.
            consec_id = recSet.Item(0)

            If recSet.Item(2) = "S" Then
                Dim descr As Object = recSet.Item(1)
                MsgBox(aviso16 & descr & " Date:  " & recSet.Item(4), MsgBoxStyle.Exclamation, "CysaRio")
            End If

            Me.Lb_3.Text = Format(recSet.Item(4), "yyyy/MM/dd")

            Me.rte_fte = recSet.Item(5)
            Me.TB_36.Text = FormatNumber(Me.rte_fte, 2)

            Me.Lb_12.Text = recSet.Item(6)
            Me.TB_1.Text = recSet.Item(7)
            If IsDBNull(recSet.Item(8)) = False Then
                ' TIPO_AJUSTE_NOMINA is stored from 1, while combo indexes start at 0. A stored 2
                ' selects index 1, and a null also selects index 1.
                Me.CB_51.SelectedIndex = recSet.Item(8) - 1
            Else
                Me.CB_51.SelectedIndex = 1
            End If
            ' The header reader has to be closed before the next ExecuteReader on the same
            ' connection, which fails while a reader is still open.
            recSet.Close()

            Dim it4 As ListViewItem

            rrLbx_5.Items.Clear()
            ' Account descriptions come from cr_table11 rows of company NOMIN, whatever codempresa
            ' is. The inner join leaves out any line whose account has no such row.
            ' SUBSTRING(CUENTA,6,26) shows the account without its first five characters.
            Sql.CommandText = "Select C.[DOCUMENT], C.[COMPANY], C.[FACTURA], SUBSTRING(C.[CUENTA],6,26), C.VR_1, C.OBSEERV, C.CANTIDAD, " & _
                                    " C.VR_UND, C.PORCENT, C.FECHA_HORA_INI, C.FECHA_HORA_FIN, A11.DESCR from [cr_table17det3] C, [cr_table11] A11 " & _
                                    "WHERE A11.DOCUMENT = C.CUENTA AND A11.COMPANY = 'NOMIN' AND C.DOCUMENT = @camp1 AND C.COMPANY =  @camp2"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then

                While recSet.Read

                    it4 = New ListViewItem(rrLbx_5.Items.Count + 1)
                    it4.SubItems.Add(recSet.Item(3))
                    it4.SubItems.Add(recSet.Item(11))
                    it4.SubItems.Add(recSet.Item(5))

                    ' val1, val2, val3 and the two dates are form fields, so after the loop they
                    ' hold the values of the last row read.
                    val1 = recSet.Item(8)
                    it4.SubItems.Add(FormatNumber(val1, 2))

                    val2 = recSet.Item(6)
                    it4.SubItems.Add(FormatNumber(val2, 2))

                    val3 = recSet.Item(7)
                    it4.SubItems.Add(FormatNumber(val3, 2))

                    ' The line total is unit value times quantity: 8 units at 12,500 give
                    ' 100,000.00.
                    it4.SubItems.Add(FormatNumber(val3 * val2, 2))

                    fecha_ini_nom = recSet.Item(9)
                    it4.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))

                    fecha_fin_nom = recSet.Item(10)
                    it4.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))
                    rrLbx_5.Items.Add(it4)
                End While
            End If

        Else
            MsgBox(av_97)
            Me.TextBox52.Text = ""
        End If

        ' This closes the detail reader when a header was found, or the header reader when none
        ' was.
        recSet.Close()
        datConnection.Close()

        ' An emptied TextBox52 marks the not-found case, so the name lookup and calcpaque run only
        ' after a header was loaded.
        If Me.TextBox52.Text = "" Then
            Exit Sub
        Else
            llamardatos()
            calcpaque()
        End If

        Exit Sub
40:
        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub

#End Region

#Region "CARGAR NOTAS DEBITO ORIGINAL"

    ''' <summary>
    ''' Loads a debit note from cr_table17 by DOC_COMP and company, without the type filter that
    ''' call_ajuste_NE uses. Its product lines go into rLbx_2, then call_nd runs with bandera set,
    ''' followed by llamardatos and calcpaque.
    ''' </summary>
    Private Sub call_notad()
        On Error GoTo 70

        conexionppal()
        ' Select * is read by position: 0 as DOCUMENT, 2 as the date, 4 as the annul cause, 5 as
        ' the annul flag and 7 into TB_10. These indexes therefore depend on the table's column
        ' order.
        Sql.CommandText = "Select * from [cr_table17] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet.Item(0)

            ' The DBNull test comes first because comparing DBNull with "S" raises an error, which
            ' would jump to the handler.
            If Not IsDBNull(recSet.Item(5)) Then
                If recSet.Item(5) = "S" Then
                    Dim descr As Object = recSet.Item(4)
                    MsgBox(aviso16 & descr, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            Me.Lb_3.Text = Format(recSet.Item(2), "yyyy/MM/dd")
            Me.TB_10.Text = recSet.Item(7)

            recSet.Close()

            Dim it4 As ListViewItem

            rLbx_2.Items.Clear()

            ' These detail lines are fetched by consec_id, the header read above, as other
            ' headers of the company may share its DOC_COMP.
            Sql.CommandText = "Select B17.[DOCUMENT],B17.[COMPANY],B17.[COMPRA],B17.[PTO],B17.[PRECIO],B17.[CANT],B17.[VR_3], " & _
                              " A5.DESCR, A17.[TOTAL_ND], A17.[IVA],A17.[VR_1],A17.[VR_2] from [cr_table17] A17, [cr_table17det] B17, [cr_table5] A5 WHERE A17.DOCUMENT = B17.DOCUMENT AND A5.DOCUMENT = B17.PTO AND A17.DOCUMENT = @camp1 AND A17.COMPANY =  @camp2"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then

                While recSet.Read

                    it4 = New ListViewItem(rLbx_2.Items.Count + 1)
                    it4.SubItems.Add(recSet.Item(2))

                    ' PTO is shown trimmed and without its first five characters; Mid counts from
                    ' 1, so it starts at the sixth character.
                    it4.SubItems.Add(Trim(Mid(recSet.Item(3), 6, 10)))
                    it4.SubItems.Add(recSet.Item(7))
                    it4.SubItems.Add(FormatNumber(recSet.Item(5), 2))
                    it4.SubItems.Add(FormatNumber(recSet.Item(4), 2))
                    rLbx_2.Items.Add(it4)

                    ' IVA, VR_1 and VR_2 come from the header A17, so every detail row writes the
                    ' same percentages again, while TB_1 ends up with the COMPRA of the last row.
                    If Not IsDBNull(recSet.Item(9)) Then
                        porc_iva = recSet.Item(9)
                    Else
                        porc_iva = 0
                    End If
                    TB_7.Text = FormatNumber(porc_iva, 2)
                    TB_1.Text = recSet.Item(2)

                    If Not IsDBNull(recSet.Item(10)) Then
                        Me.rte_fte = recSet.Item(10)
                        Me.TB_36.Text = FormatNumber(Me.rte_fte, 2)
                    Else
                        Me.rte_fte = 0
                        Me.TB_36.Text = FormatNumber(Me.rte_fte, 2)
                    End If

                    If Not IsDBNull(recSet.Item(11)) Then
                        Me.rte_iva = recSet.Item(11)
                        Me.TB_37.Text = rte_iva
                    Else
                        Me.rte_iva = 0
                        Me.TB_37.Text = "0"
                    End If
                End While
            End If

        Else
            MsgBox(av_97)
            Me.TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()

        If Me.TextBox52.Text = "" Then
            Exit Sub
        Else
            ' bandera is True only while call_nd runs and is reset before the name lookup.
            bandera = True
            call_nd()
            bandera = False
            llamardatos()
            calcpaque()
        End If

        Exit Sub
70:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub

#End Region

#Region "PARA EL FORMULARIO NOTA DE ENTRADA"

    'TRAER INFORMACION SOBRE NOTA DE VENTA SELECCIONADA 
    Private Sub call_notad_e()
        ' Loads an entry note from cr_table34 and its lines from cr_table34det into rLbx_2. It
        ' sets the client, bank, payment form, response code and customization, then fetches the
        ' client name and runs calcpaque.
        On Error GoTo 40

        conexionppal()
        ' A null CustomizationID becomes '30', which selects the first entry of CB_57.
        Sql.CommandText = "Select DOCUMENT, [NOW], [CAUSE ANNUL], [ANNUL], OBSERV, BANK, FORMA_PAGO, CLIENTE, RESPONSECODE, Isnull(CustomizationID, '30') from [cr_table34] WHERE DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            consec_id = recSet.Item(0)

            If Not IsDBNull(recSet.Item(3)) Then
                If recSet.Item(3) = "S" Then
                    Dim descr As Object = recSet.Item(2)
                    MsgBox(aviso16 & descr, MsgBoxStyle.Exclamation, "CalvaTo")
                End If
            End If

            Me.Lb_3.Text = Format(recSet.Item(1), "yyyy/MM/dd")
            Me.TB_10.Text = recSet.Item(4)
            ' CB_30 shows 14 characters of BANK starting at the sixth, trimmed, while NumBanco
            ' keeps the full value.
            Me.CB_30.Text = Trim(Mid(recSet.Item(5), 6, 14))
            ' CLIENTE is copied to CodCliente, code_client and Lb_12; llamardatos keys its NC and
            ' NDE lookups on CodCliente.
            CodCliente = recSet.Item(7)
            code_client = CodCliente
            Me.Lb_12.Text = CodCliente

            NumBanco = recSet.Item(5)
            NumForma_pago = recSet.Item(6)

            If IsDBNull(recSet.Item(8)) = False Then
                ' RESPONSECODE is stored from 1, like TIPO_AJUSTE_NOMINA, and a null selects index
                ' 1.
                Me.CB_51.SelectedIndex = recSet.Item(8) - 1
            Else
                Me.CB_51.SelectedIndex = 1
            End If

            custo_ID = recSet.Item(9)

            ' Only 30 and 32 are mapped; any other value leaves CB_57 on its current selection.
            If custo_ID = "30" Then
                Me.CB_57.SelectedIndex = 0
            ElseIf custo_ID = "32" Then
                Me.CB_57.SelectedIndex = 1
            End If


            recSet.Close()

            Dim it4 As ListViewItem

            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()

            ' Unlike call_notad, lines are selected by DOC_COMP rather than consec_id, so lines of
            ' every cr_table34 header of the company with that DOC_COMP are listed.
            Sql.CommandText = "Select B9.DOCUMENT, B9.COMPANY, B9.FACTURA, B9.PTO, B9.VR_1, B9.VR_2, B9.VR_3, B9.VR_4, B9.VR_5, " &
                               "A5.DESCR, A9.[TOTAL_ND], A9.[IVA], IsNull(B9.TIP_CONS,''), IsNull(A5.IVA, 0) from [cr_table34] A9, [cr_table34det] B9, [cr_table5] A5 " &
                               "WHERE A9.DOCUMENT = B9.DOCUMENT AND A5.DOCUMENT = B9.PTO AND A9.DOC_COMP = @camp1 AND A9.COMPANY =  @camp2"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then

                While recSet.Read

                    it4 = New ListViewItem(rLbx_2.Items.Count + 1)
                    it4.SubItems.Add(recSet.Item(2))
                    it4.SubItems.Add(Trim(Mid(recSet.Item(3), 6, 10)))
                    it4.SubItems.Add(recSet.Item(9))
                    ' VR_4 is shown with no decimals, while VR_5 and VR_1 are shown with two.
                    it4.SubItems.Add(FormatNumber(recSet.Item(7), 0))
                    it4.SubItems.Add(FormatNumber(recSet.Item(8), 2))
                    it4.SubItems.Add(FormatNumber(recSet.Item(4), 2))

                    ' The item already holds seven entries (row number plus six subitems), so
                    ' TIP_CONS and the product's VAT rate, which calcpaque reads, are added only when
                    ' the list has an eighth column.
                    If rLbx_2.Columns.Count > 7 Then
                        it4.SubItems.Add(recSet.Item(12))
                        it4.SubItems.Add(recSet.Item(13))
                    End If

                    rLbx_2.Items.Add(it4)

                    If Not IsDBNull(recSet.Item(11)) Then
                        porc_iva = recSet.Item(11)
                    Else
                        porc_iva = 0
                    End If
                    TB_7.Text = FormatNumber(porc_iva, 2)
                    TB_1.Text = recSet.Item(2)

                    ' rte_fte and rte_iva come from the detail columns VR_2 and VR_3, so after the
                    ' loop they hold the last line's values, while porc_iva comes from the header
                    ' IVA.
                    If Not IsDBNull(recSet.Item(5)) Then
                        Me.rte_fte = recSet.Item(5)
                        Me.TB_36.Text = FormatNumber(Me.rte_fte, 2)
                    Else
                        Me.rte_fte = 0
                        Me.TB_36.Text = FormatNumber(Me.rte_fte, 2)
                    End If

                    If Not IsDBNull(recSet.Item(6)) Then
                        Me.rte_iva = recSet.Item(6)
                        Me.TB_37.Text = rte_iva
                    Else
                        Me.rte_iva = 0
                        Me.TB_37.Text = "0"
                    End If
                End While
            End If

        Else
            MsgBox(av_97)
            Me.TextBox52.Text = ""
        End If

        recSet.Close()
        datConnection.Close()

        If Me.TextBox52.Text = "" Then
            Exit Sub
        Else
            llamardatos()
            calcpaque()
        End If

        Exit Sub
40:
        ' This is the same cleanup as the other handlers: parameters are cleared, the reader and
        ' connection are closed only if open, and the error text is shown.
        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub

#End Region

End Class
