' Shows an amount due and takes the amount paid to show the change. On load the total is shown
' without decimals and the input box gets focus. Enter in that box computes the change, and Alt+Q
' or Alt+A closes the form.
Option Compare Text

Public Class CASH

    ''' <summary>
    ''' Load reads this, so set it before the form is shown.
    ''' </summary>
    Public valor_total As Double
    Public valor_pagado As Double
    Public valor_return As Double


    Private Sub CASH_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Lb_1.Text = FormatNumber(valor_total, 0)

        rLb_2.Text = av_101
        rLb_3.Text = av_102
        TB_2.Focus()
    End Sub

    Private Sub CASH_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyData = (Keys.Q Or Keys.Alt) Then Me.Close()
        If e.KeyData = (Keys.A Or Keys.Alt) Then Me.Close()


    End Sub

    Private Sub TB_2_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_2.KeyDown
        If e.KeyCode = Keys.Enter Then


            If TB_2.Text <> "" Then

                If IsNumeric(TB_2.Text) Then
                    valor_pagado = CDbl(TB_2.Text)
                    vr_recibido = valor_pagado
                    TB_2.Text = FormatNumber(valor_pagado, 0)
                    ' For example, a total of 50000 and 60000 paid gives 10000; underpaying gives
                    ' a negative value.
                    valor_return = valor_pagado - valor_total
                    Lb_3.Text = FormatNumber(valor_return, 0)
                Else
                    ' Non-numeric input leaves valor_pagado and vr_recibido at their previous
                    ' values.
                    MessageBox.Show(av_103)
                    TB_2.Text = ""
                    Lb_3.Text = "0"
                End If
            End If
        End If
    End Sub

End Class
