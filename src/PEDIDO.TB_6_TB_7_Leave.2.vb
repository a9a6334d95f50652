' Validates and reformats two text boxes when focus leaves them, with the behaviour picked by the
' form's current mode in nameform; Option Compare Text makes those mode comparisons ignore case.
' TB_6 takes a date in the expense and adjustment modes, and a number stored in val2 in the other
' modes. TB_7 takes a number stored in porc_iva, or in val3 in loan-payment mode. In loan-payment
' mode, leaving TB_7 also writes a row built from val1, val2 and val3 into rLbx_2, so val1 and
' val2 must already be set before TB_7 is left.
Option Compare Text

Imports System.Runtime.InteropServices

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub TB_6_Leave(sender As Object, e As EventArgs) Handles TB_6.Leave

        If nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE" Then

            ' Text that is not a date is left as typed with no warning, unlike the numeric branch
            ' below.
            If IsDate(TB_6.Text) Then
                fecha_ini_nom = CDate(TB_6.Text)
                ' The value is rewritten as a 24-hour date and time, which drops any seconds.
                TB_6.Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
            End If

            TB_56.Focus()

        Else
            ' PAGO2 mode skips all checking of TB_6.
            If nameform = "PAGO2" Then Exit Sub
            If TB_6.Text = "" Then Exit Sub

            If IsNumeric(TB_6.Text) Then
                val2 = TB_6.Text
                ' Shows two decimals, e.g. 1234.5 becomes 1,234.50 under a culture that groups
                ' with commas.
                TB_6.Text = FormatNumber(val2, 2)
                If nameform = "FACTURA" Or nameform = "PEDIDO" Then
                    calcpaque()
                    cash_move()

                End If

            Else
                ' Text that is not a number is rejected and cleared, so val2 keeps its previous
                ' value.
                MessageBox.Show(av_111)
                TB_6.Text = ""
            End If
        End If

    End Sub

    Private Sub TB_7_Leave(sender As Object, e As EventArgs) Handles TB_7.Leave

        If TB_7.Text = "" Then Exit Sub
        ' And evaluates both sides, and any non-loan mode takes this branch.
        If IsNumeric(TB_7.Text) And nameform <> "PAGOPRESTAMO" Then
            porc_iva = TB_7.Text
            TB_7.Text = FormatNumber(porc_iva, 2)
            If nameform = "FACTURA" Or nameform = "PEDIDO" _
           Or nameform = "NC" Or nameform = "NDE" Or nameform = "ND" _
            Or nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then
                calcpaque()
            End If

        ElseIf IsNumeric(TB_7.Text) And nameform = "PAGOPRESTAMO" Then
            val3 = TB_7.Text


            TB_7.Text = FormatNumber(val3, 2)
            If nameform = "PAGOPRESTAMO" Then
                ' An empty indexlistv means a new row, and the account comes from the row selected
                ' in rLbx_1.
                If indexlistv = "" And rLbx_1.SelectedItems.Count > 0 Then
                    ' The first column numbers the row as count plus one, e.g. 3 existing rows
                    ' give 4.
                    Dim itm As New ListViewItem(rLbx_2.Items.Count + 1)
                    itm.SubItems.Add(rLbx_1.SelectedItems(0).SubItems(1).Text) 'accont
                    itm.SubItems.Add(FormatNumber(val1, 2)) 'DEBE
                    itm.SubItems.Add(FormatNumber(val2, 2)) 'NEGO
                    itm.SubItems.Add(FormatNumber(val3, 2)) 'HAVER
                    rLbx_2.Items.Add(itm)

                    Lb_12.Text = "" '-id
                    TB_5.Text = "" ' detalle
                    TB_6.Text = "" ' porcent
                    TB_7.Text = "" '  valor

                Else

                    ' Otherwise the selected row is edited, and sub-items 2 to 4 are the DEBE,
                    ' NEGO and HAVER columns added above.
                    If rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(2).Text = FormatNumber(val1, 2) 'DEBE
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val2, 2) 'NEGO
                        rLbx_2.SelectedItems(0).SubItems(4).Text = FormatNumber(val3, 2) 'HAVER

                        Lb_12.Text = "" '-id
                        TB_5.Text = "" ' detalle
                        TB_6.Text = "" ' porcent
                        TB_7.Text = "" '  valor

                    ElseIf indexlistv = "" And rLbx_1.SelectedItems.Count = 0 And Lb_15.Text <> "" Then

                        ' With no account selected but Lb_15 filled, the user is asked to confirm
                        ' a row with account 0.
                        Mensaje = av_141
                        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                        Título = av_142
                        Respuesta = MsgBox(Mensaje, Estilo, Título)
                        If Respuesta = vbYes Then
                            Dim itm As New ListViewItem(rLbx_2.Items.Count + 1)
                            itm.SubItems.Add(0) 'accont
                            itm.SubItems.Add(FormatNumber(val1, 2)) 'DEBE
                            itm.SubItems.Add(FormatNumber(val2, 2)) 'NEGO
                            itm.SubItems.Add(FormatNumber(val3, 2)) 'HAVER
                            rLbx_2.Items.Add(itm)

                            Lb_12.Text = "" '-id
                            TB_5.Text = "" ' detalle
                            TB_6.Text = "" ' porcent
                            TB_7.Text = "" '  valor

                        End If
                    End If
                End If
                ' This is cleared after every branch, so the next entry counts as a new row.
                indexlistv = ""
                calcpaque()
                rLbx_1.Focus()
            End If
        Else
            MessageBox.Show(av_111)
            TB_7.Text = ""
        End If
    End Sub

End Class
