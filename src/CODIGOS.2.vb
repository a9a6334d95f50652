' Collects item codes in the rLbx_2 list view and stores them either as a company-wide list in
' cr_table23 or as codes tied to the document Compra_N and product codeProd in cr_table16det2;
' nameform picks which. Codes typed into TB_37 are committed when the box loses focus (Enter is
' turned into Tab), after an existence check in cr_table16det2 or a duplicate scan of the list.
' The save, annul and load actions reuse the shared Sql command, recSet reader and datConnection
' opened by conexionppal, clearing parameters and closing the reader after each statement so the
' next one can run on the same connection. When Swb is not "001", saves also run
' spProcedimiento21_N on a second connection through Sinc_server001. Option Compare Text makes the
' string comparisons here case-insensitive.
Option Compare Text
Public Class CODIGOS

    ''' <summary>
    ''' Product code used as the PTO filter for cr_table16det2 and cr_table16det, and embedded in
    ''' the line string built by compra_optimizada.
    ''' </summary>
    Public codeProd As String
    ''' <summary>
    ''' Document number; sav_Codigos refuses to run while it is empty, and compra_optimizada fills
    ''' it from the procedure's result.
    ''' </summary>
    Public Compra_N As String
    ''' <summary>
    ''' Holds the code being inserted in the current pass of the save loops.
    ''' </summary>
    Public c1 As String
    ''' <summary>
    ''' "INVENTARIO" (any case, given Option Compare Text) sends save, annul and the Alt+A shortcut
    ''' to cr_table23; any other value uses cr_table16det2.
    ''' </summary>
    Public nameform As String
    Public mynum As String
    Public mynum2 As String
    ''' <summary>
    ''' Set by verifica_duplicado to "SI" when the code is already listed, otherwise to "".
    ''' </summary>
    Public duplicado As String
    ''' <summary>
    ''' "S" when the join of cr_table16 and cr_table16det finds the document and product, "N"
    ''' otherwise; it gates the inserts in sav_Codigos.
    ''' </summary>
    Public prod_existe As String
    ''' <summary>
    ''' "S" whenever the COUNT query returns a row, which happens even for a zero count, so
    ''' num_codigos is what decides whether the replace prompt appears.
    ''' </summary>
    Public cod_existen As String
    Public num_codigos As Integer
    ''' <summary>
    ''' Quantity and unit cost checked by compra_optimizada; a value below 1 stops it before any
    ''' database call.
    ''' </summary>
    Public cantidad As Double
    Public costo As Double

    Public Sub New()
        InitializeComponent()
        ' Connects the Load event to CODIGOS_Load once the designer controls exist.
        AddHandler Load, AddressOf CODIGOS_Load
    End Sub

    ''' <summary>
    ''' Alt+A saves and Alt+X annuls only while Button4 or Button3 is visible, so hiding a button
    ''' also disables its shortcut. F1 opens help and Alt+Q closes the form. SuppressKeyPress on
    ''' Alt+A keeps the keystroke from reaching the focused control.
    ''' </summary>
    Private Sub CODIGOS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If (e.KeyData = (Keys.Alt Or Keys.A) And Button4.Visible = True) Then
            e.SuppressKeyPress = True
            If nameform = "INVENTARIO" Then
                sav_Inventario()
            Else
                sav_Codigos()
            End If
        ElseIf e.KeyData = (Keys.Alt Or Keys.X) And Button3.Visible = True Then
            anular()
        ElseIf e.KeyData = Keys.F1 Then
            ayuda()
        ElseIf e.KeyData = (Keys.Alt Or Keys.Q) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Commits the typed code when focus leaves TB_37, which the Enter key triggers through
    ''' TB_37_KeyPress. An empty box is ignored.
    ''' </summary>
    Private Sub TB_37_Leave(sender As Object, e As EventArgs) Handles TB_37.Leave
        If TB_37.Text <> "" Then
            ' With rChB_1 checked, the code must already exist for this company in cr_table16det2.
            ' This path adds it without the duplicate scan used in the Else branch.
            If rChB_1.Checked = True Then
                Call conexionppal()
                Sql.CommandText = "Select TOP 1 C16.CODE1 from cr_table16det2 C16 where C16.COMPANY = @company AND C16.CODE1 = @code1"
                Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@code1", SqlDbType.VarChar).Value = Trim(TB_37.Text)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' Parameters are cleared right after execution so the shared Sql command can add
                ' the same names again for the next query.
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    ' The first column holds the running position, count plus one; for example,
                    ' with two rows listed the new row reads 3. The code goes in sub-item 1, the
                    ' column the save loops read.
                    Dim objListIt = New ListViewItem(rLbx_2.Items.Count + 1)
                    objListIt.SubItems.Add(Trim(TB_37.Text))
                    rLbx_2.Items.Add(objListIt)
                    rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                    TB_37.Text = ""
                    TB_37.Focus()
                Else
                    ' For an unknown code the box is cleared, av_110 is shown and nothing is
                    ' added.
                    TB_37.Text = ""
                    TB_37.Focus()
                    MsgBox(av_110)
                End If
                ' The reader must be closed before any other command runs on this connection.
                recSet.Close()
                datConnection.Close()
            Else
                ' Unchecked path: any text is accepted, and repeats of a code already listed are
                ' skipped without a message.
                Call verifica_duplicado(Trim(TB_37.Text))
                If duplicado = "" Then
                    Dim objListIt = New ListViewItem(rLbx_2.Items.Count + 1)
                    objListIt.SubItems.Add(Trim(TB_37.Text))
                    rLbx_2.Items.Add(objListIt)
                    rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                End If
                TB_37.Text = ""
                TB_37.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares the code with sub-item 1 of every row; Option Compare Text makes "ab12" match
    ''' "AB12". The scan does not stop early. The result is left in the duplicado field, which is
    ''' what TB_37_Leave reads; the declared return has no type and so is Object.
    ''' </summary>
    Private Function verifica_duplicado(ByVal codigo_N As String)
        Dim f As Integer
        Dim ff_codigo_N As String
        ff_codigo_N = codigo_N
        duplicado = ""
        For f = 1 To rLbx_2.Items.Count
            If ff_codigo_N = rLbx_2.Items.Item(f - 1).SubItems(1).Text Then
                duplicado = "SI"
            End If
        Next
        Return duplicado
    End Function

    Private Sub TB_37_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_37.KeyPress
        ' Enter is swallowed and sent on as Tab, so focus moves on and TB_37_Leave commits the
        ' code.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub rLbx_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rLbx_2.KeyDown
        ' Delete removes only the first selected row. The position numbers in the remaining rows
        ' are not renumbered.
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
            End If
        End If
    End Sub

