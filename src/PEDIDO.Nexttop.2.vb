' Totals column 6 of "NOMINA" or "Hora" rows into base_salud_pension, then sets columns 6 and 7 of
' rows coded "54" or "55" to minus that percentage (column 4) of it.
Option Compare Text

Imports System.Drawing.Printing

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub recalcular_base_sp()
        base_salud_pension = 0
        For item = 1 To rrLbx_5.Items.Count
            If rrLbx_5.Items.Item(item - 1).SubItems(2).Text.IndexOf("NOMINA") >= 0 Or rrLbx_5.Items.Item(item - 1).SubItems(2).Text.IndexOf("Hora") >= 0 Then
                base_salud_pension += CDbl(rrLbx_5.Items.Item(item - 1).SubItems(6).Text)
            End If
        Next
        ' Runs after the full sum so every coded row uses the same total.
        For item = 1 To rrLbx_5.Items.Count
            If rrLbx_5.Items.Item(item - 1).SubItems(1).Text = "54" Or rrLbx_5.Items.Item(item - 1).SubItems(1).Text = "55" Then
                ' Example: base 1000 and column 4 "4" give -40.
                rrLbx_5.Items(item - 1).SubItems(6).Text = CStr(base_salud_pension * CDbl(rrLbx_5.Items.Item(item - 1).SubItems(4).Text) / 100 * -1)
                rrLbx_5.Items(item - 1).SubItems(7).Text = CStr(base_salud_pension * CDbl(rrLbx_5.Items.Item(item - 1).SubItems(4).Text) / 100 * -1)
            End If
        Next

    End Sub

End Class
