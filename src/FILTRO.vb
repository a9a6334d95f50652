Option Compare Text
Public Class FILTRO
    ''' <summary>
    ''' The column of the report's table (ds.Tables(0), bound to REPORTES' grid) whose values are
    ''' filtered. REPORTES.filtrarcol sets it, with the column's caption in rLb_1.
    ''' </summary>
    Public columna As String

    Private Sub FILTRO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = (Keys.Alt Or Keys.Q) Then Me.Close()
    End Sub

    Private Sub TB_1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_1.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        e.SuppressKeyPress = True
        ' Enter keeps the rows whose value in the column contains the text; an empty text shows all
        ' the rows again. The LIKE wildcards typed are taken as plain characters.
        If TB_1.Text = "" Then
            ds.Tables(0).DefaultView.RowFilter = ""
        Else
            Dim texto As String = String.Concat(TB_1.Text.Replace("'", "''").Select(Function(c) If("[]*%".Contains(c), "[" & c & "]", c.ToString)))
            ds.Tables(0).DefaultView.RowFilter = "CONVERT([" & columna & "], 'System.String') LIKE '%" & texto & "%'"
        End If
        REPORTES.Lb_8.Text = ds.Tables(0).DefaultView.Count.ToString() & av_68
    End Sub
End Class
