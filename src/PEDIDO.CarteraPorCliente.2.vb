' Fills the form's lists from the database and handles edits to its line lists. The two
' account-statement loaders run a stored procedure through the shared Sql command and
' datConnection, filtered by the company code and the party in Lb_15, and append each row that
' still carries a balance to rLbx_1. The double-click and key handlers on rLbx_2 and rrLbx_5 do
' several jobs: change prices, delete lines, save one line's quantity and price, or load a line
' into the edit fields. After a list changes, calcpaque is called. Option Compare Text makes every
' string comparison here, such as nameform = "FACTURA", ignore case.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends a client's open items to rLbx_1 without clearing it first, so the sequence number in
    ''' the first column continues from the current item count.
    ''' </summary>
    Private Sub Cartera_por_cliente()
        Err.Clear()
        ' listar el estado de cuenta de cliente
        Try

            conexionppal()

            Sql.CommandText = "exec spConsultaCarteraXCliente @codemp, @camp1"
            Sql.Parameters.AddWithValue("@codemp", codempresa)
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader


            ' Parameters are cleared as soon as the reader exists because Sql is shared: the next
            ' call adds @codemp and @camp1 again, and leftover ones would be duplicated. The Catch
            ' clears them too, in case the error came before this line.
            Sql.Parameters.Clear()



            If recSet.HasRows Then

                Do While recSet.Read

                    ' A row is kept only when its balance (column 2 minus columns 3 and 4) is more
                    ' than one unit either way: 100 - 60 - 39.5 = 0.5 is skipped, while 100 - 60 -
                    ' 38 = 2 and a balance of -1.5 are listed. Rows whose column 0 is "0" are also
                    ' left out.
                    If recSet.Item(2) - recSet.Item(3) - recSet.Item(4) > 1 Or recSet.Item(2) - recSet.Item(3) - recSet.Item(4) < -1 Then
                        If recSet.Item(0) <> "0" Then
                            With rLbx_1
                                Dim LI As New ListViewItem(CStr(rLbx_1.Items.Count + 1))
                                LI.SubItems.Add(recSet.Item(0))
                                LI.SubItems.Add(recSet.Item(1))
                                LI.SubItems.Add(FormatNumber(recSet.Item(2), 2))
                                LI.SubItems.Add(FormatNumber(recSet.Item(3), 2))
                                LI.SubItems.Add(FormatNumber(recSet.Item(4), 2))
                                LI.SubItems.Add(FormatNumber(recSet.Item(2) - recSet.Item(3) - recSet.Item(4), 2))
                                LI.SubItems.Add(recSet.Item(5))
                                rLbx_1.Items.Add(LI)
                            End With
                        End If
                    End If
                Loop


            Else
                ' The av_97 notice and the emptied TextBox52 come only when no rows return at all.
                ' Rows that all fail the filters simply add nothing.
                MsgBox(av_97)
                TextBox52.Text = ""


            End If

            recSet.Close()
            datConnection.Close()

        Catch

            ' reporta error y sale 

            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If

            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If

            MsgBox("error " & Err.Description)
            Exit Sub

        End Try


    End Sub

    ''' <summary>
    ''' Supplier counterpart of Cartera_por_cliente, with one more deducted column and a different
    ''' column layout in rLbx_1.
    ''' </summary>
    Private Sub CxP_proveedor()
        Err.Clear()
        ' listar el estado de cuenta del PROVEEDOR
        Try

            conexionppal()

            Sql.CommandText = "exec spProcedimiento2 @codemp, @camp1"
            Sql.Parameters.AddWithValue("@codemp", codempresa)
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader

            Sql.Parameters.Clear()

            If recSet.HasRows Then

                Do While recSet.Read


                    ' Unlike the client list there is no tolerance: any non-zero balance (column 3
                    ' minus columns 4, 5 and 6) is listed, so 500 - 200 - 100 - 50 = 150 appears,
                    ' and so would 0.01.
                    If (recSet.Item(3) - recSet.Item(4) - recSet.Item(5) - recSet.Item(6)) <> 0 Then
                        If recSet.Item(0) <> "0" Then
                            With rLbx_1
                                Dim LI As New ListViewItem(CStr(rLbx_1.Items.Count + 1))
                                LI.SubItems.Add(recSet.Item(0))
                                LI.SubItems.Add(recSet.Item(2))
                                LI.SubItems.Add(FormatNumber(recSet.Item(3), 2))
                                ' Columns 4 and 6 are shown as one figure; with the numbers above
                                ' the row reads 500, 250, 100, 150, so the shown figures still add
                                ' up to the balance.
                                LI.SubItems.Add(FormatNumber(recSet.Item(4) + recSet.Item(6), 2))
                                LI.SubItems.Add(FormatNumber(recSet.Item(5), 2))
                                LI.SubItems.Add(FormatNumber(recSet.Item(3) - recSet.Item(4) - recSet.Item(5) - recSet.Item(6), 2))
                                LI.SubItems.Add(recSet.Item(1))
                                LI.SubItems.Add(recSet.Item(7))
                                rLbx_1.Items.Add(LI)
                            End With
                        End If
                    End If
                Loop
            Else
                MsgBox(av_97)
                TextBox52.Text = ""

            End If

            recSet.Close()
            datConnection.Close()

        Catch

            ' reporta error y sale 

            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If

            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If

            MsgBox("error " & Err.Description)
            Exit Sub

        End Try

    End Sub

    Private Sub rLbx_2_DoubleClick(sender As Object, e As EventArgs) Handles rLbx_2.DoubleClick
        Dim cod_prod As String
        Dim ss As Double

        If nameform = "FACTURA" And rLbx_2.SelectedItems.Count > 0 And TB_9.Enabled = True Then

            ' av_93 needs at least 16 characters for Substring to succeed. Cancelling or leaving
            ' the box empty returns "" and changes nothing.
            mynum = InputBox(av_93.Substring(0, 16), "CalvaTo")

            If mynum = "" Then
            Else

                If IsNumeric(mynum) Then
                    ss = 0
                    With rLbx_2.SelectedItems
                        cod_prod = rLbx_2.SelectedItems(0).SubItems(1).Text
                        ' Every row with the same product code as the selected one gets the new
                        ' price in column 4 and a new column 5 total, not only the selected row.
                        For Each item As ListViewItem In rLbx_2.Items
                            If cod_prod = item.SubItems(1).Text Then
                                item.SubItems(4).Text = FormatNumber(mynum, 2)
                                ' ss is a Double, so the line total keeps its cents before
                                ' formatting, e.g. 3 × 2.50 = 7.50.
                                ss = CDbl(item.SubItems(3).Text * item.SubItems(4).Text)
                                item.SubItems(5).Text = FormatNumber(ss, 2)
                            End If
                        Next
                        TB_8.Text = ""
                        TB_16.Text = ""
                        TB_9.Text = ""
                        calcpaque()

                    End With
                Else
                    MessageBox.Show(av_111)
                    mynum = ""
                End If
            End If

        End If


        If nameform = "COMPRA" And rLbx_2.SelectedItems.Count > 0 Then
            ' A purchase number in TextBox52 is required; without it av_107 is shown and no form
            ' opens.
            If TextBox52.Text <> "" Then
                ' Closing the CODIGOS default instance first means its next access builds a fresh
                ' form, so the product and purchase number below land on a new instance.
                CODIGOS.Close()

                CODIGOS.codeProd = rLbx_2.SelectedItems(0).SubItems(1).Text
                CODIGOS.Label1.Text = rLbx_2.SelectedItems(0).SubItems(2).Text
                CODIGOS.Compra_N = TextBox52.Text

                CODIGOS.Show()
            Else
                MsgBox(av_107)
            End If
        End If



    End Sub

    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown

        ' KeyCode ignores modifier keys, so Ctrl+D or Shift+M also reach the D and M branches
        ' below.
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
                ' Cleared so that no remembered line number outlives the deleted line; calcpaque
                ' then recomputes from the remaining rows.
                indexlistv = ""
                calcpaque()
                Exit Sub
            End If
        End If

        If e.KeyCode = Keys.D And nameform = "" Then
            If rLbx_2.SelectedItems.Count > 0 Then
                indexlistv = ""
                Mensaje = av_81
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = av_83
                Respuesta = MsgBox(Mensaje, Estilo, Título)

                Exit Sub
            End If
        End If


        ' Runs only when nameform is empty. On Yes it writes the selected line's columns 3 and 4
        ' back for the document in TextBox52, then shows aviso19 with that number and calls
        ' limpiar.
        If e.KeyCode = Keys.M And nameform = "" Then
            If rLbx_2.SelectedItems.Count > 0 Then
                indexlistv = ""
                Mensaje = av_82
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = av_83
                Respuesta = MsgBox(Mensaje, Estilo, Título)

                If Respuesta = vbYes Then

                    Try
                    conexionppal()

                    ' CDbl throws on non-numeric cell text, and the Catch reports it before
                    ' anything is written.
                    val4 = CDbl(rLbx_2.SelectedItems(0).SubItems(3).Text)
                    val5 = CDbl(rLbx_2.SelectedItems(0).SubItems(4).Text)
                    ' Only the detail row of the selected line's product (column 1) gets its
                    ' quantity and price.
                    Sql.CommandText = "Update cr_table16det Set CANT = @cant, PRECIO = @precio WHERE DOC_COMP = @doc AND COMPANY = @company AND PTO = @pto"
                    Sql.Parameters.Add("@cant", SqlDbType.Float).Value = val4
                    Sql.Parameters.Add("@precio", SqlDbType.Float).Value = val5
                    Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = rLbx_2.SelectedItems(0).SubItems(1).Text
                    Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.AddWithValue("@company", codempresa)
                    Sql.Connection = datConnection

                    recSet = Sql.ExecuteReader()

                    Sql.Parameters.Clear()

                    recSet.Close()
                    datConnection.Close()
                    Catch
                        ' Any failure clears the parameters, closes what is open and leaves with
                        ' Exit Sub, so neither the aviso19 message nor limpiar runs.
                        Sql.Parameters.Clear()
                        If recSet IsNot Nothing AndAlso recSet.IsClosed = False Then
                            recSet.Close()
                        End If
                        If datConnection.State = ConnectionState.Open Then
                            datConnection.Close()
                        End If
                        MsgBox("error " & Err.Description)
                        Exit Sub
                    End Try

                    MsgBox(aviso19 & TextBox52.Text, MsgBoxStyle.Information, "CalvaTo")

                    limpiar()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same Delete behaviour as rLbx_2: removes the selected line, clears indexlistv and
    ''' recalculates through calcpaque.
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

    ''' <summary>
    ''' When nameform is NUEVO_GASTO or AJUSTE_ANE, copies the selected line into the edit fields.
    ''' Column 1 goes to codeProd, 2 to TB_16 and 3 to TB_10. Columns 4 to 6 pass through val1, val4
    ''' and val5 into TB_5, TB_8 and TB_9, and column 7 is not read.
    ''' </summary>
    Private Sub rrLbx_5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rrLbx_5.SelectedIndexChanged
        ' The event also fires when the selection is cleared, and this count check skips that
        ' case.
        If rrLbx_5.SelectedItems.Count > 0 Then
            If nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE" Then
                codeProd = rrLbx_5.SelectedItems(0).SubItems(1).Text
                TB_16.Text = rrLbx_5.SelectedItems(0).SubItems(2).Text
                TB_10.Text = rrLbx_5.SelectedItems(0).SubItems(3).Text
                val1 = rrLbx_5.SelectedItems(0).SubItems(4).Text
                TB_5.Text = val1
                val4 = rrLbx_5.SelectedItems(0).SubItems(5).Text
                TB_8.Text = val4
                val5 = rrLbx_5.SelectedItems(0).SubItems(6).Text
                TB_9.Text = val5
                ' Columns 8 and 9 must parse as dates or CDate throws; they are shown again in a
                ' year-month-day hour:minute pattern.
                fecha_ini_nom = CDate(rrLbx_5.SelectedItems(0).SubItems(8).Text)
                TB_6.Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
                fecha_fin_nom = CDate(rrLbx_5.SelectedItems(0).SubItems(9).Text)
                TB_56.Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
                ' indexlistv keeps column 0 of the chosen line until a Delete handler clears it.
                indexlistv = rrLbx_5.SelectedItems(0).Text
            End If
        End If
    End Sub

End Class
