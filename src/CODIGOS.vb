' Keeps a list of product codes in a ListView and saves or deletes them in the database, in one of
' three modes chosen by nameform. In the inventory mode the codes belong to the company in
' cr_table23. Each typed code must already exist in cr_table16det2, and stored codes can be loaded
' and are skipped on save. In the product mode the form finds a purchase document for codeProd, or
' creates one through compra_optimizada after asking for quantity and cost. Any other mode edits
' the codes of the purchase in Compra_N, and saving replaces the codes stored for that purchase
' and product. Option Compare Text makes every string comparison here case-insensitive, including
' the mode checks and the duplicate test.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports textboxAutoExplicativoVB
Public Class CODIGOS

    ''' <summary>
    ''' State shared by the handlers. nameform, codeProd and Compra_N are read during Load without
    ''' being assigned in this class, so they must hold their values before the form is shown.
    ''' Compra_N is later replaced by the purchase found or created. c1, duplicado, prod_existe and
    ''' cod_existen carry results between steps as "SI", "S" or "N".
    ''' </summary>
    Public codeProd, Compra_N, c1, nameform, mynum, mynum2, duplicado, prod_existe, cod_existen As String
    ''' <summary>
    ''' Count of codes already stored for the purchase and product, filled in sav_Codigos.
    ''' </summary>
    Public num_codigos As Integer
    ''' <summary>
    ''' cantidad and costo hold the quantity and unit cost typed in when no purchase holds the
    ''' product. compra_optimizada only proceeds when both are at least 1.
    ''' </summary>
    Public cantidad As Double
    Public costo As Double


    ''' <summary>
    ''' Alt+A saves and Alt+X deletes only while the matching button is visible, so hiding a button
    ''' also disables its shortcut. F1 opens help and Alt+Q closes the form.
    ''' </summary>
    Private Sub CODIGOS_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = (Keys.Alt Or Keys.A) And Button4.Visible = True Then
            ' Keeps the Alt+A keystroke from reaching the focused control.
            e.SuppressKeyPress = True
            If nameform = "INVENTARIO" Then
                sav_Inventario()
            Else
                sav_Codigos()
            End If
            Exit Sub
        End If
        If e.KeyData = (Keys.Alt Or Keys.X) And Button3.Visible = True Then
            anular()
            Exit Sub
        End If
        If e.KeyData = Keys.F1 Then
            ayuda()
            Exit Sub
        End If
        If e.KeyData = (Keys.Alt Or Keys.Q) Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The parameter type is inferred from the string. A Nothing value is sent as an empty string,
    ''' so the parameter always carries a value. Callers clear Sql.Parameters after executing so
    ''' that the shared command can be reused by the next query.
    ''' </summary>
    Private Sub agregar_parametro(ByVal cmd As SqlCommand, ByVal nombre As String, ByVal valor As String)
        cmd.Parameters.AddWithValue(nombre, If(valor, ""))
    End Sub

    ''' <summary>
    ''' Sets up the form by mode. Any error in the queries jumps to SALIR, which closes what is open
    ''' and shows the message.
    ''' </summary>
    Private Sub CODIGOS_Load(sender As Object, e As EventArgs) Handles Me.Load
        On Error GoTo SALIR
        ' In inventory mode, a checked rChB_1 turns on the existence check in TB_37_Leave, and
        ' Button1 lets stored codes be loaded; no query runs here.
        If nameform = "INVENTARIO" Then
            rChB_1.Visible = True
            rChB_1.Checked = True
            rChB_1.Text = av_109
            Button1.Text = av_113
            Button1.Visible = True
            TB_37.Focus()
            Exit Sub
        ElseIf nameform = "PRODUCTO" Then
            rChB_1.Visible = False
            Button1.Visible = False
            On Error GoTo SALIR
            conexionppal()
            ' Lists the codes of codeProd across all non-annulled purchases (TIPO 'C') of the
            ' company. Compra_N ends as the DOC_COMP of the last row read. The query has no ORDER
            ' BY, so which purchase that is depends on the row order the server returns.
            Sql.CommandText = "Select  B16.CODE1, B16.DOC_COMP from cr_table16 A16, cr_table16det2 B16 WHERE A16.DOC_COMP = B16.DOC_COMP AND A16.TIPO = 'C' AND A16.COMPANY = B16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S') AND B16.COMPANY = @empresa AND B16.PTO = @prod"
            agregar_parametro(Sql, "@empresa", codempresa)
            agregar_parametro(Sql, "@prod", codeProd)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                While recSet.Read
                    Dim myitem As New ListViewItem(rLbx_2.Items.Count + 1)
                    myitem.SubItems.Add(recSet.Item(0))
                    Compra_N = recSet.Item(1)
                    rLbx_2.Items.Add(myitem)
                End While
            End If
            recSet.Close()
            ' An unassigned Compra_N (Nothing) equals "" in Visual Basic, so this runs whenever no
            ' code row was read. It then takes the earliest purchase document, by DOCUMENT, whose
            ' detail lines contain the product, even one that has no codes yet.
            If Compra_N = "" Then
                Sql.CommandText = "Select  TOP 1 A16.DOC_COMP from cr_table16 A16, cr_table16det B16 WHERE A16.DOCUMENT = B16.DOCUMENT AND A16.TIPO = 'C' AND A16.COMPANY = B16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S') AND B16.COMPANY = @empresa AND B16.PTO = @prod ORDER BY A16.DOCUMENT ASC"
                agregar_parametro(Sql, "@empresa", codempresa)
                agregar_parametro(Sql, "@prod", codeProd)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    Compra_N = recSet.Item(0)
                End If
                recSet.Close()
            End If
            ' No purchase holds the product, so the user is asked for quantity and cost. An empty
            ' or non-numeric answer, as when the box is cancelled, fails the conversion to Double
            ' and jumps to SALIR, so no purchase is created.
            If Compra_N = "" Then
                cantidad = 0
                costo = 0
                cantidad = InputBox(av_210, "CalvaTo")
                costo = InputBox(av_211, "CalvaTo")
            End If

            ' The connection is closed before compra_optimizada, which calls conexionppal itself.
            ' A value such as 0.5 passes this test but is refused there, since both numbers must
            ' be at least 1.
            datConnection.Close()
            If cantidad > 0 And costo > 0 Then
                compra_optimizada()
            End If
            TB_37.Focus()
            Exit Sub
        Else
            ' Any other mode shows the codes already stored for the purchase in Compra_N, in code
            ' order.
            rChB_1.Visible = False
            Button1.Visible = False
            conexionppal()
            Sql.CommandText = "Select CODE1 From [cr_table16det2] Where PTO = @prod AND COMPANY = @empresa AND DOC_COMP = @compra ORDER BY CODE1 ASC"
            agregar_parametro(Sql, "@prod", codeProd)
            agregar_parametro(Sql, "@empresa", codempresa)
            agregar_parametro(Sql, "@compra", Compra_N)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                While recSet.Read
                    Dim myitem As New ListViewItem(rLbx_2.Items.Count + 1)
                    myitem.SubItems.Add(recSet.Item(0))
                    rLbx_2.Items.Add(myitem)
                End While
            End If
            recSet.Close()
            datConnection.Close()
            TB_37.Focus()
            Exit Sub
        End If
