Option Compare Text

''' <summary>
''' The tax authority's resolution of one numbering series (cr_table30): number, dates, range and
''' technical key. SINC sets tipo_Res ("FAC", "DOC_SOP" or "NOMINA") and tip_cons_sel, the series,
''' which is also the prefix of its documents, before Show.
''' </summary>
Public Class RESOL_FE
    Public tipo_Res As String
    Public tip_cons_sel As String

    Private Sub RESOL_FE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If tipo_Res = "DOC_SOP" Then
            Me.Text = av_441
        ElseIf tipo_Res = "NOMINA" Then
            Me.Text = av_443
        Else
            Me.Text = av_438
        End If
        ' Payroll has no numbering resolution, and only invoices carry a technical key.
        rLb_2.Visible = tipo_Res <> "NOMINA" : TB_2.Visible = rLb_2.Visible
        rLb_3.Visible = rLb_2.Visible : TB_3.Visible = rLb_2.Visible
        rLb_4.Visible = rLb_2.Visible : TB_4.Visible = rLb_2.Visible
        rLb_7.Visible = tipo_Res = "FAC" : TB_7.Visible = rLb_7.Visible
        Lb_1.Text = tip_cons_sel
        leer_resolucion()
    End Sub

    Private Sub RESOL_FE_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = (Keys.A Or Keys.Alt) Then grabar_resolucion()
        If e.KeyData = (Keys.Q Or Keys.Alt) Then Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        grabar_resolucion()
    End Sub

    ''' <summary>
    ''' Fills the fields from the series' row. Without a row (a series not saved yet) it shows av_352
    ''' and the save button stays disabled.
    ''' </summary>
    Private Sub leer_resolucion()
        On Error GoTo ERR1
        conexionppal()
        Sql.CommandText = "Select RESOLUCION, FECHA_RES, VIGENCIA, [DESDE#], [HASTA#], CLAVE_TECNICA from cr_table30 Where COMPANY = @company AND TIP_CONS = @tip_cons"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Parameters.AddWithValue("@tip_cons", tip_cons_sel)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        Button4.Enabled = recSet.HasRows
        If recSet.HasRows Then
            recSet.Read()
            TB_2.Text = recSet(0) & ""
            If Not IsDBNull(recSet(1)) Then TB_3.Text = Format(recSet(1), "yyyy-MM-dd")
            If Not IsDBNull(recSet(2)) Then TB_4.Text = Format(recSet(2), "yyyy-MM-dd")
            TB_5.Text = recSet(3) & ""
            TB_6.Text = recSet(4) & ""
            TB_7.Text = recSet(5) & ""
        End If
        recSet.Close()
        datConnection.Close()
        If Button4.Enabled = False Then
            MessageBox.Show(av_352, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Exit Sub
ERR1:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Checks the shown fields, asks, and writes them to the series' row; the series' sync flag
    ''' (group 6) is raised as CLIENTE does when it saves a series.
    ''' </summary>
    Private Sub grabar_resolucion()
        On Error GoTo ERR1
        If Button4.Enabled = False Then Exit Sub
        For Each campo As TextBox In {TB_2, TB_3, TB_4, TB_5, TB_6, TB_7}
            If campo.Visible And Trim(campo.Text) = "" Then
                Dim etiqueta As Label = Controls("rLb_" & Mid(campo.Name, 4))
                MsgBox(aviso9 & " " & etiqueta.Text & " " & aviso10, MsgBoxStyle.Exclamation, "CysaRio")
                campo.Focus()
                Exit Sub
            End If
        Next
        If TB_3.Visible And (IsDate(TB_3.Text) = False Or IsDate(TB_4.Text) = False) Then
            MsgBox(aviso6, MsgBoxStyle.Exclamation, "CysaRio")
            Exit Sub
        End If
        If Not IsNumeric(TB_5.Text) Or Not IsNumeric(TB_6.Text) Then
            MsgBox("El rango de numeración no es válido.", MsgBoxStyle.Exclamation, "CysaRio")
            Exit Sub
        End If
        If CDbl(TB_6.Text) < CDbl(TB_5.Text) Then
            MsgBox("El rango de numeración no es válido.", MsgBoxStyle.Exclamation, "CysaRio")
            Exit Sub
        End If
        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, CType(Estilo, MsgBoxStyle), Título)
        If Respuesta <> vbYes Then Exit Sub
        conexionppal()
        Sql.CommandText = "UPDATE cr_table30 SET RESOLUCION = @res, FECHA_RES = @fecha_res, VIGENCIA = @vigencia, [DESDE#] = @desde, [HASTA#] = @hasta, CLAVE_TECNICA = @clave " &
            "WHERE COMPANY = @company AND TIP_CONS = @tip_cons exec [spProcedimiento21] @company, '6', ''"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@res", TB_2.Text)
        ' Dates go as text in year/month/day order, as SINC sends the certificate's expiry; a
        ' series that never had a resolution date keeps none.
        Sql.Parameters.AddWithValue("@fecha_res", If(IsDate(TB_3.Text), Format(CDate(TB_3.Text), "yyyy/MM/dd"), DBNull.Value))
        Sql.Parameters.AddWithValue("@vigencia", If(IsDate(TB_4.Text), Format(CDate(TB_4.Text), "yyyy/MM/dd"), DBNull.Value))
        Sql.Parameters.AddWithValue("@desde", CLng(TB_5.Text))
        Sql.Parameters.AddWithValue("@hasta", CLng(TB_6.Text))
        Sql.Parameters.AddWithValue("@clave", TB_7.Text)
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Parameters.AddWithValue("@tip_cons", tip_cons_sel)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        recSet.Close()
        datConnection.Close()
        MessageBox.Show(aviso19 & tip_cons_sel, "CysaRio", MessageBoxButtons.OK)
        Exit Sub
ERR1:
        Sql.Parameters.Clear()
        If recSet IsNot Nothing AndAlso recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
