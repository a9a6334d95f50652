' Runs one of several queries, picked by nameKardex, fills the grid with the result and, for the
' stock, cash and account reports, writes a running balance into the SALDO column. The caller
' fills the public fields before showing the form, because the Load handler wired in the
' constructor reads them. Selecting cells totals them into a label, and double-clicking a purchase
' row opens PEDIDO on that document. Option Compare Text makes every string equality here
' case-insensitive, including the nameKardex and form-name tests.
Option Compare Text
Public Class DETALLE
    Public codigoinv As String
    Public nameProduct As String
    Public inv_inicial As String
    Public inv_final As String
    Public tittle2 As String
    Public unionall1 As String
    Public unionall0 As String
    Public unionall2 As String
    Public orderbyfin As String
    Public cfechaini As String
    Public cfechafin As String
    Public saldo As String
    Public querypp As String
    Public nameKardex As String
    Public BancoSelect As String
    Public deuda As String
    Public proceso As Integer
    Public colsal As Integer
    Public colent As Integer
    Public imei_tracking As String
    ''' <summary>
    ''' Running balance. Load resets it to 0 and seeds it from inv_inicial only in the KARDEXINVPTO
    ''' and KARDEXFLUJOCAJA branches.
    ''' </summary>
    Public saldo_inv As Double
    Public fechaini As Date
    Public fechafin As Date

    Public Sub New()
        InitializeComponent()
        ' The Load handler is attached here instead of with Handles, so it runs when the form is
        ' first shown, after the caller has set the fields.
        AddHandler Me.Load, AddressOf DETALLE_Load
    End Sub

    Private Sub DETALLE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyData must equal exactly Alt plus Q, so Ctrl+Alt+Q or Shift+Alt+Q do not close the
        ' form.
        If e.KeyData = (Keys.Alt Or Keys.Q) Then Me.Close()

    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        Dim SUM As Double = 0
        For I = 0 To DataGridView1.SelectedCells.Count - 1
            ' The test uses the cell's displayed text, and the add converts that text back to
            ' Double, so the total follows what the grid shows rather than the raw values.
            If IsNumeric(DataGridView1.SelectedCells(I).EditedFormattedValue) Then
                SUM += DataGridView1.SelectedCells(I).EditedFormattedValue.ToString
            Else
                SUM += 0
            End If


        Next
        ' With no cells selected the loop never runs, so the label shows zero.
        Lb_9.Text = "SUMA: " & FormatNumber(SUM, 2).ToString
    End Sub

    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick
        If DataGridView1.CurrentCell Is Nothing Then Exit Sub
        Dim col As Integer = DataGridView1.CurrentCell.ColumnIndex
        Dim name_col = DataGridView1.Columns(col).HeaderText
        Dim row As Integer = DataGridView1.CurrentCell.RowIndex
        ' Column 0 holds the document kind and column 1 its number. A row whose number is blank or
        ' not an Integer is ignored.
        Dim strFormName As String = Convert.ToString(DataGridView1.Item(0, row).Value)
        Dim intFormID As Integer
        If Not Integer.TryParse(Convert.ToString(DataGridView1.Item(1, row).Value), intFormID) Then Exit Sub

        ' Under Option Compare Text, "compra" or "Purchase" also match.
        If strFormName = "COMPRA" Or strFormName = "PURCHASE" Then
            ' Closing first means PEDIDO loads again with the nameform and from_detalles values
            ' set below, instead of keeping an already open document.
            PEDIDO.Close()
            PEDIDO.Text = strFormName & "S  " & empresa
            PEDIDO.nameform = "COMPRA"
            PEDIDO.from_detalles = intFormID
            PEDIDO.Show()
        End If



    End Sub

    ''' <summary>
    ''' Loads the drill-down REPORTES asked for: nameKardex names it, codigoinv is the product,
    ''' cash box or bank, client or supplier clicked, cfechaini and cfechafin the report's dates.
    ''' Column 0 is the kind of document and column 1 its number, which the double-click opens.
    ''' Where colent and colsal are set, SALDO runs from the opening balance (inv_inicial for the
    ''' stock and cash kardex, 0 for the accounts).
    ''' </summary>
    Private Sub DETALLE_Load(sender As Object, e As EventArgs)
        ' Any failure jumps to errores, including CDbl on a non-numeric inv_inicial or a failed
        ' query. The grid then keeps whatever source it had before.
        On Error GoTo errores
        Me.Text = "DETALLE " & nameKardex & ": " & codigoinv & " " & nameProduct
        ' An empty or unparseable date falls back to today.
        fechaini = If(IsDate(cfechaini), CDate(cfechaini), Date.Today)
        fechafin = If(IsDate(cfechafin), CDate(cfechafin), Date.Today)
        colent = -1
        colsal = -1
        saldo_inv = 0
        conexionppal()
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa)
        Sql.Parameters.AddWithValue("@codigo", codigoinv)
        Sql.Parameters.AddWithValue("@ini", Format(fechaini, "yyyyMMdd"))
        ' @fin is the day after fechafin, so the "< @fin" tests keep the whole last day. For
        ' example, an end date of the 10th sends the 11th, and movements timed during the 10th
        ' still pass.
        Sql.Parameters.AddWithValue("@fin", Format(fechafin.AddDays(1), "yyyyMMdd"))
        If nameKardex = "KARDEXINVPTO" Then
            Sql.CommandText = "Select V1.MVTO AS MOVIMIENTO, V1.DOC_COMP AS DOCUMENTO, V1.[NOW] AS FECHA, CASE WHEN V1.CANT > 0 THEN V1.CANT ELSE 0 END AS ENTRADA, CASE WHEN V1.CANT < 0 THEN 0 - V1.CANT ELSE 0 END AS SALIDA, V1.PRECIO, CAST(0 AS FLOAT) AS SALDO " &
                "FROM cr_view1 V1 WHERE V1.COMPANY = @empresa AND V1.PTO = @empresa + @codigo AND V1.[NOW] >= @ini AND V1.[NOW] < @fin ORDER BY V1.[NOW]"
            colent = 3
            colsal = 4
            saldo_inv = CDbl(inv_inicial)
        ElseIf nameKardex = "KARDEXINVPTOIMEI" Then
            ' The serials bought of the product that no invoice has sold.
            Sql.CommandText = "Select 'COMPRA' AS MOVIMIENTO, A16.DOC_COMP AS DOCUMENTO, A16.[NOW] AS FECHA, B16.CODE1 AS IMEI FROM cr_table16det2 B16, cr_table16 A16 " &
                "WHERE A16.COMPANY = B16.COMPANY AND A16.DOC_COMP = B16.DOC_COMP AND A16.TIPO = 'C' AND ISNULL(A16.ANNUL, '') <> 'S' AND B16.COMPANY = @empresa AND B16.PTO = @codigo " &
                "AND NOT EXISTS (SELECT 1 FROM cr_table7det B7, cr_table7 A7 WHERE A7.DOCUMENT = B7.DOCUMENT AND A7.COMPANY = B16.COMPANY AND ISNULL(A7.ANNUL, '') <> 'S' AND B7.DATO2 = B16.CODE1) ORDER BY B16.CODE1"
        ElseIf nameKardex = av_334 Then
            ' Only this branch replaces @codigo, sending imei_tracking instead of codigoinv. The
            ' query result decides the columns, and colent stays -1, so no balance is computed.
            Sql.Parameters("@codigo").Value = imei_tracking
            Sql.CommandText = "exec spProcedimiento88 @empresa, @codigo"
        ElseIf nameKardex = "KARDEXFLUJOCAJA" Then
            Sql.CommandText = "Select V.TIPO AS MOVIMIENTO, V.DOC_COMP AS DOCUMENTO, V.FECHA, V.ENTRADA, V.SALIDA, CAST(0 AS FLOAT) AS SALDO FROM cr_view_caja V " &
                "WHERE V.COMPANY = @empresa AND V.BANK = @codigo AND V.FECHA >= @ini AND V.FECHA < @fin ORDER BY V.FECHA, V.DOC_COMP"
            colent = 3
            colsal = 4
            saldo_inv = CDbl(inv_inicial)
        ElseIf nameKardex = "CUENTAS X COBRAR" Then
            ' The client's invoices on credit, less collections and credit notes (as PEDIDO counts).
            Sql.CommandText = "Select 'FACTURA' AS MOVIMIENTO, A7.DOC_COMP AS DOCUMENTO, A7.FECHA_FRA AS FECHA, A7.TOTAL_FACT AS VALOR, " &
                "ISNULL((SELECT SUM(B8.VR_1 + B8.VR_2 + B8.VR_3 + B8.VR_4 + B8.VR_5) FROM cr_table8 A8, cr_table8det B8 WHERE B8.DOCUMENT = A8.DOCUMENT AND ISNULL(A8.ANNUL, '') <> 'S' AND B8.COMPANY = A7.COMPANY AND B8.FACTURA = A7.DOC_COMP), 0) " &
                "+ ISNULL((SELECT SUM(B9.VR_1 * B9.VR_5 * (1 + ISNULL(B9.IVA_PTO, 0) / 100)) FROM cr_table9 A9, cr_table9det B9 WHERE B9.DOCUMENT = A9.DOCUMENT AND ISNULL(A9.ANNUL, '') <> 'S' AND B9.COMPANY = A7.COMPANY AND B9.FACTURA = A7.DOC_COMP), 0) AS ABONOS, CAST(0 AS FLOAT) AS SALDO " &
                "FROM cr_table7 A7 WHERE A7.COMPANY = @empresa AND A7.CLIENTE = @codigo AND A7.FORMA_PAGO > 0 AND ISNULL(A7.ANNUL, '') <> 'S' ORDER BY A7.FECHA_FRA, A7.DOC_COMP"
            ' Account reports leave saldo_inv at the 0 set above, so SALDO accumulates VALOR minus
            ' what has been paid against each document.
            colent = 3
            colsal = 4
        ElseIf nameKardex = "CUENTAS X PAGAR" Then
            ' The supplier's purchases on credit, less the payments made to them and the purchases'
            ' debit notes with their VAT (as PAGO counts).
            Sql.CommandText = "Select 'COMPRA' AS MOVIMIENTO, A16.DOC_COMP AS DOCUMENTO, ISNULL(A16.FECHA_M, A16.[NOW]) AS FECHA, A16.VAL_TOTAL AS VALOR, " &
                "ISNULL((SELECT SUM(B19.VR_1 + B19.VR_2 + B19.VR_3 + B19.VR_4 + B19.VR_5) FROM cr_table19 A19, cr_table19det B19 WHERE B19.DOCUMENT = A19.DOCUMENT AND ISNULL(A19.ANNUL, '') <> 'S' AND A19.COMPANY = A16.COMPANY AND B19.COMPRA = A16.DOC_COMP), 0) " &
                "+ ISNULL((SELECT SUM(B17.PRECIO * B17.CANT * (1 + ISNULL(A17.IVA, 0) / 100)) FROM cr_table17 A17, cr_table17det B17 WHERE B17.DOCUMENT = A17.DOCUMENT AND ISNULL(A17.ANNUL, '') <> 'S' AND B17.COMPANY = A16.COMPANY AND B17.COMPRA = CAST(A16.DOC_COMP AS VARCHAR(20))), 0) AS PAGOS, CAST(0 AS FLOAT) AS SALDO " &
                "FROM cr_table16 A16 WHERE A16.COMPANY = @empresa AND A16.PROVEEDOR = @codigo AND A16.TIPO = 'C' AND A16.FORMA_PAGO > 0 AND ISNULL(A16.ANNUL, '') <> 'S' ORDER BY A16.DOC_COMP"
            colent = 3
            colsal = 4
        End If
        ' Sql and datConnection are not declared in this class, so the command is pointed at the
        ' main connection only after the text is chosen.
        Sql.Connection = datConnection
        Dim tabla As New DataTable
        Dim da As New SqlClient.SqlDataAdapter(Sql)
        da.Fill(tabla)
        ' Clearing the parameters and closing the connection straight after the fill leaves the
        ' shared command empty for its next user.
        Sql.Parameters.Clear()
        datConnection.Close()
        ' colent stays -1 for the IMEI branches and for an unmatched nameKardex, which skips the
        ' balance loop.
        If colent >= 0 Then
            For Each fila As DataRow In tabla.Rows
                ' Rows arrive already in the query's ORDER BY, so the balance is cumulative in
                ' that order. For example, an opening 10 with ENTRADA 5 gives 15, and a next row
                ' with SALIDA 3 gives 12.
                saldo_inv = saldo_inv + fila(colent) - fila(colsal)
                fila("SALDO") = saldo_inv
            Next
        End If
        DataGridView1.DataSource = tabla
        Exit Sub
errores:
        Sql.Parameters.Clear()
        ' The state check avoids closing a connection that the failure left unopened.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
