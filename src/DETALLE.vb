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
    Public saldo_inv As Double
    Public fechaini As Date
    Public fechafin As Date

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf DETALLE_Load
    End Sub

    Private Sub DETALLE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The designer sets KeyPreview, so Alt+Q reaches the form even while the grid has focus.
        If e.KeyData = (Keys.Alt Or Keys.Q) Then Me.Close()

    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        Dim SUM As Double = 0
        For I = 0 To DataGridView1.SelectedCells.Count - 1
            If IsNumeric(DataGridView1.SelectedCells(I).EditedFormattedValue) Then
                ' IsNumeric guards this implicit string-to-Double conversion, which follows the
                ' current culture.
                SUM += DataGridView1.SelectedCells(I).EditedFormattedValue.ToString
            Else
                SUM += 0
            End If


            ' With no cells selected the loop never runs, so the label keeps its previous text.
            Lb_9.Text = "SUMA: " & FormatNumber(SUM, 2).ToString
        Next
    End Sub

    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick
        Dim col As Integer = DataGridView1.CurrentCell.ColumnIndex
        Dim name_col = DataGridView1.Columns(col).HeaderText
        Dim row As Integer = DataGridView1.CurrentCell.RowIndex
        Dim strFormName As String = DataGridView1.Item(0, row).Value.ToString
        ' Rows are expected to carry the record type in column 0 and an integer id in column 1.
        Dim intFormID As Integer = CInt(DataGridView1.Item(1, row).Value.ToString)

        ' Option Compare Text makes these comparisons case-insensitive, so "compra" or "Purchase"
        ' also opens the window.
        If strFormName = "COMPRA" Or strFormName = "PURCHASE" Then
            PEDIDO.Close()
            PEDIDO.Text = strFormName & "S  " & empresa
            PEDIDO.nameform = "COMPRA"
            PEDIDO.from_detalles = intFormID
            PEDIDO.Show()
        End If



    End Sub

    Private Sub DETALLE_Load(sender As Object, e As EventArgs)
        Throw New NotImplementedException("issue 11 (reports): DETALLE_Load")
    End Sub

End Class
