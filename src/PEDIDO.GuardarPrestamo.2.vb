' Saves three kinds of records from the order form to SQL Server: a loan through
' spProcedimiento96, the rows of the rLbx_2 list into cr_table5det, and an expense into
' cr_table14. Each routine follows the same path. It validates fields, stopping with focus on the
' first failing control. It then opens datConnection via conexionppal, sets modific by looking for
' an existing document, and asks for confirmation with No as the default. Only after that does it
' insert or modify, call limpiar and close the connection. All three reuse the form-level Sql
' command, recSet reader and datConnection, so parameters are cleared after each execution and the
' reader is closed before the next one. Option Compare Text makes plain string comparisons such as
' modific = "SI" case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Imports ClosedXML.Excel

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves a new loan or modifies an existing one. TextBox52 holds the existing document number
    ''' used for the lookup, and modificando must be "S" for an existing loan to be changed.
    ''' </summary>
    Private Sub sav_Prestamo()
        On Error GoTo errsav_
        ' A True result from validacionSQL means the text was rejected, so the routine returns
        ' with focus on that control before any database work.
        If validacionSQL(CB_30.Text, av_154) = True Then CB_30.Focus() : Exit Sub
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then TB_10.Focus() : Exit Sub
        ' Each required-field check applies only while its control is visible, so hidden fields
        ' may stay empty. The message joins aviso9, the field's caption label and aviso10.
        If Lb_12.Text = "" And Lb_12.Visible Then MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical) : Exit Sub
        If CB_30.Text = "" And CB_30.Visible Then MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical) : CB_30.Focus() : Exit Sub
        If TB_41.Text = "" And TB_41.Visible Then MsgBox(aviso9 & " " & rLb_41.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_41.Focus() : Exit Sub
        If TB_14.Text = "" And TB_14.Visible Then MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_14.Focus() : Exit Sub
        If TB_7.Text = "" And TB_7.Visible Then MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_7.Focus() : Exit Sub
        If TB_8.Text = "" And TB_8.Visible Then MsgBox(aviso9 & " " & rLb_8.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_8.Focus() : Exit Sub
        If TB_9.Text = "" And TB_9.Visible Then MsgBox(aviso9 & " " & rLb_9.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_9.Focus() : Exit Sub

        ' Rewrites TB_8 as a whole number using regional grouping, e.g. 1234.6 becomes 1,235 under
        ' comma grouping. This text is what is sent as @camp7.
        TB_8.Text = FormatNumber(TB_8.Text, 0)
        ' val5 is a form-level field that savAsigNov also writes in its loop, so whatever was last
        ' stored there replaces TB_9 and is sent as @camp9.
        TB_9.Text = val5
        'validaciones del prestamo
        conexionppal()
        ' Only the presence of a row matters: any cr_table32 row with this DOC_COMP for the
        ' company marks the loan as already saved.
        Sql.CommandText = "Select DOCUMENT from [cr_table32] Where DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        ' Parameters are cleared right after execution because the same Sql command object carries
        ' every statement in these routines.
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        ' The reader must be closed before the next ExecuteReader on the same connection.
        recSet.Close()
        ' vbDefaultButton2 makes No the default, so pressing Enter cancels. Any answer but Yes
        ' goes straight to closing the connection.
        Mensaje = aviso14 : Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Título = aviso13 : Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' The title is saved so it can be restored after the save and in errsav_.
            titulo = Me.Text
            Cursor = Cursors.WaitCursor
            ProgressBar1.Visible = True
            ProgressBar1.Value = 1
            If modific = "NO" Then
                ' The procedure's return code is selected as a one-row result so it can be read
                ' back through the reader. @camp1 is "0" on this path and "1" on the modify path
                ' below.
                Sql.CommandText = "DECLARE" & vbTab & "@return_value int " & _
                                  "EXEC @return_value = [dbo].[spProcedimiento96] @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@camp8,@camp9,@camp10,@camp11,@camp12,@camp13 " & _
                                  "SELECT  'Return Value' = @return_value"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = usuario
                ' Keys are prefixed with the company code. For company 01, Lb_12 "123" becomes
                ' "01_123", and CB_30 "CAJA" becomes "01CAJA" with no separator.
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & "_" & Lb_12.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_41.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TB_8.Text
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = TB_7.Text
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_9.Text
                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                ' CDate parses Lb_3 under the current culture, and the date is resent as
                ' year/month/day text. An unparseable label raises an error that lands in errsav_.
                Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = Format(CDate(Lb_3.Text), "yyyy/MM/dd").ToString
                ' The last two arguments are empty on insert. On modify they carry the existing
                ' document number and the user.
                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = ""
                Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()
                    ' The first column of the returned row is the procedure's return value,
                    ' appended to the success text.
                    MsgBox("GRABADO CORRECTAMENTE EL PRESTAMO: " & recSet.Item(0).ToString, MsgBoxStyle.Information, "POS Mobile")
                Else
                    MsgBox("PRESTAMO NO SE GRABO", MsgBoxStyle.Critical, "POS Mobile")
                End If
                recSet.Close()

            ElseIf modific = "SI" And modificando = "" Then
                ' An existing loan with modificando empty is not sent to the procedure. Only
                ' av_335 is shown, though the form is still cleared below.
                MsgBox(av_335, MsgBoxStyle.Information, "POS Mobile")
            ElseIf modific = "SI" And modificando = "S" Then
                Sql.CommandText = "DECLARE" & vbTab & "@return_value int " &
                                  "EXEC @return_value = [dbo].[spProcedimiento96] @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@camp8,@camp9,@camp10,@camp11,@camp12,@camp13 " &
                                  "SELECT  'Return Value' = @return_value "
                ' On modify @camp3 is left empty and the user goes in @camp13 instead, next to the
                ' document number in @camp12.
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
                Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()
                    MsgBox(" MODIFICADO CORRECTAMENTE EL PRESTAMO: " & recSet.Item(0).ToString, MsgBoxStyle.Information, "POS Mobile")
                Else : MsgBox("PRESTAMO NO SE MODIFICO", MsgBoxStyle.Critical, "POS Mobile")
                End If
                recSet.Close()
            End If
            ' limpiar runs on every confirmed path, including the av_335 one.
            limpiar()
            ProgressBar1.Visible = False
            Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' Reached whether or not the user confirmed, so the connection opened by conexionppal is
        ' closed on both paths.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Exit Sub
' Restores cursor and title, then releases the shared parameters, reader and connection so the
' next save starts clean. titulo may hold an earlier value if the error came before confirmation.
errsav_:
        Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Stores every row of rLbx_2 as a detail line of the company-prefixed document in Lb_12,
    ''' either inserting fresh lines or replacing the existing set.
    ''' </summary>
    Private Sub savAsigNov()
        On Error GoTo errsavAsigNov
        Dim h As Integer

        ' At least one list row is required, since each row becomes one cr_table5det line.
        If rLbx_2.Items.Count < 1 Then MsgBox(av_105, vbCritical) : Exit Sub

        If TB_14.Text = "" Then MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_14.Focus() : Exit Sub
        If Lb_12.Text = "" And Lb_12.Visible Then MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_14.Focus() : Exit Sub

        'Validaciones para saber si es insert o modifica
        conexionppal()
        ' TOP 1 is enough because only whether any detail line exists for the document matters.
        Sql.CommandText = "Select TOP 1 DOCUMENT from [cr_table5det] Where DOCUMENT = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI" : MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else : modific = "NO"
        End If
        recSet.Close()
        Mensaje = aviso14 : Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Título = aviso13 : Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then

            If modific = "NO" Then
                ' h runs from 1 to Count and reads item h - 1, so 3 rows read items 0, 1 and 2.
                ' Sub-item 1 supplies DOCUMENT2 and sub-item 3 the amount.
                For h = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items.Item(h - 1).SubItems(1).Text
                    val5 = rLbx_2.Items.Item(h - 1).SubItems(3).Text

                    Me.Text = ".......INSERTING DATA TABLA5DET......"
                    Sql.CommandText = "insert into cr_table5det (DOCUMENT, DOCUMENT2, COMPANY, VALOR1) values(@camp1, @camp2, @camp3, @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
                    ' The list's amount text is sent in a Float parameter, so it must be numeric.
                    ' Otherwise the insert fails and control jumps to errsavAsigNov.
                    Sql.Parameters.Add("@camp4", SqlDbType.Float).Value = val5
                    ' ExecuteReader runs the insert, and the empty reader is closed at once so the
                    ' next row can use the connection.
                    Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear() : recSet.Close()
                Next
                mensajefin = aviso20
            ElseIf modific = "SI" Then
                Me.Text = ".......UPDATING DATA TABLA5DET......"
                ' Modifying deletes every detail line of the document and reinserts the whole
                ' list, so rows removed from the list also disappear from the table.
                Sql.CommandText = "Delete from [cr_table5det] where DOCUMENT = @camp1 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear() : recSet.Close()
                For h = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items.Item(h - 1).SubItems(1).Text
                    val5 = rLbx_2.Items.Item(h - 1).SubItems(3).Text

                    Me.Text = ".......INSERTING DATA TABLA5DET......"
                    Sql.CommandText = "insert into cr_table5det (DOCUMENT, DOCUMENT2, COMPANY, VALOR1) values(@camp1, @camp2, @camp3, @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_12.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp4", SqlDbType.Float).Value = val5
                    Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear() : recSet.Close()
                Next
                mensajefin = aviso32
            End If

            limpiar()
            Cursor = Cursors.Default
            Me.Text = titulo
            MsgBox(mensajefin, MsgBoxStyle.Information, "POS Mobile")
        End If

        ' Closed on both the confirmed and cancelled paths.
        datConnection.Close()
        Exit Sub
errsavAsigNov:
        Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves an expense into cr_table14, numbering new ones from the company's highest DOC_COMP.
    ''' </summary>
    Private Sub savGasto()
        On Error GoTo savGasto_err
        ' val1 holds the amount written to VALOR, so a zero amount counts as missing even when
        ' TB_5 has text.
        If TB_5.Text = "" Or val1 = 0 Then MsgBox(aviso9 & " " & rLb_5.Text & " " & aviso10, MsgBoxStyle.Critical) : TB_5.Focus() : Exit Sub
        If CB_30.Text = "" And CB_30.Visible Then MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical) : CB_30.Focus() : Exit Sub
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then TB_10.Focus() : Exit Sub
        If validacionSQL(CB_30.Text, av_154) = True Then CB_30.Focus() : Exit Sub

        If validacionSQL(TextBox52.Text, av_154) = True Then TextBox52.Focus() : Exit Sub

        'validaciones para insert o modificacion
        conexionppal()
        ' Guards against parameters left on the shared command before @camp3 and @camp2 are added
        ' by name.
        Sql.Parameters.Clear()

        Sql.CommandText = "Select DOCUMENT from [cr_table14] Where DOC_COMP = @camp3 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
        ' An existing document only counts when TextBox52 is non-empty, so a blank number always
        ' takes the insert path.
        If recSet.HasRows = True And TextBox52.Text <> "" Then modific = "SI" : MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile") Else modific = "NO"
        recSet.Close()

        Mensaje = aviso14 : Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Título = aviso13 : Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            fecha_pago = CDate(Lb_3.Text)

            ' The next number is the company's highest DOC_COMP plus one. IsNull turns no rows
            ' into 0, so the first expense gets 1 and a maximum of 57 gives 58. It is computed
            ' even on the modify paths, where it goes unused.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table14] Where COMPANY = @camp2"
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear() : recSet.Read()
            consec = recSet.Item(0) + 1
            recSet.Close()

            If modific = "NO" Then
                ' PERIODO and CUENTA are written as empty literals. The remaining values come from
                ' the named parameters below.
                Sql.CommandText = "insert into cr_table14 (DOC_COMP, USUARIO, PERIODO, CUENTA, COMPANY, VALOR, OBSERV, BANK, FECHA_FRA) values(@camp6, @camp7,'', '', @camp2, @camp8, @camp1, @camp4, @camp5)"
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = consec.ToString
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp8", SqlDbType.Float).Value = val1
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")

                Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
                recSet.Close()

                mensajefin = aviso20 & consec.ToString
                ' consec is incremented only after mensajefin is built, so the message shows the
                ' number just stored.
                consec = consec + 1
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And InStr(1, permisos, "47S", CompareMethod.Text) > 0 And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE14......"
                ' DOC_COMP stays as is, and getdate() plus the current user are recorded in the
                ' modification columns.
                Sql.CommandText = "Update [cr_table14] Set VALOR = @camp8, OBSERV = @camp1, BANK= @camp4, [NOW MODIFI] = getdate(), [USER MODIFIC] = @camp7, FECHA_FRA = @camp5 WHERE DOC_COMP = @camp3 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp8", SqlDbType.Float).Value = val1
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                Sql.Connection = datConnection : recSet = Sql.ExecuteReader : Sql.Parameters.Clear()
                recSet.Close()
                ' The close after the If repeats this harmlessly, since SqlConnection.Close on a
                ' closed connection does nothing.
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
' Releases the shared parameters, reader and connection before reporting Err.Description.
savGasto_err:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