#Region "Sub Sav_Inventario"
    ''' <summary>
    ''' After a Yes/No prompt that defaults to No, inserts every listed code into cr_table23 as a
    ''' (COMPANY, CODE1) row, then closes the form.
    ''' </summary>
    Private Sub sav_Inventario()
        On Error GoTo MiError
        ' An empty list shows av_105 and stops before any connection is opened.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The connection is opened before the prompt, so both answers have to close it, as the
        ' Else branch does.
        Call conexionppal()
        Estilo = vbQuestion + vbYesNo + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Cursor = Cursors.WaitCursor
            ' Runs one INSERT per row through ExecuteReader. No transaction wraps the loop, so
            ' rows inserted before an error stay in the table.
            For ss_2 = 1 To rLbx_2.Items.Count
                c1 = rLbx_2.Items.Item(ss_2 - 1).SubItems(1).Text
                Sql.CommandText = "insert into [cr_table23] " & _
                       "(COMPANY, " & _
                       "CODE1) " & _
                       "values" & "(" & _
                       "@company" & ", " & _
                       "@code1" & ")"
                Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@code1", SqlDbType.VarChar).Value = c1
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
            Next
            datConnection.Close()
            mensajefin = av_112
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Else
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        Exit Sub
MiError:
        Cursor = Cursors.Default
        ' Shared cleanup after a failure: the reader and connection are closed only if still open,
        ' and leftover parameters are dropped so the next use of Sql starts empty.
        If recSet.IsClosed <> True Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Sql.Parameters.Clear()
        MsgBox("error " & Err.Description)
    End Sub
