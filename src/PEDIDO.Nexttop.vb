' Fills the rrLbx_3 list with a page of up to five matches for the text typed in TB_16 or TB_14,
' and recomputes two deduction rows in rrLbx_5. nexttop_local queries a local SQL Server directly
' on datConnection3, while nexttop asks the stored procedure spProcedimiento13 on datConnection.
' In both, fromcontrl picks which box drives the search and filaini is the row offset of the page.
' Option Compare Text makes the = and <> tests on fromcontrl and nameform ignore case.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub nexttop_local()
        ' The connection is closed before its ConnectionString is replaced, because ADO.NET
        ' refuses to change the string while the connection is open.
        If datConnection3.State <> ConnectionState.Closed Then datConnection3.Close()
        Sql3.Parameters.Clear()
        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection3.Open()
        If fromcontrl = "TB_16" Then
            ' Paging numbers the filtered rows by DESCR and keeps rows filaini+1 through
            ' filaini+5, so filaini = 10 returns rows 11 to 15. PTO is 15 characters of DOCUMENT
            ' starting at position 6. The inv column is the constant 0.
            Sql3.CommandText = "Select PTO, [DESCR], PRICE1, PRICE2, 0 inv, Iva From (Select SUBSTRING(DOCUMENT,6,15) PTO, [DESCR], PRICE1, PRICE2, 0 inv, Iva, ROW_NUMBER() OVER (ORDER BY [DESCR]) as row FROM Novd where COMPANY = @company AND [DESCR] LIKE @filtro) AS alias WHERE row > " & filaini.ToString & " and row <= " & filaini.ToString & " + 5 "
            Sql3.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql3.Parameters.Add("@filtro", SqlDbType.VarChar).Value = "%" & TB_16.Text & "%"
        ElseIf fromcontrl = "TB_14" Then
            ' Customer search leaves out rows whose TIPO is V or A, and it returns nine columns
            ' where the TB_16 query returns six.
            Sql3.CommandText = "Select APTO, [NAME], TIPO, PASSW, DCTO, [DAYS], rte_fte, rte_iva, rte_ica From (Select APTO, [NAME], TIPO, PASSW, DCTO, [DAYS], rte_fte, rte_iva, rte_ica, ROW_NUMBER() OVER (ORDER BY [NAME]) as row FROM Cliente where COMPANY = @company AND [NAME] LIKE @filtro AND TIPO <> 'V' AND TIPO <> 'A') AS alias WHERE row > " & filaini.ToString & " and row <= " & filaini.ToString & " + 5 "
            Sql3.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql3.Parameters.Add("@filtro", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
        End If

        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        ' Parameters are cleared once the reader is open, so the next call can add @company and
        ' @filtro again to the same command.
        Sql3.Parameters.Clear()

        ' With no rows, the old items are left in place, the list is hidden and the user is asked
        ' about working offline.
        If recSet3.HasRows Then
            rrLbx_3.Items.Clear()
            While recSet3.Read = True
                Dim tipos As New ListViewItem(recSet3.Item(0).ToString)
                tipos.SubItems.Add(recSet3.Item(1))
                ' Once this line is reached, the handler stays active for the rest of the
                ' procedure. From then on, a failing subitem add is skipped and the row is still
                ' added.
                On Error Resume Next
                tipos.SubItems.Add(recSet3.Item(2))
                tipos.SubItems.Add(recSet3.Item(3))
                tipos.SubItems.Add(recSet3.Item(4))
                tipos.SubItems.Add(recSet3.Item(5))
                tipos.SubItems.Add(recSet3.Item(6))
                ' Only the customer query has columns 7 and 8.
                If fromcontrl = "TB_14" Then
                    tipos.SubItems.Add(recSet3.Item(7))
                    tipos.SubItems.Add(recSet3.Item(8))
                End If
                rrLbx_3.Items.Add(tipos)
            End While
        Else
            ' Whatever the answer, the list is hidden after the prompt.
            If MsgBox(av_84 & "," & av_183, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                MessageBox.Show("You are in OFF-line mode; you should sync data", "CysaRio")
            End If
            rrLbx_3.Visible = False
        End If
        recSet3.Close()
        datConnection3.Close()
    End Sub
    Private Sub nexttop()
        Call conexionppal()
        If fromcontrl = "TB_16" Then
            ' The two branches differ only in @camp3, which takes its text from TB_16 or from
            ' TB_14. @camp7 passes fromcontrl so the procedure can tell the two searches apart,
            ' and @camp6 carries the page offset.
            Sql.CommandText = "exec spProcedimiento13  @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7 "
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = nameform
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "%" & TB_16.Text & "%"
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = tipoemp
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = filaini
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = fromcontrl
        ElseIf fromcontrl = "TB_14" Then
            Sql.CommandText = "exec spProcedimiento13  @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7 "
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = nameform
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = tipoemp
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = filaini
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = fromcontrl
        End If

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        ' Unlike nexttop_local, no rows here empties the list but leaves it visible.
        If recSet.HasRows Then
            rrLbx_3.Items.Clear()
            While recSet.Read = True
                Dim tipos As New ListViewItem(recSet.Item(0).ToString)
                tipos.SubItems.Add(recSet.Item(1))
                ' The list's column count decides how many subitems to add. PAGO and PAGO2 get no
                ' column 2. With TB_16, FACTURA and PEDIDO add columns 3 to 5, NC and NDE add
                ' column 3, and COMPRA adds columns 3 and 4.
                If rrLbx_3.Columns.Count > 2 Then
                    If nameform <> "PAGO" And nameform <> "PAGO2" Then
                        On Error Resume Next
                        tipos.SubItems.Add(recSet.Item(2))
                    End If
                    If fromcontrl = "TB_16" And (nameform = "FACTURA" Or nameform = "PEDIDO") Then
                        On Error Resume Next
                        tipos.SubItems.Add(recSet.Item(3))
                        tipos.SubItems.Add(recSet.Item(4))
                        tipos.SubItems.Add(recSet.Item(5))
                    ElseIf fromcontrl = "TB_16" And (nameform = "NC" Or nameform = "NDE") Then
                        On Error Resume Next
                        tipos.SubItems.Add(recSet.Item(3))
                    ElseIf fromcontrl = "TB_16" And (nameform = "COMPRA") Then
                        On Error Resume Next
                        tipos.SubItems.Add(recSet.Item(3))
                        tipos.SubItems.Add(recSet.Item(4))
                    Else
                        On Error Resume Next
                    End If
                ElseIf nameform <> "ASIGNNOV" And fromcontrl <> "TB_14" Then
                    On Error Resume Next
                    tipos.SubItems.Add(recSet.Item(2))
                End If
                ' These seven columns are appended after any subitems added above, whichever box
                ' started the search.
                If nameform = "FACTURA" Then
                    tipos.SubItems.Add(recSet.Item(3))
                    tipos.SubItems.Add(recSet.Item(4))
                    tipos.SubItems.Add(recSet.Item(5))
                    tipos.SubItems.Add(recSet.Item(6))
                    tipos.SubItems.Add(recSet.Item(7))
                    tipos.SubItems.Add(recSet.Item(8))
                    tipos.SubItems.Add(recSet.Item(9))
                End If
                rrLbx_3.Items.Add(tipos)
            End While
        Else
            rrLbx_3.Items.Clear()
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    Private Sub recalcular_base_sp()
        ' Column 6 is summed over the rows whose column 2 text contains NOMINA or Hora. The text
        ' is converted to a number implicitly, so a non-numeric cell raises an error.
        base_salud_pension = 0
        For i As Integer = 1 To rrLbx_5.Items.Count
            If rrLbx_5.Items.Item(i - 1).SubItems.Item(2).Text.IndexOf("NOMINA") >= 0 Or rrLbx_5.Items.Item(i - 1).SubItems.Item(2).Text.IndexOf("Hora") >= 0 Then
                base_salud_pension += rrLbx_5.Items.Item(i - 1).SubItems.Item(6).Text
            End If
        Next
        ' This pass needs the finished total from the first loop. Rows coded 54 or 55 get base ×
        ' column 4 / 100, negated, in columns 6 and 7. For example, a base of 1000000 with 4 in
        ' column 4 gives -40000.
        For i As Integer = 1 To rrLbx_5.Items.Count
            If rrLbx_5.Items.Item(i - 1).SubItems.Item(1).Text = "54" Or rrLbx_5.Items.Item(i - 1).SubItems.Item(1).Text = "55" Then
                rrLbx_5.Items.Item(i - 1).SubItems.Item(6).Text = CStr(base_salud_pension * rrLbx_5.Items.Item(i - 1).SubItems.Item(4).Text / 100 * -1)
                rrLbx_5.Items.Item(i - 1).SubItems.Item(7).Text = CStr(base_salud_pension * rrLbx_5.Items.Item(i - 1).SubItems.Item(4).Text / 100 * -1)
            End If
        Next
    End Sub
End Class
