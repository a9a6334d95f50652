' Event handlers on the PEDIDO form that look up a product by reference, check and format numeric
' entries, fill a name-search list, and page that list. The lookups share the form-level Sql
' command, datConnection and recSet: each one opens the connection through conexionppal, clears
' the parameters right after executing, and closes the reader and connection. calcpaque is called
' whenever a price or amount it uses has changed. Option Compare Text makes comparisons such as
' nameform = "FACTURA" case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub TB_44_Leave(sender As Object, e As EventArgs) Handles TB_44.Leave
        On Error GoTo ControlError

        ' On FACTURA or PEDIDO, when Lb_12 and TB_14 are both empty, Lb_12 is set to "1" and
        ' call_Detalles runs. This happens before the empty-text check, so it also runs when TB_44
        ' is blank.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And Lb_12.Text = "" And TB_14.Text = "" Then
            Lb_12.Text = "1"
            call_Detalles()
        End If

        ' When validacionSQL returns True the text is rejected, focus goes back to TB_44 and
        ' nothing is queried.
        If validacionSQL(Me.TB_44.Text, av_154) = True Then
            Me.TB_44.Focus()
            Exit Sub
        End If
        If Me.TB_44.Text = "" Then
            Exit Sub
        End If
        conexionppal()

        ' Column 5 holds up to 20 characters of DOCUMENT, starting at character 6, with spaces
        ' trimmed. ISNULL turns a missing IVA into 0, so numero4_IVA never receives DBNull.
        Sql.CommandText = "Select A5.REFERENCIA, A5.DESCR, A5.VALOR1, A5.VALOR2, ISNULL(A5.IVA,0), TRIM(SUBSTRING(DOCUMENT, 6,20)) from cr_table5 A5
                where A5.COMPANY = @camp2 AND A5.REFERENCIA = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TB_44.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection

        recSet = Sql.ExecuteReader
        ' The parameters are cleared straight away so the next handler can add @camp1 and @camp2
        ' again to the shared command.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            TB_16.Text = recSet(1)

            ' Customers of type "X" get VALOR2 as the price and all others get VALOR1. Because of
            ' Option Compare Text, "x" also matches.
            If tipo_cliente = "X" Then
                val5 = recSet(3)
            Else
                val5 = recSet(2)
            End If

            TB_9.Text = FormatNumber(val5, 2)
            numero4_IVA = recSet(4)
            codeProd = recSet(5)
            ' TB_44 is emptied after a hit. The next time it loses focus, only the first block
            ' runs before the early exit.
            TB_44.Text = ""
            calcpaque()
            TB_8.Focus()
        Else
            MsgBox(av_97, MsgBoxStyle.OkOnly)
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
' Releases the shared reader and connection, restores the cursor and title, and shows the error
' text.
ControlError:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("Error " & Err.Description)
    End Sub


    Private Sub TB_49_Leave(sender As Object, e As EventArgs) Handles TB_49.Leave
        If Me.TB_49.Text = "" Then
            Exit Sub
        End If
        If IsNumeric(Me.TB_49.Text) = True Then
            ' The text is converted implicitly. For example, "1500" is shown again as 1500 with
            ' two decimals, using the current culture's separators.
            saldo_anticipo = Me.TB_49.Text
            TB_49.Text = FormatNumber(saldo_anticipo, 2)
            calcpaque()
        Else
            MessageBox.Show(av_111)
            TB_49.Text = ""
            Exit Sub
        End If
    End Sub


    Private Sub TB_52_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_52.KeyUp
        On Error GoTo ControlError

        ' Any key other than Enter hides the result list and stops here.
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If

        If TB_52.Text <> "" And e.KeyCode = Keys.Enter Then

            If validacionSQL(Me.TB_52.Text, av_154) = True Then
                Me.TB_52.Focus()
                Exit Sub
            End If

            conexionppal()

            ' Only the FACTURA form searches. On other forms the connection is closed and nothing
            ' more happens.
            If nameform = "FACTURA" Then
                ' fromcontrl records where the list came from. Because it is not TB_14 or TB_16,
                ' paging from rrLbx_3 uses nexttop.
                fromcontrl = "TB_52"
                tabla = "cr_table2"
                ' With % on both sides, LIKE matches the typed text anywhere in NAME. The first
                ' column shows the first two characters of MAIL.
                Sql.CommandText = "Select SUBSTRING([MAIL], 1, 2), [NAME] from " & tabla & " WHERE MAIL <> 'soporte@proveedor.example' AND COMPANY = @camp2 AND [NAME] LIKE @camp1 AND (TIPO = 'V' OR TIPO = 'A') ORDER BY [NAME] ASC"
            Else
                datConnection.Close()
                Exit Sub
            End If
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & Me.TB_52.Text & "%"
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection

            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear()
                ' Columns and position are set only while the list is hidden. A list that is
                ' already visible keeps its layout and only its items are refreshed.
                If rrLbx_3.Visible = False Then
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = Me.TB_52.Left
                    ' The list is placed 26 pixels below the top of TB_52, overlapping the area
                    ' just under it.
                    rrLbx_3.Top = Me.TB_52.Top + 26
                    rrLbx_3.Width = Me.TB_52.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 50)
                    rrLbx_3.Columns.Add("NAME", 200)
                End If
                While recSet.Read()
                    Dim lst As New ListViewItem(recSet(0).ToString)
                    lst.SubItems.Add(recSet(1))
                    rrLbx_3.Items.Add(lst)
                End While
            Else
                MsgBox(av_84, MsgBoxStyle.OkOnly)
                rrLbx_3.Visible = False
            End If
        Else
            Me.TB_52.Focus()
        End If
        recSet.Close()

        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            rrLbx_3.Focus()
        End If
        datConnection.Close()
        Exit Sub