#End Region

    ''' <summary>
    ''' Registers a purchase through spProcedimiento53 for codeProd at cantidad units of costo each,
    ''' and stores the returned document in Compra_N.
    ''' </summary>
    Private Sub compra_optimizada()
        On Error GoTo MiError
        If cantidad < 1 Then
            MsgBox(aviso9 & " " & av_211 & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If costo < 1 Then
            MsgBox(aviso9 & " " & av_212 & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Call conexionppal()
        Cursor = Cursors.WaitCursor
        ' The arguments are positional, so their order in the EXEC text, not the parameter names,
        ' decides what the procedure receives. @campFinal sits between @camp13 and @camp14, and a
        ' literal '1' precedes @camp18.
        Sql.CommandText = "DECLARE	@return_value int " & _
                          "EXEC @return_value = [dbo].[spProcedimiento53] " & _
                                  "@camp2," & _
                                  "@camp3," & _
                                  "@camp4," & _
                                  "@camp5," & _
                                  "@camp6," & _
                                  "@camp7," & _
                                  "@camp8," & _
                                  "@camp9," & _
                                  "@camp10," & _
                                  "@camp12," & _
                                  "@camp13," & _
                                  "@campFinal," & _
                                  "@camp14," & _
                                  "@camp15," & _
                                  "@camp16, " & _
                                  "'1',@camp18 " & _
                            "SELECT  'Return Value' = @return_value"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = "Caja.Gral"
        Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = "INICIAL DESDE WINDOWS"
        ' Total amount as text; for example, cantidad 3 and costo 2.5 give "7.5", formatted by
        ' ToString.
        Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = (cantidad * costo).ToString
        Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = usuario
        Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = Format(Date.Today, "yyyy/MM/dd")
        ' "W_" plus the last eight characters of av_40. If av_40 is shorter than eight characters,
        ' Mid gets a start below 1, raises an error and control jumps to MiError.
        Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
        ' A single line record; with codeProd "P1", cantidad 3 and costo 2.5 the value is
        ' "1~P1¬3¬2.5¬0¬2~¤¤1".
        Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = "1" & "~" & _
                                                                    codeProd & "" & "¬" & _
                                                                    cantidad.ToString & "" & "¬" & _
                                                                    costo.ToString & "" & "¬" & _
                                                                    "0" & "¬" & _
                                                                    "2~" & "¤" & "¤" & "1"

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' Compra_N takes column 0 of the first row of the first result set the batch returns. With
        ' no rows it is reset to "".
        If recSet.HasRows = True Then
            recSet.Read()
            Compra_N = recSet.Item(0)
        Else
            Compra_N = ""
        End If
        recSet.Close()
        datConnection.Close()
        mensajefin = aviso19 & Label1.Text

        MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Cursor = Cursors.Default
        Exit Sub
MiError:
        Cursor = Cursors.Default
        If recSet.IsClosed <> True Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("Error " & Err.Description)
    End Sub

#Region "Sub Sav_Codigos"
    ''' <summary>
    ''' Stores the listed codes against Compra_N and codeProd in cr_table16det2, replacing any codes
    ''' already stored there.
    ''' </summary>
    Private Sub sav_Codigos()
        On Error GoTo MiError
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A document number is required; without one, av_212 is shown.
        If Compra_N = "" Then
            MsgBox(av_212, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Estilo = vbQuestion + vbYesNo + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Call conexionppal()
            Cursor = Cursors.WaitCursor
            ' COUNT always yields one row, so HasRows is true and cod_existen becomes "S" even
            ' when the count is 0.
            Sql.CommandText = "Select COUNT(C.DOC_COMP) from [cr_table16det2] C where C.DOC_COMP = @doc AND C.COMPANY = @company AND C.PTO = @pto"
            Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                recSet.Read()
                ' The count comes back as text and is converted to Integer on assignment.
                num_codigos = recSet.Item(0).ToString
                cod_existen = "S"
            Else
                cod_existen = "N"
            End If
            recSet.Close()

            ' When codes already exist, a second prompt with the same No-default style asks before
            ' replacing them. Answering No leaves the table untouched, and the connection is
            ' closed at the end.
            If cod_existen = "S" And num_codigos > 0 Then
                Mensaje = "Deseas reemplazar los códigos existentes"
                Título = "Reemplazar Códigos"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    ' The old codes are deleted first and the product is checked afterwards, so if
                    ' the check fails the old codes are already gone.
                    Sql.CommandText = "Delete from [cr_table16det2] where DOC_COMP = @doc AND COMPANY = @company AND PTO = @pto"
                    Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
                    Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    ' When Swb is not "001", the remote procedure runs after the delete and again
                    ' after the inserts.
                    If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")
                    ' The pair counts as present when any cr_table16 header with this document
                    ' joins a cr_table16det line for codeProd.
                    Sql.CommandText = "Select A.DOCUMENT from [cr_table16] A, [cr_table16det] B where A.DOCUMENT = B.DOCUMENT AND A.DOC_COMP = @doc AND A.COMPANY = @company AND B.PTO = @pto"
                    Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
                    Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    If recSet.HasRows = True Then
                        recSet.Read()
                        prod_existe = "S"
                    Else
                        prod_existe = "N"
                    End If
                    recSet.Close()
                    If prod_existe = "S" Then
                        For ss_2 = 1 To rLbx_2.Items.Count
                            c1 = rLbx_2.Items.Item(ss_2 - 1).SubItems(1).Text
                            ' Each insert leaves CODE2 empty and runs spProcedimiento21_N in the
                            ' same batch with the company, '1', the user and 'W', so the procedure
                            ' runs once per code.
                            Sql.CommandText = "insert into [cr_table16det2] " & _
                                              "(DOC_COMP, COMPANY, PTO, CODE1, CODE2, USUARIO) " & _
                                              "values(@doc, " & _
                                                     "@company, " & _
                                                     "@pto, " & _
                                                     "@code1, " & _
                                                     "'', " & _
                                                     "@usuario) exec [spProcedimiento21_N] @company,'1', @usuario, 'W'"
                            Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
                            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
                            Sql.Parameters.Add("@code1", SqlDbType.VarChar).Value = c1
                            Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()
                        Next
                        datConnection.Close()
                        mensajefin = aviso19 & Label1.Text
                        If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")
                        MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                    Else
                        MessageBox.Show("El código del producto no existe en la base de datos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                ' No codes are stored yet, so the same delete, check and insert sequence runs
                ' without asking. The delete removes nothing, because the count was zero.
                Sql.CommandText = "Delete from [cr_table16det2] where DOC_COMP = @doc AND COMPANY = @company AND PTO = @pto"
                Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
                Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")
                Sql.CommandText = "Select A.DOCUMENT from [cr_table16] A, [cr_table16det] B where A.DOCUMENT = B.DOCUMENT AND A.DOC_COMP = @doc AND A.COMPANY = @company AND B.PTO = @pto"
                Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
                Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()
                    prod_existe = "S"
                Else
                    prod_existe = "N"
                End If
                recSet.Close()
                If prod_existe = "S" Then
                    For ss_2 = 1 To rLbx_2.Items.Count
                        c1 = rLbx_2.Items.Item(ss_2 - 1).SubItems(1).Text
                        Sql.CommandText = "insert into [cr_table16det2] " & _
                                          "(DOC_COMP, COMPANY, PTO, CODE1, CODE2, USUARIO) " & _
                                          "values(@doc, " & _
                                                 "@company, " & _
                                                 "@pto, " & _
                                                 "@code1, " & _
                                                 "'', " & _
                                                 "@usuario) exec [spProcedimiento21_N] @company,'1', @usuario, 'W'"
                        Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
                        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
                        Sql.Parameters.Add("@code1", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                    Next
                    datConnection.Close()
                    mensajefin = aviso19 & Label1.Text
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Me.Close does not end this method, so the sync call below still runs after
                    ' the form starts closing.
                    Me.Close()
                    If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")
                Else
                    MessageBox.Show("El código del producto no existe en la base de datos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            ' Closes the connection on paths that leave it open, such as a No answer or a missing
            ' product.
            If datConnection.State = ConnectionState.Open Then datConnection.Close()
        End If
        Cursor = Cursors.Default
        Exit Sub
MiError:
        Cursor = Cursors.Default
        If recSet.IsClosed <> True Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Sql.Parameters.Clear()
        MsgBox("error " & Err.Description)
    End Sub
#End Region

#Region "Apertura de base servidora"
    ''' <summary>
    ''' Opens its own connection, datConnection3, and runs spProcedimiento21_N with f_1, f_3 and f_2
    ''' in that order, plus 'W'. From sav_Codigos this means company, "1", user, matching the
    ''' in-batch call. It has no error handler, so a failure passes to the caller's MiError.
    ''' </summary>
    Private Sub Sinc_server001(ByVal f_1 As String, ByVal f_2 As String, ByVal f_3 As String)
        datConnection3.ConnectionString = "data source = 203.0.113.10, 1975; initial catalog =12CON34RES2018; user id = YOUR_DB_USER; password = YOUR_DB_PASSWORD"
        datConnection3.Open()
        Sql3.CommandText = "EXEC [spProcedimiento21_N] @f1,@f3,@f2, 'W'"
        Sql3.Parameters.Add("@f1", SqlDbType.VarChar).Value = f_1
        Sql3.Parameters.Add("@f3", SqlDbType.VarChar).Value = f_3
        Sql3.Parameters.Add("@f2", SqlDbType.VarChar).Value = f_2
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
    End Sub
#End Region

    ''' <summary>
    ''' After a No-default prompt, deletes stored codes: in INVENTARIO mode every cr_table23 row of
    ''' the company, otherwise the cr_table16det2 rows of Compra_N and codeProd. The list only has
    ''' to be non-empty; its contents are not used.
    ''' </summary>
    Private Sub anular()
        On Error GoTo MiError
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If nameform = "INVENTARIO" Then
            ' The table name is one of two fixed literals concatenated into the SQL, because a
            ' table name cannot be passed as a parameter.
            tabla = "[cr_table23]"
        Else
            tabla = "[cr_table16det2]"
        End If
        Mensaje = aviso34
        Estilo = vbQuestion + vbYesNo + vbDefaultButton2
        Título = aviso23
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta <> vbYes Then Exit Sub
        Call conexionppal()
        If nameform = "INVENTARIO" Then
            Sql.CommandText = "Delete from " & tabla & " WHERE COMPANY = @company"
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
        Else
            Sql.CommandText = "Delete from " & tabla & " WHERE DOC_COMP = @doc AND COMPANY = @company AND PTO = @pto"
            Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = Compra_N
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = codeProd
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        recSet.Close()
        datConnection.Close()
        MsgBox(aviso33 & " " & Label1.Text, MsgBoxStyle.Information, "CalvaTo")
        Me.Close()
        Exit Sub
MiError:
        If recSet.IsClosed <> True Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Sql.Parameters.Clear()
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Starts the help target through the shell; if it cannot be started, a not-found message is
    ''' shown.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo MiError
        System.Diagnostics.Process.Start("http://www.ayuda-pos.example")
        Exit Sub
MiError:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    ''' <summary>
    ''' Same dispatch as the Alt+A shortcut.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        If nameform = "INVENTARIO" Then
            sav_Inventario()
        Else
            sav_Codigos()
        End If
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Call anular()
    End Sub

    ''' <summary>
    ''' Appends the company's cr_table23 codes, in ascending order, to whatever is already listed.
    ''' It skips the duplicate scan and numbers the new rows on from the current count.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error GoTo MiError
        Call conexionppal()
        Sql.CommandText = "Select CODE1 From [cr_table23] Where COMPANY = @company ORDER BY CODE1 ASC"
        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            Do While recSet.Read()
                Dim objListIt = New ListViewItem(rLbx_2.Items.Count + 1)
                objListIt.SubItems.Add(recSet.Item(0))
                rLbx_2.Items.Add(objListIt)
            Loop
        End If
        recSet.Close()
        datConnection.Close()
        TB_37.Focus()
        Exit Sub
MiError:
        If recSet.IsClosed <> True Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Sql.Parameters.Clear()
        Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Call ayuda()
    End Sub
End Class
