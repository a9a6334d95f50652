' Saves the rows listed in rLbx_2 to the database in two ways: sav_cruce_pv writes them as detail
' rows of cr_table19det_cr, and sav_Trasl writes them to cr_table20 together with two combo-box
' values, a note and a date. Each routine checks the form, calls conexionppal, checks whether the
' document already exists to set modific, and asks for confirmation before writing. A new document
' is inserted row by row. An existing one is deleted and reinserted inside a transaction, which
' the error handler rolls back. Both routines share the form-level Sql command, the recSet reader
' and datConnection, so parameters are cleared after every execution. Option Compare Text makes
' string comparisons such as modific = "SI" and the combo check ignore case.
Option Compare Text
Imports System.Data.SqlClient
Imports ClosedXML.Excel

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every rLbx_2 row into cr_table19det_cr. When TextBox52 names a document that already
    ''' has detail rows, those rows are replaced instead, but only for users whose permisos contain
    ''' "37S".
    ''' </summary>
    Private Sub sav_cruce_pv()
        ' Any runtime error jumps to fallo_down, which resets the cursor and title, closes an open
        ' reader, rolls back an open transaction and shows Err.Description.
        On Error GoTo fallo_down
        ' Declared before any work so the handler can tell whether a transaction was started; it
        ' stays Nothing on the insert-only path.
        Dim tran As SqlTransaction = Nothing

        ' An empty list is rejected before conexionppal is called, so nothing needs cleanup.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If

        ' When validacionSQL returns True the text is rejected: the field gets focus and nothing
        ' is saved.
        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If

        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If
        Call conexionppal()

        ' An empty TextBox52 means a new document, so the lookup query is skipped.
        If TextBox52.Text = "" Then
            modific = "NO"
        Else
            ' The join returns rows only when the document exists in cr_table19 and also has
            ' detail rows in cr_table19det_cr for this company. A header with no detail rows
            ' counts as new.
            Sql.CommandText = "Select A19.[DOC_COMP] from [cr_table19] A19, [cr_table19det_cr]
                C19 where A19.DOCUMENT = C19.DOCUMENT And A19.COMPANY =  @emp And A19.DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            ' Sql is shared by every query on the form, so its parameters are cleared right after
            ' execution. Otherwise the next Add of @camp1 or @emp would leave duplicate names on
            ' the command.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                modific = "SI"
                MsgBox(aviso15, vbExclamation, "CalvaTo")
            Else
                modific = "NO"
            End If
            recSet.Close()
        End If

        ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            If modific = "NO" Then

                ' ListView items are zero-based while the loop counts from 1, hence i - 1. With 3
                ' rows, i runs 1..3 and reads items 0..2. Column 1 gives COMPRA, 3 the amount, 4
                ' the DOCUMENT and 5 the TIPO.
                Dim lineas As Integer = rLbx_2.Items.Count
                For i = 1 To lineas
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    ' On this path each insert runs outside a transaction. A non-numeric amount
                    ' makes CDbl raise an error that jumps to fallo_down, and the rows inserted by
                    ' earlier iterations stay in place.
                    val1 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(5).Text
                    Sql.CommandText = "insert into [cr_table19det_cr] (DOCUMENT, COMPANY, COMPRA,  VR_1, USUARIO, TIPO ) values(@camp3, @emp, @camp1, @val1, @usu, @camp2)"
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@val1", SqlDbType.Float).Value = val1
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    ' ExecuteReader runs the insert. The reader it returns must be closed before
                    ' the shared command can run again on the same connection.
                    recSet = Sql.ExecuteReader

                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                mensajefin = aviso20 & ant_select
                datConnection.Close()
                ' consec is advanced only after a new document is saved.
                consec = consec + 1
            Else
                ' InStr with compare mode 1 compares as text, so "37s" also grants the right.
                ' Without it, mensajefin gets av_100 and nothing is written.
                If InStr(1, permisos, "37S", 1) = 0 Then
                    mensajefin = av_100
                Else
                    If modific = "SI" Then
                        ' The delete is keyed on the DOCUMENT from the first row's column 4, so
                        ' every stored detail row of that document for the company is removed
                        ' before the list is reinserted.
                        c3 = rLbx_2.Items(0).SubItems(4).Text
                        c2 = rLbx_2.Items(0).SubItems(5).Text

                        ' The delete and the reinserts share one transaction. If any step fails,
                        ' the handler's rollback keeps the old detail rows.
                        tran = datConnection.BeginTransaction()
                        Sql.Transaction = tran
                        Sql.CommandText = "Delete from [cr_table19det_cr] where DOCUMENT = @camp3 AND COMPANY = @emp"
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c3
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader

                        Sql.Parameters.Clear()
                        recSet.Close()

                        Dim lineas = rLbx_2.Items.Count
                        For i = 1 To lineas
                            c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                            val1 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                            c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                            c2 = rLbx_2.Items(i - 1).SubItems(5).Text

                            Sql.CommandText = "insert into [cr_table19det_cr] (DOCUMENT, COMPANY, COMPRA, VR_1, USUARIO, TIPO ) values(@camp3, @emp, @camp1, @val1, @usu, @camp2)"
                            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c3
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                            Sql.Parameters.Add("@val1", SqlDbType.Float).Value = val1
                            Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader

                            Sql.Parameters.Clear()
                            recSet.Close()
                        Next
                        ' After Commit, the finished transaction is detached from the shared
                        ' command so later commands do not carry it.
                        tran.Commit()
                        Sql.Transaction = Nothing
                        tran = Nothing
                        datConnection.Close()
                        mensajefin = aviso19 & TextBox52.Text
                    End If
                End If
            End If
            Call limpiar()
            ' mensajefin holds the result message set by whichever branch ran above.
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' This is also reached when the user answers No, so the connection is closed on every
        ' normal exit.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Exit Sub
fallo_down:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' IsClosed is Boolean, and comparing it with 0 is True while the reader is still open.
        If recSet.IsClosed = 0 Then
            recSet.Close()
        End If
        If tran IsNot Nothing Then
            ' A completed transaction has no Connection, so this check skips Rollback when the
            ' error came after Commit.
            If tran.Connection IsNot Nothing Then
                tran.Rollback()
            End If
            Sql.Transaction = Nothing
            tran = Nothing
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Records every rLbx_2 row in cr_table20 under one DOC_COMP number, with the trimmed TB_10
    ''' text, the CB_45 and CB_31 values, fecha_pago and the user. An existing DOC_COMP taken from
    ''' TextBox52 is replaced only when modificando is "S".
    ''' </summary>
    Private Sub sav_Trasl()
        On Error GoTo fallo_down
        Dim tran As SqlTransaction = Nothing

        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If
        ' TB_4, CB_31 and CB_45 are required only while visible; a hidden empty control passes.
        If TB_4.Text = "" And TB_4.Visible = True Then
            MsgBox(aviso9 & " " & rLb_4.Text & " " & aviso10, vbCritical)
            TB_4.Focus()
            Exit Sub
        End If

        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, vbCritical)
            CB_31.Focus()
            Exit Sub
        End If

        If CB_45.Text = "" And CB_45.Visible = True Then
            MsgBox(aviso9 & " " & rLb_45.Text & " " & aviso10, vbCritical)
            CB_45.Focus()
            Exit Sub
        End If

        ' The two combo values must differ. Under Option Compare Text, "Main" and "MAIN" count as
        ' equal, and two empty boxes are rejected here as well.
        If CB_45.Text = CB_31.Text Then
            MsgBox(aviso9 & " " & rLb_45.Text & " " & aviso10, vbCritical)
            CB_45.Focus()
            Exit Sub
        End If

        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        Call conexionppal()

        ' Unlike sav_cruce_pv, this lookup runs even when TextBox52 is empty.
        Sql.CommandText = "Select DOCUMENT from [cr_table20] Where DOC_COMP = @camp2 AND COMPANY = @emp"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, vbExclamation, "CysaRio")
        Else
            modific = "NO"
        End If
        recSet.Close()

        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor

            Me.Text = ".......RUN QUERY CONSEC......"
            ' The next number is the company's highest DOC_COMP plus one. A maximum of 41 gives
            ' consec 42, and with no rows IsNull yields 0, so the first document is 1. It is
            ' computed on both paths but used only for new documents.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table20] Where COMPANY = @emp"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            Sql.Parameters.Clear()
            ' Read moves the reader onto the single aggregate row before recSet(0) is read.
            recSet.Read()
            consec = recSet(0) + 1

            recSet.Close()

            If modific = "NO" Then
                Dim lineas As Integer = rLbx_2.Items.Count
                For i = 1 To lineas
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val5 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    Me.Text = ".......INSERTING DATA TABLA20......"
                    Sql.CommandText = "insert into [cr_table20] (DOC_COMP, COMPANY, PTO, CANT, BODENT, BODSAL, FECHAING, OBSERV, USUARIO) values(@camp2, @emp, @camp5, @cant, @camp3, @camp4, @fecha, @camp1, @usu)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    ' All rows of a new document share the same consec value as DOC_COMP. Only PTO
                    ' and CANT change from row to row.
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = consec
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_31.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@cant", SqlDbType.Float).Value = val5
                    ' fecha_pago is sent as VarChar text in yyyy/MM/dd layout, not as a typed
                    ' date.
                    Sql.Parameters.Add("@fecha", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader

                    Sql.Parameters.Clear()
                    recSet.Close()
                Next

                ' The message shows the number just used, after which consec is advanced by one.
                mensajefin = aviso20 & consec.ToString
                datConnection.Close()
                consec = consec + 1

            Else
                ' Replacing an existing document needs modificando "S". When modificando is empty,
                ' only av_335 is reported and nothing is written.
                If modific = "SI" And modificando = "" Then
                    mensajefin = av_335
                ElseIf modific = "SI" And modificando = "S" Then
                    ' The delete and the reinserts run in one transaction, so the handler's
                    ' rollback keeps the previous rows if any insert fails.
                    tran = datConnection.BeginTransaction()
                    Sql.Transaction = tran
                    Sql.CommandText = "Delete from [cr_table20] where DOC_COMP = @camp2 AND COMPANY = @emp"
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader

                    Sql.Parameters.Clear()
                    recSet.Close()

                    Dim lineas = rLbx_2.Items.Count
                    For i = 1 To lineas
                        c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                        val5 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                        Me.Text = ".......INSERTING DATA TABLA20......"
                        Sql.CommandText = "insert into [cr_table20] (DOC_COMP, COMPANY, PTO, CANT, BODENT, BODSAL, FECHAING, OBSERV, USUARIO) values(@camp2, @emp, @camp5, @cant, @camp3, @camp4, @fecha, @camp1, @usu)"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                        ' Reinserted rows keep the DOC_COMP typed in TextBox52 instead of taking a
                        ' new consec.
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_45.Text
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_31.Text
                        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@cant", SqlDbType.Float).Value = val5
                        Sql.Parameters.Add("@fecha", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                        Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader

                        Sql.Parameters.Clear()
                        recSet.Close()
                    Next

                    ' After Commit, the transaction is cleared from the shared command and the
                    ' connection is closed before the message is shown.
                    tran.Commit()
                    Sql.Transaction = Nothing
                    tran = Nothing
                    datConnection.Close()
                    mensajefin = aviso19 & TextBox52.Text
                End If

            End If
            Call limpiar()
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call limpiar()

            ProgressBar1.Visible = False

            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' This covers the No answer and the av_335 case, which leave the connection open until
        ' here.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Exit Sub
' The cleanup matches sav_cruce_pv: parameters are cleared first so the shared command starts
' empty on its next use, and Rollback is attempted only while the transaction still has a
' connection.
fallo_down:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If recSet.IsClosed = 0 Then
            recSet.Close()
        End If
        If tran IsNot Nothing Then
            If tran.Connection IsNot Nothing Then
                tran.Rollback()
            End If
            Sql.Transaction = Nothing
            tran = Nothing
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
