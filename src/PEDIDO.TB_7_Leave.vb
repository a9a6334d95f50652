' Option Compare Text makes the string comparisons below case-insensitive, so nameform matches
' "factura" as well as "FACTURA". When TB_7 loses focus with non-empty text, the handler checks
' that the text is numeric and rewrites it with two decimals. In most modes the value goes to
' porc_iva, and calcpaque is called for the listed modes. In PAGOPRESTAMO mode the value goes to
' val3, and a row in rLbx_2 is either added or updated from val1, val2 and val3. The handler then
' clears the inputs, resets indexlistv, calls calcpaque and returns focus to rLbx_1.
Option Compare Text

Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Data.OleDb

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form


    Private Sub TB_7_Leave(sender As Object, e As EventArgs) Handles TB_7.Leave
        If TB_7.Text <> "" Then
            If IsNumeric(TB_7.Text) And nameform <> "PAGOPRESTAMO" Then
                porc_iva = TB_7.Text
                ' For example, "16" becomes "16.00" under a culture whose decimal separator is a
                ' period.
                TB_7.Text = FormatNumber(porc_iva, 2)
                If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Or nameform = "ND" Or nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Then
                    calcpaque()
                End If
            ElseIf IsNumeric(TB_7.Text) And nameform = "PAGOPRESTAMO" Then
                val3 = TB_7.Text
                TB_7.Text = FormatNumber(val3, 2)
                If nameform = "PAGOPRESTAMO" Then
                    If indexlistv = "" And rLbx_1.SelectedItems.Count > 0 Then
                        Dim itm1 As ListViewItem
                        ' The integer row number becomes the item text, so with three existing
                        ' rows the new row reads "4".
                        itm1 = New ListViewItem(rLbx_2.Items.Count + 1)
                        itm1.SubItems.Add(rLbx_1.SelectedItems.Item(0).SubItems(1).Text)
                        itm1.SubItems.Add(FormatNumber(val1, 2))
                        itm1.SubItems.Add(FormatNumber(val2, 2))
                        itm1.SubItems.Add(FormatNumber(val3, 2))
                        rLbx_2.Items.Add(itm1)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""
                    ElseIf rLbx_2.SelectedItems.Count > 0 Then
                        ' Sub-item indices 2 to 4 follow the order the values were added above;
                        ' index 0 is the item text and index 1 is the copied name.
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = FormatNumber(val1, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = FormatNumber(val2, 2)
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = FormatNumber(val3, 2)
                        Lb_12.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_7.Text = ""

                    ElseIf indexlistv = "" And rLbx_1.SelectedItems.Count = 0 And Lb_15.Text <> "" Then
                        Mensaje = av_141
                        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                        Título = av_142
                        Respuesta = MsgBox(Mensaje, Estilo, Título)

                        If Respuesta = MsgBoxResult.Yes Then
                            Dim itm1 As ListViewItem
                            itm1 = New ListViewItem(rLbx_2.Items.Count + 1)
                            ' Without a selection in rLbx_1, 0 takes the place of the copied
                            ' sub-item.
                            itm1.SubItems.Add(0)
                            itm1.SubItems.Add(FormatNumber(val1, 2))
                            itm1.SubItems.Add(FormatNumber(val2, 2))
                            itm1.SubItems.Add(FormatNumber(val3, 2))
                            rLbx_2.Items.Add(itm1)
                            Lb_12.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_7.Text = ""
                        End If
                    End If

                    ' This runs after any branch, including when the user answers No.
                    indexlistv = ""
                    calcpaque()
                    rLbx_1.Focus()
                End If
            Else
                ' Non-numeric input is reported and discarded.
                MessageBox.Show(av_111)
                TB_7.Text = ""
            End If

        End If
    End Sub


End Class