SALIR:
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Adds the typed or scanned code when the box loses focus, which TB_37_KeyPress triggers on
    ''' Enter. The box is then cleared and refocused for the next code. With rChB_1 checked, the
    ''' code is added only if cr_table16det2 holds it for the company, and the duplicate check is
    ''' not applied.
    ''' </summary>
    Private Sub TB_37_Leave(sender As Object, e As EventArgs) Handles TB_37.Leave
        If TB_37.Text <> "" Then
            If rChB_1.Checked = True Then
                conexionppal()
                Sql.CommandText = "Select TOP 1 C16.CODE1 from cr_table16det2 C16 where C16.COMPANY = @empresa AND C16.CODE1 = @codigo"
                agregar_parametro(Sql, "@empresa", codempresa)
                agregar_parametro(Sql, "@codigo", Trim(TB_37.Text))
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    Dim myitem As New ListViewItem(rLbx_2.Items.Count + 1)
                    myitem.SubItems.Add(Trim(TB_37.Text))
                    rLbx_2.Items.Add(myitem)
                    rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                    TB_37.Text = ""
                    TB_37.Focus()
                Else
                    TB_37.Text = ""
                    TB_37.Focus()
                    MsgBox(av_110)
                End If
                recSet.Close()
                datConnection.Close()
                Exit Sub
            Else
                ' Otherwise a code already in the list is dropped silently. For example, with "A1"
                ' listed, typing "a1" is also dropped, because comparisons ignore case.
                verifica_duplicado(Trim(TB_37.Text))
                If duplicado = "" Then
                    Dim myitem As New ListViewItem(rLbx_2.Items.Count + 1)
                    myitem.SubItems.Add(Trim(TB_37.Text))
                    rLbx_2.Items.Add(myitem)
                    rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                End If
                TB_37.Text = ""
                TB_37.Focus()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Scans the code column (SubItems(1)) of every row and sets duplicado to "SI" on any match;
    ''' otherwise duplicado stays "". TB_37_Leave reads the field, not the return value.
    ''' </summary>
    Private Function verifica_duplicado(ByVal codigo_N As String)
        Dim codigo As String = codigo_N
        duplicado = ""
        For i = 1 To rLbx_2.Items.Count
            If codigo = rLbx_2.Items(i - 1).SubItems(1).Text Then
                duplicado = "SI"
            End If
        Next
        Return duplicado
    End Function

    ''' <summary>
    ''' Turns Enter into Tab so that focus leaves TB_37 and TB_37_Leave adds the code; Handled keeps
    ''' the Enter out of the box. A scanner that ends each read with Enter thus adds one code per
    ''' read.
    ''' </summary>
    Private Sub TB_37_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_37.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Only the first selected row is removed, and row labels are not renumbered. After deleting
    ''' row 2 of 3, the next code added is labelled 3, like the remaining last row. Removing a row
    ''' loaded from cr_table23 does not delete it there, since sav_Inventario only inserts.
    ''' </summary>
    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves inventory codes after a Yes/No question whose default is No. An empty list is refused
    ''' with av_105, and on success the form closes.
    ''' </summary>
    Private Sub sav_Inventario()
        On Error GoTo SALIR
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        Else

            conexionppal()
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Mensaje = aviso14
            Título = aviso13
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                Cursor = Cursors.WaitCursor
                ' Each code not loaded from cr_table23 is inserted separately and existing cr_table23
                ' rows are kept. If one insert fails, the earlier ones stay saved and SALIR reports
                ' the error.
                For s = 1 To rLbx_2.Items.Count
                    If rLbx_2.Items(s - 1).Tag IsNot Nothing Then Continue For
                    c1 = rLbx_2.Items(s - 1).SubItems(1).Text
                    Sql.CommandText = "insert into [cr_table23] (COMPANY, CODE1) values(@empresa, @codigo)"
                    agregar_parametro(Sql, "@empresa", codempresa)
                    agregar_parametro(Sql, "@codigo", c1)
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
        End If
