' Fills and edits ListViews from SQL Server lookups. Two routines load open balances into rLbx_1
' through stored procedures, one for customer receivables and one for supplier payables. Event
' handlers let the user reprice, delete or save lines in rLbx_2, and load rrLbx_5 rows into edit
' fields. Every database routine shares the form-level Sql command, recSet reader and
' datConnection, so each clears the command's parameters right after executing and closes the
' reader and connection before leaving, including in its error handler. Behaviour branches on the
' nameform string, and Option Compare Text makes that and the other string comparisons
' case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads rows from spConsultaCarteraXCliente for the company and the key in Lb_15 into rLbx_1,
    ''' numbering each new item as the current item count plus one.
    ''' </summary>
    Private Sub Cartera_por_cliente()
        'se consulta la cartera por cliente
        On Error GoTo L0
        conexionppal()
        Sql.CommandText = "exec spConsultaCarteraXCliente @emp, @camp1"
        Sql.Parameters.AddWithValue("@emp", codempresa)
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared as soon as the reader is open, so the shared command starts empty
        ' on its next use.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            Do While recSet.Read
                ' The balance is column 2 minus columns 3 and 4. Only rows whose balance is more
                ' than 1 away from zero, in either direction, and whose code in column 0 is not
                ' "0" are listed. For example, 100 - 60 - 39.5 = 0.5 is skipped, while 100 - 60 -
                ' 30 = 10 shows as 10.00.
                If ((recSet(2) - recSet(3) - recSet(4)) > 1 Or (recSet(2) - recSet(3) - recSet(4)) < -1) And recSet(0) <> "0" Then
                    Dim lvi As New ListViewItem(rLbx_1.Items.Count + 1)
                    lvi.SubItems.Add(recSet(0))
                    lvi.SubItems.Add(recSet(1))
                    lvi.SubItems.Add(FormatNumber(recSet(2), 2))
                    lvi.SubItems.Add(FormatNumber(recSet(3), 2))
                    lvi.SubItems.Add(FormatNumber(recSet(4), 2))
                    lvi.SubItems.Add(FormatNumber(recSet(2) - recSet(3) - recSet(4), 2))
                    lvi.SubItems.Add(recSet(5))
                    rLbx_1.Items.Add(lvi)
                End If
            Loop
        Else
            ' The notice and the clearing of TextBox52 happen only when the procedure returns no
            ' rows at all; rows that are all dropped by the balance test produce no notice.
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
' Reached on a runtime error after the handler is set; the reader and the connection are each
' closed only if still open, so the cleanup works whether the error came before or after
' ExecuteReader.
L0:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub

    ''' <summary>
    ''' Follows the same steps as the customer routine but calls spProcedimiento2 and emits eight
    ''' subitems in a different column order.
    ''' </summary>
    Private Sub CxP_proveedor()
        On Error GoTo L0
        conexionppal()
        Sql.CommandText = "exec spProcedimiento2 @emp, @camp1"
        Sql.Parameters.AddWithValue("@emp", codempresa)
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            Do While recSet.Read
                ' Unlike the customer routine, any non-zero balance is kept, with no tolerance;
                ' the balance is column 3 minus columns 4, 5 and 6.
                If (recSet(3) - recSet(4) - recSet(5) - recSet(6)) <> 0 And recSet(0) <> "0" Then
                    Dim lvi As New ListViewItem(rLbx_1.Items.Count + 1)
                    lvi.SubItems.Add(recSet(0))
                    lvi.SubItems.Add(recSet(2))
                    lvi.SubItems.Add(FormatNumber(recSet(3), 2))
                    ' Columns 4 and 6 are shown summed in one cell, so with values 500, 200, 100
                    ' and 50 the row shows 250.00 here, 100.00 next and a balance of 150.00.
                    lvi.SubItems.Add(FormatNumber(recSet(4) + recSet(6), 2))
                    lvi.SubItems.Add(FormatNumber(recSet(5), 2))
                    lvi.SubItems.Add(FormatNumber(recSet(3) - recSet(4) - recSet(5) - recSet(6), 2))
                    lvi.SubItems.Add(recSet(1))
                    lvi.SubItems.Add(recSet(7))
                    rLbx_1.Items.Add(lvi)
                End If
            Loop
        Else
            MsgBox(av_97)
            TextBox52.Text = ""
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
L0:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub

    Private Sub rLbx_2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles rLbx_2.DoubleClick
        If nameform = "FACTURA" And rLbx_2.SelectedItems.Count > 0 And TB_9.Enabled = True Then
            ' InputBox returns an empty string on cancel, which the next test treats as no change.
            mynum = InputBox(av_93.Substring(0, 16), "CalvaTo")
            If mynum <> "" Then
                If IsNumeric(mynum) Then
                    Dim mysub As Decimal = 0
                    Dim co As ListView.SelectedListViewItemCollection = rLbx_2.SelectedItems
                    Dim c As String = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                    ' The new price goes into every line whose product code in column 1 matches
                    ' the selected line's code, not only the selected line. Each line's total in
                    ' column 5 becomes quantity (column 3) times price, both converted from their
                    ' displayed text; for example, quantity 3 at 2.5 gives 7.50.
                    For Each li As ListViewItem In rLbx_2.Items
                        If c = li.SubItems(1).Text Then
                            li.SubItems(4).Text = FormatNumber(mynum, 2)
                            mysub = li.SubItems(3).Text * li.SubItems(4).Text
                            li.SubItems(5).Text = FormatNumber(mysub, 2)
                        End If
                    Next
                    ' The entry fields are cleared before calcpaque is called.
                    TB_8.Text = ""
                    TB_16.Text = ""
                    TB_9.Text = ""
                    calcpaque()
                Else
                    MessageBox.Show(av_111)
                    mynum = ""
                End If
            End If
        End If
        ' For purchases, a document number in TextBox52 is required before the CODIGOS form is
        ' opened for the selected product.
        If nameform = "COMPRA" And rLbx_2.SelectedItems.Count > 0 Then
            If TextBox52.Text <> "" Then
                ' CODIGOS is closed first, and its product code, label and purchase number are set
                ' before Show, so it opens with the values of the current selection.
                CODIGOS.Close()
                CODIGOS.codeProd = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                CODIGOS.Label1.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text
                CODIGOS.Compra_N = TextBox52.Text
                CODIGOS.Show()
            Else
                MsgBox(av_107)
            End If
        End If
    End Sub

    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown
        ' Delete removes the first selected line, while D and M act only when nameform is empty.
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
                ' indexlistv is cleared so no previously recorded line remains after the list
                ' changes.
                indexlistv = ""
                calcpaque()
            End If
        ElseIf e.KeyCode = Keys.D And nameform = "" Then
            If rLbx_2.SelectedItems.Count > 0 Then
                indexlistv = ""
                Mensaje = av_81
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'Definimos el botón que se mostrará
                Título = av_83
                Respuesta = MsgBox(Mensaje, Estilo, Título)
            End If
        ElseIf e.KeyCode = Keys.M And nameform = "" Then
            If rLbx_2.SelectedItems.Count > 0 Then
                indexlistv = ""
                Mensaje = av_82
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'Definimos el botón que se mostrará
                Título = av_83
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    ' The error handler is armed only on this path, after the user confirms, so
                    ' errors in the database update jump to L0.
                    On Error GoTo L0
                    conexionppal()
                    ' The quantity and price come from columns 3 and 4 of the first selected line,
                    ' and only that line's product (column 1) is updated. They are converted from
                    ' the displayed text.
                    val4 = (rLbx_2.SelectedItems(0).SubItems(3).Text)
                    val5 = (rLbx_2.SelectedItems(0).SubItems(4).Text)
                    ' The update targets the purchase document in TextBox52, the company and the
                    ' product code in column 1 of the selected line.
                    Sql.CommandText = "Update cr_table16det Set CANT = @cant, PRECIO = @precio WHERE DOC_COMP = @doc AND COMPANY = @emp AND PTO = @pto"
                    Sql.Parameters.AddWithValue("@cant", val4)
                    Sql.Parameters.AddWithValue("@precio", val5)
                    Sql.Parameters.AddWithValue("@pto", rLbx_2.SelectedItems(0).SubItems(1).Text)
                    Sql.Parameters.AddWithValue("@doc", TextBox52.Text)
                    Sql.Parameters.AddWithValue("@emp", codempresa)
                    Sql.Connection = datConnection
                    ' The update runs through ExecuteReader, and the reader is closed straight
                    ' away so the shared recSet is left closed.
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    datConnection.Close()
                    ' On success the document number is shown, then limpiar is called.
                    MsgBox(aviso19 + TextBox52.Text, MsgBoxStyle.Information, "CalvaTo")
                    limpiar()
                End If
            End If
        End If
        ' Exit Sub keeps the Delete, D and completed M paths from falling into the error handler.
        Exit Sub
