' Both methods save a document entered on this form and choose between a first save and an edit by
' looking up the number typed in TextBox52. Each one checks the fields, asks for a yes/no
' confirmation and takes the next number as the company's highest DOC_COMP plus one. It then
' inserts a new document, or updates the existing one only when the permission code is present and
' modificando is "S". Both share the form's Sql command, datConnection, recSet and the fields
' modific, consec, consec_id, mensajefin and titulo, so every query clears Sql.Parameters once it
' has run. Option Compare Text makes the "SI", "S" and InStr permission checks ignore case.
Option Compare Text

Imports Microsoft.VisualBasic.Strings
Imports System.Data
Imports System.Data.SqlClient
Imports System
Imports System.Drawing.Color
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one header row in cr_table19 and one detail row in cr_table19det carrying val1 as
    ''' VR_1, or updates both rows when the number in TextBox52 already exists.
    ''' </summary>
    Private Sub sav_Anticipo_Pv()


        On Error GoTo mierror
        verduplicado()

        If TB_4.Text = "" Then
            MsgBox(aviso9 & " " & rLb_4.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_4.Focus()
            Exit Sub
        ElseIf CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        ElseIf TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub

        ElseIf validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        conexionppal()


        ' Any row with this DOC_COMP marks the document as existing (modific "SI"); that choice
        ' steers every branch after the confirmation.
        Sql.CommandText = "Select DOCUMENT from [cr_table19] Where DOC_COMP = @camp2 AND COMPANY = '" & codempresa & "'"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        ' The shared command is emptied right after use, so the next statement starts with only
        ' its own parameters.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()

        'mensaje de confirmacion antes de ejecutar
        Estilo = vbYesNo + vbDefaultButton1 + 256 + 32
        Mensaje = aviso14 & aviso36
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Me.titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            
            '-----------run query consec -------------
            Me.Text = ".......RUN QUERY CONSEC......"
            ' IsNull turns an empty table into 0, so a company's first document is 1; if the
            ' highest is 57, consec becomes 58.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table19] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()


            If modific = "NO" Then

                Me.Text = ".......INSERTING DATA TABLA19......"
                ' SCOPE_IDENTITY returns the key generated by this insert, read as the reader's
                ' first column into consec_id. The payment date is written as a yyyy/MM/dd
                ' literal.
                Sql.CommandText = "insert into [cr_table19] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, TIP_COMP) values(" & consec & ", '" & codempresa & "', @camp1, '" & CStr(Format(fecha_pago, "yyyy/MM/dd")) & "', @camp3, @camp4); Select SCOPE_IDENTITY()"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                ' BANK holds the company code joined to the combo text, e.g. "01" and "X" give
                ' "01X"; the update below builds it the same way.
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Read()
                consec_id = recSet(0)


                Sql.Parameters.Clear()
                recSet.Close()


                '----------------------------------------------------------------------------------
                ' CONSULTAR CONSECUTIVO
                '----------------------------------------------------------------------------------
                Me.Text = ".......CONSULTING CONSEC......"
                ' The key of the header row just inserted, as returned by the insert, links the
                ' detail row written next.
                Sql.CommandText = "Select DOCUMENT from [cr_table19] Where DOCUMENT = @docid AND COMPANY = '" & codempresa & "'"
                Sql.Parameters.Add("@docid", SqlDbType.VarChar).Value = consec_id
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()

                '--------------DETALLE---------------------------

                Me.Text = ".......INSERTING DATA TABLA19DET......"
                ' The detail row is tied to the header through DOCUMENT = consec_id. Only VR_1
                ' carries a value, and the other amounts and TIPO are fixed.
                Sql.CommandText = "insert into [cr_table19det] (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5,TIPO)" &
                                  " values(" & consec_id & ", '" & codempresa & "', " & 0.ToString & ", " & val1.ToString & ", " & 0.ToString & ", " & 0.ToString & ", " & 0.ToString & ", " & 0.ToString & ", '')"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()

                ' The message is built before consec is incremented, so it shows the number just
                ' saved.
                mensajefin = aviso20 & consec.ToString
                Mensaje = aviso27
                Estilo = vbYesNo + vbDefaultButton1 + 256 + 32
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    imp()
                End If

                datConnection.Close()
                ' consec then holds the following number, but the next save recomputes it from the
                ' table anyway.
                consec += 1

            '------------------------------- UPDATE --------------------------

            ElseIf InStr(1, permisos, "11S") = False Then
                mensajefin = av_100

            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335

            ElseIf modific = "SI" And modificando = "S" Then

                Me.Text = ".......UPDATING DATA TABLE19......"
                ' The header is found by DOC_COMP from TextBox52, not by its DOCUMENT key.
                Sql.CommandText = "Update [cr_table19] Set [OBSERV] = @camp1, FECHAPAGO = '" & CStr(Format(fecha_pago, "yyyy/MM/dd")) & "', BANK = @camp3, TIP_COMP = @camp4 WHERE DOC_COMP = @camp2 AND COMPANY = '" & codempresa & "'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader


                Sql.Parameters.Clear()
                recSet.Close()

                '///-------------- detalle 
                Me.Text = ".......UPDATING DATA TABLE19DET......"

                ' The detail row is matched by consec_id, which this branch does not set, so the
                ' field must already hold the loaded document's DOCUMENT key.
                Sql.CommandText = "Update [cr_table19det]  Set " _
                                  & "VR_1 = " & val1.ToString _
                                  & " WHERE DOCUMENT =  " & consec_id _
                                  & " And COMPANY = '" & codempresa & "'"

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                recSet.Close()


                datConnection.Close()

                mensajefin = aviso19 & TextBox52.Text

                Me.Text = titulo




            End If

            ' If modific is "SI" and modificando is neither "" nor "S", no branch runs and
            ' mensajefin shows whatever it held before.
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If


        ' This also runs when the user answers No. In that case titulo was not refreshed, so the
        ' title falls back to its last saved value.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo

        Exit Sub
' Every runtime error lands here. The reader is closed before the connection, and the parameters
' are cleared so the shared command is empty for the next call.
mierror:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Writes one cr_table18 row per list row under a single DOC_COMP, either as a new number or by
    ''' replacing every row of an existing document inside a transaction.
    ''' </summary>
    Private Sub sav_Ajuste()


        On Error GoTo mierror
        Dim tr As SqlTransaction = Nothing

        ' An empty list is refused before any connection is opened.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub

        ElseIf validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        conexionppal()


        ' Same existence check as the other save, here against cr_table18.
        Sql.CommandText = "Select DOCUMENT from [cr_table18] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()

        'mensaje de confirmacion antes de ejecutar
        Estilo = vbYesNo + vbDefaultButton1 + 256 + 32
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Me.titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table18] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()
            '---------------------------------------------------------------------------------------
            ' INSERTAR DETALLE PEDIDO
            '---------------------------------------------------------------------------------------
            If modific = "NO" Then

                ' c runs from 1 to the item count and reads item c - 1. c is also stored as
                ' ORDENPTOS, so the third list row gets 3 and the saved order follows the list.
                Dim cont As Integer = rLbx_2.Items.Count
                Dim c As Integer = 1

                While c <= cont

                    ' Subitem 1 becomes PTO, subitem 3 becomes COMPRA and subitem 4 becomes CANT.
                    c1 = rLbx_2.Items.Item(c - 1).SubItems.Item(1).Text
                    val3 = rLbx_2.Items.Item(c - 1).SubItems.Item(3).Text
                    val5 = rLbx_2.Items.Item(c - 1).SubItems.Item(4).Text

                    ' A COMPRA of 0 is replaced by the highest DOC_COMP among non-annulled
                    ' cr_table16 documents that contain this PTO. If there is none it stays 0; if
                    ' documents 12 and 40 contain it, 40 is used.
                    If val3 = 0 Then

                        Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = '" & codempresa & "' AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp4 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader

                        Sql.Parameters.Clear()
                        recSet.Read()
                        val3 = recSet(0)
                        recSet.Close()
                    End If

                    Me.Text = ".......INSERTING DATA TABLA18......"
                    ' InvariantCulture writes the decimal point as a period, so 2.5 goes into the
                    ' SQL as 2.5 and not as "2,5", which would read as two values. PRECIO and VR_3
                    ' are fixed at 0.
                    Sql.CommandText = "insert into [cr_table18] (DOC_COMP, COMPANY, COMPRA, PTO, PRECIO, CANT, VR_3, OBSERV, USUARIO, ORDENPTOS, BODEGA)" &
                                      " values(" & consec & ", '" & codempresa & "', " & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4, 0, " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", 0, @camp1, '" & usuario & "', " & c.ToString & ", @camp17)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                    Sql.Connection = datConnection
                    ' This path runs without a transaction, so an error part way through leaves
                    ' the rows already inserted.
                    recSet = Sql.ExecuteReader

                    Sql.Parameters.Clear()
                    recSet.Close()

                    c += 1

                End While

                mensajefin = aviso20 & consec.ToString

                datConnection.Close()
                consec += 1
                '------------------------------- UPDATE --------------------------

            ElseIf InStr(1, permisos, "37S") = False Then
                mensajefin = av_100

            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335

            ElseIf modific = "SI" And modificando = "S" Then

                ' The delete and the re-insert run in one transaction, so the document is replaced
                ' entirely or not at all. The command must carry the transaction while it is
                ' pending.
                tr = datConnection.BeginTransaction()
                Sql.Transaction = tr
                ' Deleting every row first means rows removed from the list disappear and the
                ' remaining rows are renumbered by position.
                Sql.CommandText = "Delete from [cr_table18] where DOC_COMP = @camp2 AND COMPANY = '" & codempresa & "'"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Sql.Parameters.Clear()
                recSet.Close()

                Dim cont As Integer = rLbx_2.Items.Count
                Dim c As Integer = 1

                While c <= cont

                    c1 = rLbx_2.Items.Item(c - 1).SubItems.Item(1).Text
                    val3 = rLbx_2.Items.Item(c - 1).SubItems.Item(3).Text
                    val5 = rLbx_2.Items.Item(c - 1).SubItems.Item(4).Text

                    If val3 = 0 Then

                        Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = '" & codempresa & "' AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp4 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader

                        Sql.Parameters.Clear()
                        recSet.Read()
                        val3 = recSet(0)
                        recSet.Close()
                    End If

                    Me.Text = ".......INSERTING DATA TABLA18......"
                    Sql.CommandText = "insert into [cr_table18] (DOC_COMP, COMPANY, COMPRA, PTO, PRECIO, CANT, VR_3, OBSERV, [USER MODIFIC],[NOW MODIFI],ORDENPTOS, BODEGA)" &
                                      " values(@camp2, '" & codempresa & "', " & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4, 0, " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", 0, @camp1,'" & usuario & "',getdate(), " & c.ToString & ", @camp17)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader

                    Sql.Parameters.Clear()
                    recSet.Close()

                    c += 1

                End While

                ' The transaction is detached after the commit, so later commands on the shared
                ' Sql are not tied to a finished transaction.
                tr.Commit()
                Sql.Transaction = Nothing
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text

            End If

            limpiar()

            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)

            limpiar()

            ProgressBar1.Visible = False

            Me.Cursor = Cursors.Default

            Me.Text = titulo
        End If

        ' Also reached after a No answer, when the connection opened for the existence check is
        ' still open.
        If datConnection.State <> ConnectionState.Open Then Exit Sub
        datConnection.Close()

        Exit Sub
mierror:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If recSet.IsClosed = False Then recSet.Close()
        ' Rollback happens only for a transaction that was started and is still pending; after
        ' Commit its Connection is Nothing, so a later error leaves the committed rows in place.
        If tr IsNot Nothing AndAlso tr.Connection IsNot Nothing Then tr.Rollback()
        Sql.Transaction = Nothing
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