SALIR:
        Cursor = Cursors.Default
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Creates a purchase for codeProd through spProcedimiento53 and stores the returned document
    ''' number in Compra_N, so codes can be saved against it. Quantities or costs under 1 are
    ''' refused before any connection is opened.
    ''' </summary>
    Private Sub compra_optimizada()
        On Error GoTo SALIR
        If cantidad < 1 Then
            MsgBox(aviso9 & " " & av_210 & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If costo < 1 Then
            MsgBox(aviso9 & " " & av_211 & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        conexionppal()
        Cursor = Cursors.WaitCursor
        ' The batch declares a variable, runs the procedure and selects its return code.
        ' ExecuteReader returns the first result set produced, so if the procedure yields no rows
        ' of its own, the row read below is that return code.
        Sql.CommandText = "DECLARE" & vbTab & "@return_value int EXEC @return_value = [dbo].[spProcedimiento53] @camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@camp8,@camp9,@camp10,@camp12,@camp13,@campFinal,@camp14,@camp15,@camp16, '1',@camp18 SELECT  'Return Value' = @return_value"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = "Caja.Gral"
        Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = "INICIAL DESDE WINDOWS"
        ' The total is passed as text; for cantidad 3 and costo 12.5 it is "37.5". Double.ToString
        ' follows the current culture, so the decimal separator may be a comma.
        Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = (cantidad * costo).ToString()
        Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = usuario
        Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = "0"
        Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "0"
        ' In .NET format strings the / stands for the current culture's date separator.
        Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = Format(Date.Today, "yyyy/MM/dd")
        ' Takes the last eight characters of av_40; for a 10-character value, Mid starts at
        ' position 3. If av_40 is shorter than eight characters, the start falls below 1, Mid
        ' raises an error and control goes to SALIR.
        Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" + Mid(av_40, Len(av_40) - 7, 8)
        ' Builds a single detail line. With codeProd "P01", cantidad 3 and costo 12.5, the value
        ' is "1~P01¬3¬12.5¬0¬2~¤¤1".
        Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = "1~" + codeProd + "¬" + cantidad.ToString() + "¬" + costo.ToString() + "¬0¬2~¤¤1"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            Compra_N = recSet.Item(0)
        Else
            ' An empty Compra_N later makes sav_Codigos refuse to save.
            Compra_N = ""
        End If
        recSet.Close()
        datConnection.Close()
        mensajefin = aviso19 & Label1.Text
        MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Cursor = Cursors.Default
        Exit Sub
SALIR:
        Cursor = Cursors.Default
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("Error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves the listed codes as the codes of codeProd in purchase Compra_N, replacing any stored
    ''' ones. It needs a non-empty list and a purchase number and asks for confirmation. It writes
    ''' codes only when the product appears in that purchase's detail lines.
    ''' </summary>
    Private Sub sav_Codigos()
        On Error GoTo SALIR
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        ElseIf Compra_N = "" Then
            MsgBox(av_212, MsgBoxStyle.Critical)
            Exit Sub
        Else
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Mensaje = aviso14
            Título = aviso13
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                conexionppal()
                Cursor = Cursors.WaitCursor
                ' COUNT without GROUP BY always yields one row, so cod_existen becomes "S" and the
                ' choice rests on num_codigos. Above zero, the user is asked about replacing; at
                ' zero, the insert path below runs.
                Sql.CommandText = "Select COUNT(C.DOC_COMP) from [cr_table16det2] C where C.DOC_COMP = @compra AND C.COMPANY = @empresa AND C.PTO = @prod"
                agregar_parametro(Sql, "@compra", Compra_N)
                agregar_parametro(Sql, "@empresa", codempresa)
                agregar_parametro(Sql, "@prod", codeProd)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    num_codigos = recSet.Item(0).ToString()
                    cod_existen = "S"
                Else
                    cod_existen = "N"
                End If
                recSet.Close()
                If cod_existen = "S" And num_codigos > 0 Then
                    Mensaje = "Deseas reemplazar los códigos existentes"
                    Título = "Reemplazar Códigos"
                    ' Estilo is reused, so this second question also defaults to No. Answering No
                    ' writes nothing; the connection is then closed further down.
                    Respuesta = MsgBox(Mensaje, Estilo, Título)
                    If Respuesta = vbYes Then
                        Sql.CommandText = "Select A.DOCUMENT from [cr_table16] A, [cr_table16det] B where A.DOCUMENT = B.DOCUMENT AND A.DOC_COMP = @compra AND A.COMPANY = @empresa AND B.PTO = @prod"
                        agregar_parametro(Sql, "@compra", Compra_N)
                        agregar_parametro(Sql, "@empresa", codempresa)
                        agregar_parametro(Sql, "@prod", codeProd)
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        If recSet.HasRows Then
                            recSet.Read()
                            prod_existe = "S"
                        Else
                            prod_existe = "N"
                        End If
                        recSet.Close()
                        If prod_existe = "S" Then
                            ' The delete and the inserts run as separate commands with no
                            ' transaction. If an insert fails, the delete and the earlier inserts
                            ' stay and SALIR reports the error.
                            Sql.CommandText = "Delete from [cr_table16det2] where DOC_COMP = @compra AND COMPANY = @empresa AND PTO = @prod"
                            agregar_parametro(Sql, "@compra", Compra_N)
                            agregar_parametro(Sql, "@empresa", codempresa)
                            agregar_parametro(Sql, "@prod", codeProd)
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()
                            ' A failing sync to the second server is ignored here so that the
                            ' inserts still run; the handler is set back to SALIR right after.
                            On Error Resume Next
                            If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")
                            On Error GoTo SALIR

                            For s = 1 To rLbx_2.Items.Count
                                c1 = rLbx_2.Items(s - 1).SubItems(1).Text

                                ' Each insert is batched with spProcedimiento21_N on the main
                                ' connection, so the procedure runs once per code.
                                Sql.CommandText = "insert into [cr_table16det2] (DOC_COMP, COMPANY, PTO, CODE1, CODE2, USUARIO) values(@compra, @empresa, @prod, @codigo, '', @usuario) exec [spProcedimiento21_N] @empresa,'1', @usuario, 'W'"
                                agregar_parametro(Sql, "@compra", Compra_N)
                                agregar_parametro(Sql, "@empresa", codempresa)
                                agregar_parametro(Sql, "@prod", codeProd)
                                agregar_parametro(Sql, "@codigo", c1)
                                agregar_parametro(Sql, "@usuario", usuario)
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                Sql.Parameters.Clear()
                                recSet.Close()
                            Next
                            datConnection.Close()
                            mensajefin = aviso19 & Label1.Text
                            ' This second sync is outside Resume Next, so a failure jumps to SALIR
                            ' after all codes are already saved.
                            If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")
                            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.Close()
                        Else
                            MessageBox.Show("El código del producto no existe en la base de datos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If



                    End If
                Else

                    ' With a count of zero this delete finds no rows. The sync after it is outside
                    ' Resume Next, so a failure stops before any insert.
                    Sql.CommandText = "Delete from [cr_table16det2] where DOC_COMP = @compra AND COMPANY = @empresa AND PTO = @prod"
                    agregar_parametro(Sql, "@compra", Compra_N)
                    agregar_parametro(Sql, "@empresa", codempresa)
                    agregar_parametro(Sql, "@prod", codeProd)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")

                    Sql.CommandText = "Select A.DOCUMENT from [cr_table16] A, [cr_table16det] B where A.DOCUMENT = B.DOCUMENT AND A.DOC_COMP = @compra AND A.COMPANY = @empresa AND B.PTO = @prod"
                    agregar_parametro(Sql, "@compra", Compra_N)
                    agregar_parametro(Sql, "@empresa", codempresa)
                    agregar_parametro(Sql, "@prod", codeProd)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    If recSet.HasRows Then
                        recSet.Read()
                        prod_existe = "S"
                    Else
                        prod_existe = "N"
                    End If
                    recSet.Close()
                    ' Unlike the replace path, the existence check comes after the delete and the
                    ' sync, so those have already run when the product is missing.
                    If prod_existe = "S" Then
                        For s = 1 To rLbx_2.Items.Count
                            c1 = rLbx_2.Items(s - 1).SubItems(1).Text

                            Sql.CommandText = "insert into [cr_table16det2] (DOC_COMP, COMPANY, PTO, CODE1, CODE2, USUARIO) values(@compra, @empresa, @prod, @codigo, '', @usuario) exec [spProcedimiento21_N] @empresa,'1', @usuario, 'W'"
                            agregar_parametro(Sql, "@compra", Compra_N)
                            agregar_parametro(Sql, "@empresa", codempresa)
                            agregar_parametro(Sql, "@prod", codeProd)
                            agregar_parametro(Sql, "@codigo", c1)
                            agregar_parametro(Sql, "@usuario", usuario)
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()
                        Next
                        datConnection.Close()
                        mensajefin = aviso19 & Label1.Text
                        MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        ' Me.Close does not end this method, so the sync still runs after the form
                        ' closes.
                        If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "1")
                    Else
                        MessageBox.Show("El código del producto no existe en la base de datos", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If


                End If
                ' Closes the connection on the paths that end without closing it: a No to
                ' replacing, or a product not found in the purchase.
                If datConnection.State = ConnectionState.Open Then datConnection.Close()
            End If
            Cursor = Cursors.Default
            Exit Sub
        End If
SALIR:
        Cursor = Cursors.Default
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)


    End Sub

    Private Sub Sinc_server001(ByVal f_1 As String, ByVal f_2 As String, ByVal f_3 As String)
        ' Closing any leftover connection and clearing old parameters makes each call start fresh.
        If datConnection3.State <> ConnectionState.Closed Then datConnection3.Close()
        Sql3.Parameters.Clear()
        datConnection3.ConnectionString = "data source = " & My.Settings.Servidor001 & "; initial catalog =<DATABASE>; user id = <USER>; password = <PASSWORD>"
        datConnection3.Open()
        Sql3.CommandText = "EXEC [spProcedimiento21_N] @f1,@f3,@f2, 'W'"
        agregar_parametro(Sql3, "@f1", f_1)
        agregar_parametro(Sql3, "@f3", f_3)
        agregar_parametro(Sql3, "@f2", f_2)
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
    End Sub

    ''' <summary>
    ''' Deletes stored codes after a Yes/No question defaulting to No, then closes the form. In
    ''' inventory mode it removes every cr_table23 row of the company, not just the listed ones;
    ''' otherwise it removes all codes of the product in Compra_N. The list must be non-empty,
    ''' although its items are not used in the delete.
    ''' </summary>
    Private Sub anular()
        On Error GoTo salir
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        Else
            If nameform = "INVENTARIO" Then
                tabla = "[cr_table23]"
            Else
                tabla = "[cr_table16det2]"
            End If
            Mensaje = aviso34
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Título = aviso23
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                conexionppal()
                If nameform = "INVENTARIO" Then
                    ' A table name cannot be a parameter, so it is concatenated. tabla holds one
                    ' of the two names set above.
                    Sql.CommandText = "Delete from " & tabla & " WHERE COMPANY = @empresa"
                    agregar_parametro(Sql, "@empresa", codempresa)
                Else
                    Sql.CommandText = "Delete from " & tabla & " WHERE DOC_COMP = @compra AND COMPANY = @empresa AND PTO = @prod"
                    agregar_parametro(Sql, "@compra", Compra_N)
                    agregar_parametro(Sql, "@empresa", codempresa)
                    agregar_parametro(Sql, "@prod", codeProd)
                End If
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
                MsgBox(aviso33 & " " & Label1.Text, MsgBoxStyle.Information, "CalvaTo")
                Me.Close()
                Exit Sub
            End If
        End If
        Exit Sub