L0:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub

    ''' <summary>
    ''' In NUEVO_GASTO or AJUSTE_ANE mode, selecting a line copies its columns into the edit fields:
    ''' 1 code, 2 description, 3 unit, 4 IVA, 5 quantity, 6 price, and 8 and 9 start and end dates;
    ''' column 7 is not read.
    ''' </summary>
    Private Sub rrLbx_5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rrLbx_5.SelectedIndexChanged
        If rrLbx_5.SelectedItems.Count > 0 Then
            If nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE" Then
                codeProd = rrLbx_5.SelectedItems(0).SubItems(1).Text 'codigo
                TB_16.Text = rrLbx_5.SelectedItems(0).SubItems(2).Text 'descripcion
                TB_10.Text = rrLbx_5.SelectedItems(0).SubItems(3).Text 'unidad
                val1 = rrLbx_5.SelectedItems(0).SubItems(4).Text 'valor iva
                TB_5.Text = val1 'iva
                val4 = rrLbx_5.SelectedItems(0).SubItems(5).Text
                TB_8.Text = val4 'cant
                val5 = rrLbx_5.SelectedItems(0).SubItems(6).Text
                TB_9.Text = val5 'precio
                fecha_ini_nom = rrLbx_5.SelectedItems(0).SubItems(8).Text
                ' The dates are read as text into the date variables and shown as yyyy-MM-dd
                ' HH:mm.
                TB_6.Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
                fecha_fin_nom = rrLbx_5.SelectedItems(0).SubItems(9).Text
                TB_56.Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
                ' indexlistv keeps the selected line's first column text, which the Delete
                ' handlers clear again.
                indexlistv = rrLbx_5.SelectedItems(0).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delete removes the first selected line of rrLbx_5, clears indexlistv and calls calcpaque,
    ''' the same as for rLbx_2.
    ''' </summary>
    Private Sub rrLbx_5_KeyDown(sender As Object, e As KeyEventArgs) Handles rrLbx_5.KeyDown
        If e.KeyCode = Keys.Delete Then
            If rrLbx_5.SelectedItems.Count > 0 Then
                rrLbx_5.Items.Remove(rrLbx_5.SelectedItems(0))
                indexlistv = ""
                calcpaque()
            End If
        End If
    End Sub
End Class
