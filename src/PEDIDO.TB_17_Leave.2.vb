' Handles the Leave events of the order form's entry boxes. A code typed in TB_17 is looked up,
' either on a local server or through a stored procedure on the main connection, and added to
' rLbx_2 as a line with quantity 1. TB_21, TB_22 and TB_42 turn numeric input into two-decimal
' text. On leaving TB_22, the FACTURA or COBRO screen then either adds a new line or overwrites
' the selected one, depending on indexlistv. The handlers share form-level state (val1 to val7,
' c3, c4, indexlistv, the Lb_12 marker, the readers and connections) and call calcpaque after each
' change. Option Compare Text makes every string = comparison here case-insensitive.
Option Compare Text

Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Util
Imports ClosedXML.Excel
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub TB_17_Leave(sender As Object, e As EventArgs) Handles TB_17.Leave
        ' Any runtime error jumps to ErrManejador, so a failed open, query or column conversion
        ' still releases readers and connections.
        On Error GoTo ErrManejador
        ' Lb_12 works as a once-only marker: call_Detalles runs only while Lb_12 and TB_14 are
        ' both empty, and setting Lb_12 to "1" stops it running again on later exits from TB_17.
        If ((nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "PEDIDO") And (Lb_12.Text = "") AndAlso TB_14.Text = "") Then
            Lb_12.Text = "1"
            call_Detalles()
        End If
        ' When validacionSQL returns True for the text with av_154, focus goes back to TB_17 and
        ' no lookup runs.
        If validacionSQL(TB_17.Text, av_154) = True Then
            TB_17.Focus()
        ElseIf TB_17.Text <> "" And TB_17.MaxLength > 2 Then
            ' A value of "S" selects the local server path on datConnection3. Any other value uses
            ' the main connection and spProcedimiento124.
            If hab_server_local = "S" Then
                ' The catalog is master and the queries name tables without a database, so Novd
                ' and Barras are resolved in master on the local server.
                datConnection3.ConnectionString = "data source = " + ruta_local + "; initial catalog =master; user id = " + user_local + "; password = " + passw_ser_local
                datConnection3.Open()
                ' When T_e is "03", the code is matched against Barras.CODE1 and ordered by
                ' DOC_COMP descending. Only the first row is read, so the most recent barcode
                ' entry wins.
                If T_e = "03" Then
                    Sql3.CommandText = "Select B.PTO, N.DESCR, N.PRICE1, N.PRICE2, ISNULL(N.IVA,0) IVA From Novd N, Barras B Where N.COMPANY = @emp And B.PTO = SUBSTRING(N.DOCUMENT,6,15) AND N.COMPANY = B.COMPANY And B.CODE1 = @code order by B.DOC_COMP DESC"
                Else
                    ' Both queries return the same columns: 0 code, 1 description, 2 PRICE1, 3
                    ' PRICE2, 4 IVA. ISNULL turns a missing IVA into 0. SUBSTRING takes up to 15
                    ' characters of DOCUMENT starting at position 6.
                    Sql3.CommandText = "Select SUBSTRING(N.DOCUMENT,6,15), N.DESCR, N.PRICE1, N.PRICE2, ISNULL(N.IVA,0) IVA From Novd N Where N.COMPANY = @emp And N.REFERENCIA = @code"
                End If
                Sql3.Parameters.Clear()
                ' If codempresa is Nothing, an empty string is sent instead, so the parameter
                ' always has a value.
                Sql3.Parameters.Add("@emp", SqlDbType.VarChar).Value = If(codempresa, "")
                Sql3.Parameters.Add("@code", SqlDbType.VarChar).Value = Trim(TB_17.Text)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                ' The parameters are cleared right after execution so Sql3 can be reused. The open
                ' reader already holds the results.
                Sql3.Parameters.Clear()
                If recSet3.HasRows = True Then
                    recSet3.Read()
                    ' The item text is the next row number: with 3 rows already listed, the new
                    ' row is 4. The subitems are code, description, quantity "1.00", unit price,
                    ' total, the typed code and IVA.
                    Dim lista As New ListViewItem(rLbx_2.Items.Count + 1)
                    lista.SubItems.Add(recSet3(0))
                    lista.SubItems.Add(recSet3(1))
                    lista.SubItems.Add(FormatNumber(1, 2))
                    ' Customers of type "X" are charged PRICE2 (column 3). Everyone else is
                    ' charged PRICE1 (column 2).
                    If tipo_cliente = "X" Then
                        val5 = recSet3(3)
                    Else
                        val5 = recSet3(2)
                    End If
                    lista.SubItems.Add(FormatNumber(val5, 2))
                    ' The total is price times the fixed quantity 1, so it equals the price. For
                    ' example, 12.5 shows as 12.50 in both columns.
                    lista.SubItems.Add(FormatNumber(val5 * 1, 2))
                    lista.SubItems.Add(Trim(TB_17.Text))
                    lista.SubItems.Add(recSet3(4))
                    rLbx_2.Items.Add(lista)
                    rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                    ' Once the list has more than 80 rows, each new line is also passed to
                    ' revisar_camP_Final as a "code_description" key.
                    If rLbx_2.Items.Count > 80 Then
                        revisar_camP_Final(Trim(TB_17.Text) + "_" + recSet3(1).ToString)
                    End If
                    ' The entry fields are cleared and calcpaque recomputes totals before focus
                    ' returns to TB_17 for the next code.
                    codeProd = ""
                    TB_16.Text = ""
                    TB_17.Text = ""
                    TB_8.Text = ""
                    TB_9.Text = ""
                    calcpaque()
                    TB_17.Focus()
                Else
                    ' When nothing matches, the av_233 message is shown and TB_17 keeps its text
                    ' for correction.
                    MessageBox.Show(av_233, "CysaRio")
                End If
                ' The reader is closed before its connection is closed.
                recSet3.Close()
                datConnection3.Close()
            Else
                ' conexionppal is called before the main connection is used. The procedure gets
                ' the code first and the company second.
                conexionppal()
                Sql.CommandText = "EXEC [spProcedimiento124] @camp1, @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_17.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = If(codempresa, "")
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()
                    ' With T_e "03", a positive column 6 triggers a warning built from the first
                    ' 10 characters of column 5 and the value of column 6. The default button is
                    ' No, so pressing Enter declines, and then no line is added and the fields
                    ' keep their values.
                    If T_e = "03" And recSet(6) > 0 Then
                        Mensaje = av_234 + Mid(recSet(5).ToString, 1, 10) + av_235.ToString & recSet(6)
                        Estilo = vbExclamation + vbYesNo + vbDefaultButton2
                        Título = av_236
                        Respuesta = MsgBox(Mensaje, Estilo, Título)
                        If Respuesta = vbYes Then
                            ' Accepting the warning adds the same line layout and price choice as
                            ' the local path.
                            Dim lista As New ListViewItem(rLbx_2.Items.Count + 1)
                            lista.SubItems.Add(recSet(0))
                            lista.SubItems.Add(recSet(1))
                            lista.SubItems.Add(FormatNumber(1, 2))
                            If tipo_cliente = "X" Then
                                val5 = recSet(3)
                            Else
                                val5 = recSet(2)
                            End If
                            lista.SubItems.Add(FormatNumber(val5, 2))
                            lista.SubItems.Add(FormatNumber((val5 * 1), 2))
                            lista.SubItems.Add(Trim(TB_17.Text))
                            lista.SubItems.Add(recSet(4))
                            rLbx_2.Items.Add(lista)
                            rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                            If rLbx_2.Items.Count > 80 Then
                                revisar_camP_Final(Trim(TB_17.Text) + "_" + recSet(1).ToString)
                            End If
                            codeProd = ""
                            TB_16.Text = ""
                            TB_17.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            calcpaque()
                            TB_17.Focus()
                        End If
                    Else
                        ' Without the warning condition, the line is added directly, with the same
                        ' columns and clean-up as above.
                        Dim lista As New ListViewItem(rLbx_2.Items.Count + 1)
                        lista.SubItems.Add(recSet(0))
                        lista.SubItems.Add(recSet(1))
                        lista.SubItems.Add(FormatNumber(1, 2))
                        If tipo_cliente = "X" Then
                            val5 = recSet(3)
                        Else
                            val5 = recSet(2)
                        End If
                        lista.SubItems.Add(FormatNumber(val5, 2))
                        lista.SubItems.Add(FormatNumber((val5 * 1), 2))
                        lista.SubItems.Add(Trim(TB_17.Text))
                        lista.SubItems.Add(recSet(4))
                        rLbx_2.Items.Add(lista)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                        If rLbx_2.Items.Count > 80 Then
                            revisar_camP_Final(Trim(TB_17.Text) + "_" + recSet(1).ToString)
                        End If
                        codeProd = ""
                        TB_16.Text = ""
                        TB_17.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        calcpaque()
                        TB_17.Focus()
                    End If
                Else
                    ' No matching row shows av_233, as on the local path.
                    MessageBox.Show(av_233, "CysaRio")
                End If
                recSet.Close()
                datConnection.Close()
            End If
        End If
        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