salir:
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " + Err.Description)
    End Sub

    ''' <summary>
    ''' Opens the help page with the system's default handler; a failure to start it shows a
    ''' not-found message.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo salir
        Process.Start("http://www.pos-help.example")
        Exit Sub
salir:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    ''' <summary>
    ''' Uses the same routing by mode as Alt+A.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If nameform = "INVENTARIO" Then
            sav_Inventario()
        Else
            sav_Codigos()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        anular()
    End Sub

    ''' <summary>
    ''' Loads the company's stored inventory codes into the list and tags each with "BD" so that
    ''' sav_Inventario skips them. Clicking again appends the same codes again; being tagged, they
    ''' are still not reinserted.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error GoTo SALIR
        conexionppal()
        Sql.CommandText = "Select CODE1 From [cr_table23] Where COMPANY = @empresa ORDER BY CODE1 ASC"
        agregar_parametro(Sql, "@empresa", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            While recSet.Read
                Dim myitem As New ListViewItem(rLbx_2.Items.Count + 1)
                myitem.SubItems.Add(recSet.Item(0))
                myitem.Tag = "BD"
                rLbx_2.Items.Add(myitem)
            End While
        End If
        recSet.Close()
        datConnection.Close()
        TB_37.Focus()
        Exit Sub
SALIR:
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Same as pressing F1.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ayuda()
    End Sub

End Class