ControlError:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub TB_54_Leave(sender As Object, e As EventArgs) Handles TB_54.Leave
        If Me.TB_54.Text = "" Then

        Else
            If IsNumeric(Me.TB_54.Text) = True Then
                trm_valor = Me.TB_54.Text
                TB_54.Text = FormatNumber(trm_valor, 2)
            Else
                MessageBox.Show(av_111)
                TB_54.Text = ""
            End If
        End If
        ' The recalculation runs even when the field is empty or was just cleared as invalid.
        calcpaque()
    End Sub

    Private Sub TB_55_Leave(sender As Object, e As EventArgs) Handles TB_55.Leave
        If Me.TB_55.Text = "" Then

        Else
            If IsNumeric(Me.TB_55.Text) = True Then
                flete_valor = Me.TB_55.Text
                ' Unlike TB_49 and TB_54, a new freight value does not trigger calcpaque here.
                TB_55.Text = FormatNumber(flete_valor, 2)

            Else
                MessageBox.Show(av_111)
                TB_55.Text = ""
            End If
        End If
    End Sub

    Private Sub rrLbx_3_KeyUp(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyUp
        ' Plus keys (numpad and main) page forward 5 rows, and minus keys page
        ' back.
        If e.KeyCode = Keys.Add Or e.KeyCode = Keys.Oemplus Then
            ' filaini moves in steps of 5, for example from 10 to 15.
            filaini = filaini + 5
            ' The local loader is used only when hab_server_local is "S", the form is FACTURA, and
            ' the list came from TB_14 or TB_16.
            If hab_server_local = "S" And nameform = "FACTURA" And (fromcontrl = "TB_14" Or fromcontrl = "TB_16") Then
                nexttop_local()
            Else
                nexttop()
            End If

        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
            ' At 0 the page is only reloaded and not moved, so minus never takes filaini below
            ' zero.
            If filaini = 0 Then
                If hab_server_local = "S" And nameform = "FACTURA" And (fromcontrl = "TB_14" Or fromcontrl = "TB_16") Then
                    nexttop_local()
                Else
                    nexttop()
                End If
                Exit Sub
            End If
            filaini = filaini - 5
            If hab_server_local = "S" And nameform = "FACTURA" And (fromcontrl = "TB_14" Or fromcontrl = "TB_16") Then
                nexttop_local()
            Else
                nexttop()
            End If
        End If
    End Sub

End Class
