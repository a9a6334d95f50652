' Three save routines of the PEDIDO form follow the same path. Each validates fields and stops at
' the first failure, then opens the connection through conexionppal. It checks whether the
' document already exists to set modific to "SI" or "NO", asks for confirmation, then inserts or
' modifies, clears the form with limpiar and closes datConnection. They share the form-level Sql
' command, recSet reader and datConnection, so each query clears Sql.Parameters after running so
' that the next one starts with only its own parameters. Option Compare Text makes the string
' tests case-insensitive, and fields carry state between calls: savAsigNov leaves its last row's
' amount in val5, which sav_Prestamo copies into TB_9.
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves through spProcedimiento96: mode "0" inserts when no cr_table32 row matches TextBox52
    ''' for the company, and mode "1" modifies when one does and modificando is "S". Any runtime
    ''' error jumps to falloerror.
    ''' </summary>
    Private Sub sav_Prestamo()
        On Error GoTo falloerror
        ' validacionSQL runs on CB_30 and the trimmed TB_10 before the required-field tests; a
        ' True result here only moves focus and returns.
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        ' Required fields are tested in order and only while visible, so a hidden one may stay
        ' empty; the first empty one gets the aviso9/aviso10 message and focus, except Lb_12,
        ' which gets no focus.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        ElseIf CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        ElseIf TB_41.Text = "" And TB_41.Visible = True Then
            MsgBox(aviso9 & " " & rLb_41.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_41.Focus()
            Exit Sub
        ElseIf TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        ElseIf TB_7.Text = "" And TB_7.Visible = True Then
            MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_7.Focus()
            Exit Sub
        ElseIf TB_8.Text = "" And TB_8.Visible = True Then
            MsgBox(aviso9 & " " & rLb_8.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_8.Focus()
            Exit Sub
        ElseIf TB_9.Text = "" And TB_9.Visible = True Then
            MsgBox(aviso9 & " " & rLb_9.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_9.Focus()
            Exit Sub
        End If
        ' FormatNumber with 0 decimals rounds and applies regional grouping, e.g. "1234.6" becomes
        ' "1,235" under en-US; non-numeric text raises an error into falloerror.
        TB_8.Text = FormatNumber(TB_8.Text, 0)
        ' val5 is also written by savAsigNov's loop, so TB_9 gets whatever value was last assigned
        ' there.
        TB_9.Text = val5
        ' Conexion
        conexionppal()
        ' Any row with this DOC_COMP for the company sets modific to "SI" and warns with aviso15;
        ' that flag picks the insert or modify call below.
        Sql.CommandText = "Select DOCUMENT from [cr_table32] Where DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        recSet.Close()

        Mensaje = aviso14
        ' Pressing Enter cancels the save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' The caption is kept in titulo so that it can be restored after the save and in
            ' falloerror.
            titulo = Text
            Cursor = Cursors.WaitCursor
            ProgressBar1.Visible = True
            ProgressBar1.Value = 1
            If modific = "NO" Then 'si no existe el documento inserta
                ' The batch selects the procedure's return value as its last result; success shows
                ' column 0 of the first row read, and no rows reports failure. Mode "0" passes
                ' usuario as @camp3 and leaves @camp12 and @camp13 empty.
                Sql.CommandText = "DECLARE" & vbTab & "@return_value int EXEC @return_value = [dbo].[spProcedimiento96] @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@camp8,@camp9,@camp10,@camp11,@camp12,@camp13 SELECT  'Return Value' = @return_value"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                ' @camp4 joins the company code and Lb_12 with an underscore, while @camp5 has
                ' none, e.g. codempresa "01", Lb_12 "7" and CB_30 "CAJA" give "01_7" and "01CAJA".
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & "_" & Lb_12.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_41.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TB_8.Text
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = TB_7.Text
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_9.Text
                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                ' CDate parses Lb_3 with the current culture and the date is sent as yyyy/MM/dd
                ' text; unparseable text raises an error into falloerror.
                Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = Format(CDate(Lb_3.Text), "yyyy/MM/dd").ToString
                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = ""

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()
                    MsgBox("GRABADO CORRECTAMENTE EL PRESTAMO: " & recSet.Item(0).ToString, MsgBoxStyle.Information, "POS Mobile")
                Else
                    MsgBox("PRESTAMO NO SE GRABO", MsgBoxStyle.Critical, "POS Mobile")
                End If
                recSet.Close()
            ElseIf modific = "SI" And modificando = "" Then
                MsgBox(av_335, MsgBoxStyle.Information, "POS Mobile")
            ElseIf modific = "SI" And modificando = "S" Then
                ' Mode "1" sends an empty @camp3, the existing number from TextBox52 as @camp12
                ' and usuario as @camp13. If modificando is neither "" nor "S", no branch runs,
                ' yet the form is still cleared below.
                Sql.CommandText = "DECLARE" & vbTab & "@return_value int EXEC @return_value = [dbo].[spProcedimiento96] @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@camp8,@camp9,@camp10,@camp11,@camp12,@camp13 SELECT  'Return Value' = @return_value "

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "1"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & "_" & Lb_12.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_41.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TB_8.Text
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = TB_7.Text
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_9.Text
                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = Format(CDate(Lb_3.Text), "yyyy/MM/dd").ToString
                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = usuario

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()
                    MsgBox(" MODIFICADO CORRECTAMENTE EL PRESTAMO: " & recSet.Item(0).ToString, MsgBoxStyle.Information, "POS Mobile")
                Else
                    MsgBox("PRESTAMO NO SE MODIFICO", MsgBoxStyle.Critical, "POS Mobile")
                End If
                recSet.Close()
            End If

            ' Reached on every confirmed path, including the ones that write nothing.
            limpiar()
            ProgressBar1.Visible = False
            Cursor = Cursors.Default
            Text = titulo
        End If
        ' Runs whether or not the user confirmed.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Exit Sub
' Restores cursor and caption, drops leftover parameters so that the shared command can be reused,
' and closes whatever is still open before reporting Err.Description.
falloerror:
        Cursor = Cursors.Default
        Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description, MsgBoxStyle.OkOnly)
    End Sub

    ''' <summary>
    ''' Writes the rLbx_2 rows as detail rows of cr_table5det under codempresa &amp; Lb_12; an
    ''' existing document is replaced by deleting its rows and inserting the whole list again.
    ''' </summary>
    Private Sub savAsigNov()
        On Error GoTo falloerror
        ' The list needs at least one row, and TB_14 is required even when hidden; an empty
        ' visible Lb_12 moves focus to TB_14.
        If Me.rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        ElseIf TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        ElseIf Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        conexionppal()
        ' This key has no underscore, unlike @camp4 in sav_Prestamo; TOP 1 is enough because only
        ' existence matters.
        Sql.CommandText = "Select TOP 1 DOCUMENT from [cr_table5det] Where DOCUMENT = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        recSet.Close()

        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then

            'bucle para grabar cr_table5det
            If modific = "NO" Then 'si no existe el documento inserta
                ' The loop runs from 1 to Count and reads index i - 1. SubItems(1), prefixed with
                ' the company code, becomes DOCUMENT2, and SubItems(3), converted by CDbl, becomes
                ' VALOR1; a non-numeric amount raises an error into falloerror.
                For i As Integer = 1 To Me.rLbx_2.Items.Count
                    c1 = Me.rLbx_2.Items(i - 1).SubItems(1).Text
                    ' After the loop val5 holds the last row's amount.
                    val5 = CDbl(Me.rLbx_2.Items(i - 1).SubItems(3).Text)
                    Text = ".......INSERTING DATA TABLA5DET......"
                    Sql.CommandText = "insert into cr_table5det (DOCUMENT, DOCUMENT2, COMPANY, VALOR1) values(@camp1, @camp2, @camp3, @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp4", SqlDbType.Float).Value = val5
                    Sql.Connection = datConnection
                    ' The insert is sent through ExecuteReader, and the reader is closed at once
                    ' so the connection can run the next command.
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                mensajefin = aviso20
            ElseIf modific = "SI" Then
                Text = ".......UPDATING DATA TABLA5DET......"
                ' Deleting first means the table then holds exactly the current list, e.g. 5
                ' stored rows and a 3-row list leave 3 rows.
                Sql.CommandText = "Delete from [cr_table5det] where DOCUMENT = @camp1 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader 'borrando
                Sql.Parameters.Clear()
                recSet.Close()
                For i As Integer = 1 To Me.rLbx_2.Items.Count
                    c1 = Me.rLbx_2.Items(i - 1).SubItems(1).Text
                    val5 = CDbl(Me.rLbx_2.Items(i - 1).SubItems(3).Text)
                    Text = ".......INSERTING DATA TABLA5DET......"
                    Sql.CommandText = "insert into cr_table5det (DOCUMENT, DOCUMENT2, COMPANY, VALOR1) values(@camp1, @camp2, @camp3, @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp4", SqlDbType.Float).Value = val5
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                mensajefin = aviso32
            End If
            ' This method never sets titulo, so Text gets whatever caption was last stored there.
            limpiar()
            Cursor = Cursors.Default
            Text = titulo
            MsgBox(mensajefin, MsgBoxStyle.Information, "POS Mobile")
        End If
        datConnection.Close()
        Exit Sub
falloerror:
        Cursor = Cursors.Default
        Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description, MsgBoxStyle.OkOnly)
    End Sub

    ''' <summary>
    ''' Saves a cr_table14 record from val1, TB_10, CB_30 and Lb_3's date. A new record gets the
    ''' next DOC_COMP for the company, while an existing one named in TextBox52 is updated only with
    ''' permission and with modificando "S".
    ''' </summary>
    Private Sub savGasto()
        On Error GoTo falloerror
        ' val1 is a form field and is the value stored as VALOR; zero counts as missing, like an
        ' empty TB_5.
        If TB_5.Text = "" Or val1 = 0 Then
            MsgBox(aviso9 & " " & rLb_5.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_5.Focus()
            Exit Sub
        ElseIf CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        ' Conexion
        conexionppal()

        Sql.Parameters.Clear()
        Sql.CommandText = "Select DOCUMENT from [cr_table14] Where DOC_COMP = @camp3 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' An empty TextBox52 always selects insert mode, even when rows with an empty DOC_COMP
        ' exist.
        If recSet.HasRows = True And TextBox52.Text <> "" Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        recSet.Close()

        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            fecha_pago = CDate(Lb_3.Text)
            ' IsNull turns a company with no rows into 0, so its first number is 1; a maximum of
            ' 41 gives consec 42. The number is computed on every confirmed save but used only by
            ' the insert.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table14] Where COMPANY = @camp2"
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = (recSet.Item(0) + 1)
            recSet.Close()
            If modific = "NO" Then 'si no existe el documento inserta
                ' PERIODO and CUENTA are written as empty literals; the parameters bind by name,
                ' so their order of addition does not matter.
                Sql.CommandText = "insert into cr_table14 (DOC_COMP, USUARIO, PERIODO, CUENTA, COMPANY, VALOR, OBSERV, BANK, FECHA_FRA) values(@camp2, @camp3,'', '', @camp6, @camp7, @camp1, @camp4, @camp5)"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = consec.ToString()
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp7", SqlDbType.Float).Value = val1
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & consec.ToString
                ' consec moves past the number just used, which the message already shows.
                consec = consec + 1
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And InStr(1, permisos, "47S", CompareMethod.Text) > 0 And modificando = "S" Then
                Text = ".......UPDATING DATA TABLE14......"
                ' getdate() stamps [NOW MODIFI] with the server's time and usuario goes to [USER
                ' MODIFIC]; DOC_COMP and COMPANY select the row.
                Sql.CommandText = "Update [cr_table14] Set VALOR = @camp7, OBSERV = @camp1, BANK= @camp4, [NOW MODIFI] = getdate(), [USER MODIFIC] = @camp6, FECHA_FRA = @camp5 WHERE DOC_COMP = @camp3 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp7", SqlDbType.Float).Value = val1
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                ' Closing again after the message is harmless, because SqlConnection.Close may be
                ' called on a closed connection.
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            ElseIf modific = "SI" Then
                mensajefin = av_100 & TextBox52.Text
            End If
            MsgBox(mensajefin, MsgBoxStyle.Information, "POS Mobile")
            limpiar()
        End If
        datConnection.Close()
        Exit Sub
' This handler leaves Cursor and Text unchanged and only clears parameters, closes the reader and
' connection, and reports the error.
falloerror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description, MsgBoxStyle.OkOnly)
    End Sub

End Class