' The handler clears parameters, closes the main and local readers and connections if still open,
' and restores the cursor and the title before showing the error.
ErrManejador:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Sql3.Parameters.Clear()
        ' recSet3 is checked for Nothing because the error may occur before any local reader was
        ' created.
        If recSet3 IsNot Nothing AndAlso recSet3.IsClosed = False Then
            recSet3.Close()
        End If
        ' Any state other than Closed, not only Open, makes the local connection close.
        If datConnection3.State <> ConnectionState.Closed Then
            datConnection3.Close()
        End If
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("Error " + Err.Description)
    End Sub

    ''' <summary>
    ''' A non-empty numeric entry is stored in val6 and shown with two decimals, so "3.5" becomes
    ''' "3.50". Non-numeric text shows av_111 and clears the box, and an empty box is ignored.
    ''' </summary>
    Private Sub TB_21_Leave(sender As Object, e As EventArgs) Handles TB_21.Leave
        If TB_21.Text <> "" Then
            If IsNumeric(TB_21.Text) = True Then
                val6 = CDbl(TB_21.Text)
                TB_21.Text = FormatNumber(val6, 2)
            Else
                MessageBox.Show(av_111)
                TB_21.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving TB_22 stores val7 and, in FACTURA or COBRO, commits the line built from the values
    ''' collected by the other inputs.
    ''' </summary>
    Private Sub TB_22_Leave(sender As Object, e As EventArgs) Handles TB_22.Leave
        If TB_22.Text <> "" Then
            If IsNumeric(TB_22.Text) = True Then
                val7 = CDbl(TB_22.Text)
                TB_22.Text = FormatNumber(val7, 2)
                If nameform = "FACTURA" Then
                    ' An empty indexlistv means a new line. Otherwise the currently selected row
                    ' of rLbx_2 is edited.
                    If indexlistv = "" Then
                        ' Subitems 1 to 11 hold TB_1, TB_2, val1 to val7 with two decimals, c3 and
                        ' c4. This is the same order the edit branch writes back.
                        Dim lista As New ListViewItem(rLbx_2.Items.Count + 1)
                        lista.SubItems.Add(TB_1.Text)
                        lista.SubItems.Add(TB_2.Text)
                        lista.SubItems.Add(FormatNumber(val1, 2))
                        lista.SubItems.Add(FormatNumber(val2, 2))
                        lista.SubItems.Add(FormatNumber(val3, 2))
                        lista.SubItems.Add(FormatNumber(val4, 2))
                        lista.SubItems.Add(FormatNumber(val5, 2))
                        lista.SubItems.Add(FormatNumber(val6, 2))
                        lista.SubItems.Add(FormatNumber(val7, 2))
                        lista.SubItems.Add(c3)
                        lista.SubItems.Add(c4)
                        rLbx_2.Items.Add(lista)

                        ' Fields and c3/c4 are reset so the next line starts empty. TB_1 is left
                        ' as it is.
                        Lb_12.Text = ""
                        Lb_15.Text = ""
                        TB_2.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_21.Text = ""
                        TB_22.Text = ""
                        c3 = ""
                        c4 = ""
                    Else
                        ' If no row is selected, nothing is changed, but indexlistv is still reset
                        ' below.
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(1).Text = TB_1.Text
                            rLbx_2.SelectedItems(0).SubItems(2).Text = TB_2.Text
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val1, 2)
                            rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val2, 2)
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val3, 2)
                            rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val5, 2)
                            rLbx_2.SelectedItems(0).SubItems(8).Text = FormatNumber(val6, 2)
                            rLbx_2.SelectedItems(0).SubItems(9).Text = FormatNumber(val7, 2)
                            rLbx_2.SelectedItems(0).SubItems(10).Text = c3
                            rLbx_2.SelectedItems(0).SubItems(11).Text = c4

                            Lb_12.Text = ""
                            Lb_15.Text = ""
                            TB_2.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_7.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            TB_21.Text = ""
                            TB_22.Text = ""
                            c3 = ""
                            c4 = ""
                        End If
                    End If
                    ' Resetting indexlistv makes the next commit add a row rather than edit.
                    ' calcpaque then recomputes totals.
                    indexlistv = ""
                    calcpaque()
                    rLbx_1.Focus()
                ElseIf nameform = "COBRO" Then
                    ' In COBRO, a new row requires a selected rLbx_1 item, whose subitem 1
                    ' supplies the description. Column 4 takes porc_iva instead of val3.
                    If indexlistv = "" And rLbx_1.SelectedItems.Count > 0 Then
                        Dim lista As New ListViewItem(rLbx_2.Items.Count + 1)
                        lista.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(1).Text)
                        lista.SubItems.Add(FormatNumber(val1, 2)) 'Valor del Producto
                        lista.SubItems.Add(FormatNumber(val2, 2)) 'Cantidad del Producto
                        lista.SubItems.Add(FormatNumber(porc_iva, 2))
                        lista.SubItems.Add(FormatNumber(val4, 2))
                        lista.SubItems.Add(FormatNumber(val5, 2))
                        lista.SubItems.Add(FormatNumber(val7, 2))
                        ' The extra column is filled from subitem 6 of the rLbx_1 item only when
                        ' rLbx_2 has more than 8 columns.
                        If rLbx_2.Columns.Count > 8 Then
                            lista.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(6).Text) 'Codigo CUM SECRETARIA
                        End If


                        rLbx_2.Items.Add(lista)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_22.Text = ""
                    Else
                        ' Editing writes subitems 2 to 7 and leaves subitem 1 of the selected row
                        ' unchanged.
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(2).Text = FormatNumber(val1, 2) 'Valor del Producto
                            rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val2, 2) 'Cantidad del Producto
                            rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(porc_iva, 2)
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(val4, 2)
                            rLbx_2.SelectedItems(0).SubItems(6).Text = FormatNumber(val5, 2)
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(val7, 2)

                            Lb_12.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_7.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            TB_22.Text = ""
                        Else
                            ' When there is no edit index, nothing is selected in either list and
                            ' Lb_15 has text, the user is asked av_151. The default button is No.
                            If indexlistv = "" And rLbx_1.SelectedItems.Count = 0 And Lb_15.Text <> "" Then
                                Mensaje = av_151
                                Estilo = vbYesNo + vbDefaultButton2 + vbQuestion
                                Título = av_142 ' Definir el texto de la barra de título.
                                Respuesta = MsgBox(Mensaje, Estilo, Título)
                                If Respuesta = vbYes Then
                                    ' This row has 0 in subitem 1, val3 in the fourth column where
                                    ' other rows hold porc_iva, and an empty last column.
                                    Dim lista As New ListViewItem(rLbx_2.Items.Count + 1)
                                    lista.SubItems.Add(0)
                                    lista.SubItems.Add(FormatNumber(val1, 2)) 'Valor del Producto
                                    lista.SubItems.Add(FormatNumber(val2, 2)) 'Cantidad del Producto
                                    lista.SubItems.Add(FormatNumber(val3, 2)) '% del descuento
                                    lista.SubItems.Add(FormatNumber(val4, 2)) '% del iva
                                    lista.SubItems.Add(FormatNumber(val5, 2)) ' Porcentaje de utilidad recuperado BD
                                    lista.SubItems.Add(FormatNumber(val7, 2)) 'Valor Nuevo del producto editado
                                    lista.SubItems.Add("")
                                    rLbx_2.Items.Add(lista)
                                    Lb_12.Text = ""
                                    TB_5.Text = ""
                                    TB_6.Text = ""
                                    TB_7.Text = ""
                                    TB_8.Text = ""
                                    TB_9.Text = ""
                                    TB_22.Text = ""
                                End If
                            End If
                        End If
                    End If

                    ' Every COBRO commit ends with indexlistv cleared, totals recomputed and focus
                    ' on rLbx_1.
                    indexlistv = ""
                    calcpaque()
                    rLbx_1.Focus()
                End If
            Else
                ' Non-numeric input in TB_22 shows av_111 and clears the box without committing
                ' anything.
                MessageBox.Show(av_111)
                TB_22.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The entered value is stored in val10_dcto, and calcpaque runs right away so totals reflect
    ''' it. Invalid text shows av_111 and clears the box.
    ''' </summary>
    Private Sub TB_42_Leave(sender As Object, e As EventArgs) Handles TB_42.Leave
        If TB_42.Text <> "" Then
            If IsNumeric(TB_42.Text) = True Then
                val10_dcto = CDbl(TB_42.Text)
                TB_42.Text = FormatNumber(val10_dcto, 2)
                calcpaque()
            Else
                MessageBox.Show(av_111)
                TB_42.Text = ""
            End If
        End If
    End Sub

End Class
