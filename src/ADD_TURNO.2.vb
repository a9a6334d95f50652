' Form for booking, editing or cancelling an employee's appointment on a chosen date. It lists the
' company's time slots and marks the booked ones, and it lets the user pick a client and a product
' through a shared search popup before saving the checked slots. Load reads fecha_sel,
' code_Empleado, hora and con_datos, so these must be set before the form is shown. Slots, clients
' and products are stored with the company code in front (company & slot index, company & "_" &
' client, company & product), and reads strip that prefix with fixed SUBSTRING offsets. Each write
' ends by regenerating the AGENDA report and closing the form, and Option Compare Text makes
' string tests such as "SI" and "X" case-insensitive.
Option Compare Text
Public Class ADD_TURNO
    ''' <summary>
    ''' codeProd and code_client hold the bare product and client codes, and the company prefix is
    ''' added only when parameters are built. hora is the 1-based slot number as text. con_datos set
    ''' to "SI" makes Load fill in an existing appointment, and tipo_cliente comes from the chosen
    ''' client's TIPO column.
    ''' </summary>
    Public codeProd As String, code_client As String, hora As String, code_Empleado As String, con_datos As String, tipo_cliente As String
    ''' <summary>
    ''' fromcontrl records which text box, "TB_14" or "TB_16", last opened the rrLbx_3 popup, so
    ''' paging and selection know which query and fields apply. mynum holds the raw price text from
    ''' the input box.
    ''' </summary>
    Public fromcontrl As String, mynum As String
    ''' <summary>
    ''' filaini is the popup's paging offset in rows (0, 5, 10...) and is reset to 0 when the popup
    ''' closes. Price_Pto is the price shown in Lb_1 for an existing appointment.
    ''' </summary>
    Public fecha_sel As Date, filaini As Integer, fila As Integer, Price_Pto As Double
    Private Sub ADD_TURNO_Load(sender As Object, e As EventArgs) _
            Handles MyBase.Load
        ToolTip1.SetToolTip(Lb_1, av_121)
        ToolTip1.SetToolTip(rLb_1, av_121)
        On Error GoTo ErrHandler
        Call conexionppal()
        Sql.Parameters.Clear()
        ' The correlated subquery returns the slot's HORA from cr_table25 when this employee
        ' already has a booking in it on the chosen date, and an empty string otherwise, so each
        ' slot row carries its own taken flag in column 1.
        Sql.CommandText = "Select HORA, IsNull((Select B.HORA FROM cr_table25 B Where B.FECHA = @fecha" &
            " AND B.EMPLEADO = @empleado AND B.HORA = A.DOCUMENT),'') From [cr_table24] A Where A.COMPANY = @company ORDER BY A.ORDEN ASC"
        AddParam("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
        AddParam("@empleado", code_Empleado)
        AddParam("@company", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows = True Then
            fila = 0
            Do While recSet.Read()
                ' Item text and subitem both hold the slot's HORA; the list position, not this
                ' value, later becomes the stored slot key.
                Dim items = New ListViewItem(recSet(0).ToString)
                items.SubItems.Add(recSet(0))
                rLbx_2.Items.Add(items)
                ' Booked slots are painted black, and this includes the slot of the appointment
                ' being edited.
                If recSet(1) <> "" Then
                    rLbx_2.Items(fila).BackColor = Color.Black
                End If
                ' hora is text and is converted for the comparison, so with hora "3" the third row
                ' (fila 2) starts checked.
                If (fila + 1) = hora Then
                    rLbx_2.Items(fila).Checked = True
                End If
                fila = fila + 1
            Loop
        End If
        recSet.Close()
        ' traer_datos_de_cita uses the connection opened above, so it has to run before the Close
        ' below.
        If con_datos = "SI" Then
            Call traer_datos_de_cita()
        End If
        datConnection.Close()
        TB_14.Focus()
        Exit Sub
ErrHandler:
        ' The handler closes the reader and connection only if they are still open, since the
        ' error can come before or after either one is closed.
        If Not recSet.IsClosed Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub ADD_TURNO_KeyDown(sender As Object, e As KeyEventArgs) _
            Handles Me.KeyDown
        ' Alt+A saves and Alt+X cancels the appointment only while their buttons are visible; F1
        ' opens help and Alt+Q closes the form. SuppressKeyPress on save keeps the letter from
        ' reaching the focused control.
        If e.KeyData = (Keys.A Or Keys.Alt) And Button4.Visible = True Then
            e.SuppressKeyPress = True
            Call sav_cita()
        ElseIf e.KeyData = (Keys.X Or Keys.Alt) And Button3.Visible = True Then
            Call anular()
        ElseIf e.KeyData = Keys.F1 Then
            Call ayuda()
        ElseIf e.KeyData = (Keys.Q Or Keys.Alt) Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Checks that a client and a product were both typed and picked from the popup, then asks for
    ''' confirmation. It removes this client's existing rows for the same date, employee and
    ''' product, and inserts one row per checked slot. Deleting first frees the client's own earlier
    ''' slots, so re-saving an edited appointment does not find them taken.
    ''' </summary>
    Private Sub sav_cita()
        On Error GoTo ErrHandler
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_16.Text = "" Then
            MsgBox(aviso9 & " " & rLb_16.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_16.Focus()
            Exit Sub
        End If
        ' A text box can hold typed text without a popup selection, so the code variables are
        ' checked separately from the visible text.
        If codeProd = "" Then
            MsgBox(aviso9 & " " & rLb_16.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_16.Focus()
            Exit Sub
        End If
        If code_client = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        ' The connection is opened before the prompt, so both the Yes and No branches close it.
        Call conexionppal()
        Estilo = vbYesNo + vbCritical
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Dim mystr As String = ""
            Sql.Parameters.Clear()
            Sql.CommandText = "Delete from cr_table25 WHERE FECHA = @fecha" &
                " AND COMPANY = @company AND CLIENTE = @cliente AND EMPLEADO = @empleado AND PTO = @pto"
            AddParam("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
            AddParam("@company", codempresa)
            AddParam("@cliente", codempresa & "_" & code_client)
            AddParam("@empleado", code_Empleado)
            AddParam("@pto", codempresa & codeProd)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            recSet.Close()
            Dim rows As Integer = rLbx_2.Items.Count
            ' Slots are numbered from 1 by list position. Checking the first and third rows with
            ' company code C stores HORA values C & "1" and C & "3".
            For i As Integer = 1 To rows
                If rLbx_2.Items(i - 1).Checked Then
                    Sql.Parameters.Clear()
                    ' The check looks for any booking of this employee in the slot, whatever the
                    ' client. Another client's booking therefore blocks the insert and is reported
                    ' instead.
                    Sql.CommandText = "Select [HORA] from cr_table25 WHERE FECHA = @fecha" &
                        " AND COMPANY = @company AND EMPLEADO = @empleado" &
                        " AND HORA = @hora"
                    AddParam("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
                    AddParam("@company", codempresa)
                    AddParam("@empleado", code_Empleado)
                    AddParam("@hora", codempresa & i.ToString)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader()
                    If recSet.HasRows = True Then
                        recSet.Close()
                        ' Collisions are collected into one message shown after the loop, while
                        ' the free slots are still inserted.
                        mystr &= av_120 & " " & rLbx_2.Items(i - 1).Text
                    Else
                        recSet.Close()
                        Sql.Parameters.Clear()
                        Sql.CommandText = "insert into [cr_table25] (FECHA, COMPANY, HORA, CLIENTE, EMPLEADO, PTO, OBSERV) values(" &
                            "@fecha, @company, @hora, @cliente, @empleado, @pto, @observ)"
                        AddParam("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
                        AddParam("@company", codempresa)
                        AddParam("@hora", codempresa & i.ToString)
                        AddParam("@cliente", codempresa & "_" & code_client)
                        AddParam("@empleado", code_Empleado)
                        AddParam("@pto", codempresa & codeProd)
                        ' The note from TB_10 is stored on every inserted slot row.
                        AddParam("@observ", TB_10.Text)
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader()
                        recSet.Close()
                    End If
                End If
            Next
            datConnection.Close()
            If mystr <> "" Then
                MsgBox(mystr)
            End If
            ' Regenerates the agenda view so the new booking appears there before this form
            ' closes.
            AGENDA.generarreporte()
            Me.Close()
        Else
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHandler:
        Me.Cursor = Cursors.Default
        If Not recSet.IsClosed Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub TB_14_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_14.KeyUp
        ' Any key other than Enter hides the popup, so editing the text drops the shown matches.
        ' Enter with text runs the search.
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
        Else
            If TB_14.Text <> "" And e.KeyCode = Keys.Enter Then
                Call conexionppal()
                tabla = "cr_table2"
                fromcontrl = "TB_14"
                Sql.Parameters.Clear()
                ' Returns at most five clients whose NAME contains the text, excluding TIPO 'V'
                ' and APTO '0000'. Building the LIKE pattern inside SQL keeps the typed text a
                ' parameter.
                Sql.CommandText = "Select TOP 5 APTO, NAME, TIPO from " & tabla & " WHERE COMPANY = @company AND NAME LIKE '%' + @texto + '%' AND TIPO <> 'V' AND APTO <> '0000' ORDER BY NAME ASC"
                AddParam("@company", codempresa)
                AddParam("@texto", TB_14.Text)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                If recSet.HasRows Then
                    rrLbx_3.Items.Clear()
                    ' Columns are rebuilt only when the popup was hidden, so a repeated search
                    ' while it is open keeps the current layout.
                    If rrLbx_3.Visible = False Then
                        rrLbx_3.Columns.Clear()
                        rrLbx_3.Visible = True
                        rrLbx_3.Left = TB_14.Left
                        rrLbx_3.Width = TB_14.Width
                        Call rrLbx_3.Columns.Add("DOCUMENT ", 100)
                        Call rrLbx_3.Columns.Add("NOMBRE", 450)
                        Call rrLbx_3.Columns.Add("TIPO", 50)
                    End If
                    Do While recSet.Read()
                        Dim items = New ListViewItem(recSet(0).ToString)
                        ' rrLbx_3_KeyDown reads the column order DOCUMENT, NAME, TIPO back as
                        ' code, name and client type.
                        items.SubItems.Add(recSet(1))
                        items.SubItems.Add(recSet(2))
                        rrLbx_3.Items.Add(items)
                    Loop
                Else
                    MsgBox(av_84)
                    rrLbx_3.Visible = False
                End If
                recSet.Close()
                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                    rrLbx_3.Focus()
                End If
                datConnection.Close()
            End If
        End If
    End Sub
    Private Sub TB_16_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_16.KeyUp
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
        Else
            If TB_16.Text <> "" And e.KeyCode = Keys.Enter Then
                Call conexionppal()
                tabla = "cr_table5"
                fromcontrl = "TB_16"
                Sql.Parameters.Clear()
                ' When the client has its own row in cr_table5det2, both price columns show that
                ' row's VALOR1; otherwise they show the product's VALOR1 and VALOR2. SUBSTRING
                ' from position 6 drops the first five characters, so the code matches the bare
                ' codeProd that parameters later prefix again with codempresa.
                Sql.CommandText = "Select TOP 5 SUBSTRING(A5.DOCUMENT,6,15) AS DOCUMENT, A5.DESCR, IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente),A5.VALOR1), IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente),A5.VALOR2) from cr_table5 A5 WHERE COMPANY = @company AND A5.DESCR LIKE '%' + @texto + '%' ORDER BY DESCR ASC"
                AddParam("@cliente", codempresa & "_" & code_client)
                AddParam("@company", codempresa)
                AddParam("@texto", TB_16.Text)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                If recSet.HasRows Then
                    rrLbx_3.Items.Clear()
                    If rrLbx_3.Visible = False Then
                        rrLbx_3.Columns.Clear()
                        rrLbx_3.Visible = True
                        rrLbx_3.Left = TB_16.Left
                        rrLbx_3.Width = TB_16.Width
                        Call rrLbx_3.Columns.Add("DOCUMENT ", 100)
                        Call rrLbx_3.Columns.Add("NOMBRE", 450)
                        ' Products use four columns where clients use three, and nexttop uses this
                        ' count to decide how many fields to add.
                        Call rrLbx_3.Columns.Add("PRECIO1", 100)
                        Call rrLbx_3.Columns.Add("PRECIO2", 100)
                    End If
                    Do While recSet.Read()
                        Dim items = New ListViewItem(recSet(0).ToString)
                        items.SubItems.Add(recSet(1))
                        items.SubItems.Add(recSet(2))
                        items.SubItems.Add(recSet(3))
                        rrLbx_3.Items.Add(items)
                    Loop
                Else
                    MsgBox(av_84)
                    rrLbx_3.Visible = False
                End If
                recSet.Close()
                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                    rrLbx_3.Focus()
                End If
                datConnection.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads the popup with the next or previous five matches for the field named in fromcontrl.
    ''' Matches are numbered with ROW_NUMBER, and only rows filaini+1 through filaini+5 are kept.
    ''' With filaini 5 the popup shows matches 6 to 10, and an offset past either end returns
    ''' nothing and empties the popup.
    ''' </summary>
    Private Sub nexttop()
        Call conexionppal()
        If fromcontrl = "TB_14" Then
            Sql.Parameters.Clear()
            ' filaini is an integer formatted into the text, so only the search words travel as
            ' parameters.
            Sql.CommandText = "Select DOCUMENT, NAME, TIPO FROM (Select SUBSTRING(DOCUMENT,7,10) DOCUMENT, NAME, TIPO, ROW_NUMBER() OVER (ORDER BY NAME) as row FROM cr_table2 Where COMPANY = @company AND TIPO <> 'V' AND APTO <> '0000' AND NAME LIKE '%' + @texto + '%') as alias Where row > " & filaini.ToString & " and row <= " & (filaini + 5).ToString
            AddParam("@company", codempresa)
            AddParam("@texto", TB_14.Text)
        ElseIf fromcontrl = "TB_16" Then
            Sql.Parameters.Clear()
            Sql.CommandText = "Select DOCUMENT, DESCR, VALOR1, VALOR2 FROM (Select SUBSTRING(A5.DOCUMENT,6,10) DOCUMENT, A5.DESCR, IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente),A5.VALOR1) as VALOR1, IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente), A5.VALOR2) as VALOR2, ROW_NUMBER() OVER (ORDER BY A5.DESCR) as row FROM cr_table5 A5 Where A5.COMPANY = @company AND A5.DESCR LIKE '%' + @texto + '%') as alias Where row > " & filaini.ToString & " and row <= " & (filaini + 5).ToString
            AddParam("@cliente", codempresa & "_" & code_client)
            AddParam("@company", codempresa)
            AddParam("@texto", TB_16.Text)
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            rrLbx_3.Items.Clear()
            Do While recSet.Read()
                Dim items = New ListViewItem(recSet(0).ToString)
                items.SubItems.Add(recSet(1))
                ' The column count tells which query filled the popup: client lists get TIPO as a
                ' third field, and product lists get both prices.
                If rrLbx_3.Columns.Count > 2 Then
                    items.SubItems.Add(recSet(2))
                    If fromcontrl = "TB_16" Then
                        items.SubItems.Add(recSet(3))
                    End If
                End If
                rrLbx_3.Items.Add(items)
            Loop
        Else
            rrLbx_3.Items.Clear()
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    ''' <summary>
    ''' The plus keys move forward and the minus keys move back a page of five. filaini is not
    ''' bounded, so paging back from the first page shows an empty list until plus is pressed again.
    ''' </summary>
    Private Sub rrLbx_3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_3.KeyUp
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then
            filaini += 5
            Call nexttop()
        ElseIf e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            filaini -= 5
            Call nexttop()
        End If
    End Sub
    Private Sub rrLbx_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_3.KeyDown
        ' Enter copies the selected row into the field that opened the popup, and it closes the
        ' popup even when nothing is selected.
        If e.KeyCode = Keys.Enter Then
            If rrLbx_3.SelectedItems.Count > 0 Then
                If fromcontrl = "TB_14" Then
                    code_client = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    tipo_cliente = rrLbx_3.SelectedItems(0).SubItems(2).Text
                ElseIf fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    ' Clients of type "X" get the second price column (subitem 3) and other
                    ' clients get the first. The client must therefore be chosen before the
                    ' product for the matching price to show.
                    If tipo_cliente = "X" Then
                        Lb_1.Text = rrLbx_3.SelectedItems(0).SubItems(3).Text
                    Else
                        Lb_1.Text = rrLbx_3.SelectedItems(0).SubItems(2).Text
                    End If
                    Call traer_observ()
                End If
            End If
            Call salirlistview3()
        End If
    End Sub
    ''' <summary>
    ''' Loads the note kept for this client and product in cr_table5det2 into TB_10. With no such
    ''' record, TB_10 keeps its current text.
    ''' </summary>
    Private Sub traer_observ()
        Call conexionppal()
        Sql.Parameters.Clear()
        Sql.CommandText = "Select OBSERV From cr_table5det2 Where COMPANY = @company AND DOCUMENT = @documento AND CODE_CLIENTE = @cliente"
        AddParam("@company", codempresa)
        AddParam("@documento", codempresa & codeProd)
        AddParam("@cliente", codempresa & "_" & code_client)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            recSet.Read()
            TB_10.Text = recSet(0)
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        ' Resetting filaini makes the next search start at the first page. Focus then moves on,
        ' from client to product and from product to the save button.
        filaini = 0
        If fromcontrl = "TB_14" Then
            TB_16.Focus()
        ElseIf fromcontrl = "TB_16" Then
            Button4.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Fills the form from the booking in slot hora for this employee and date, joining client and
    ''' product names and the per-client or default price. It opens no connection of its own and
    ''' relies on the one Load holds open.
    ''' </summary>
    Private Sub traer_datos_de_cita()
        Sql.Parameters.Clear()
        ' The SUBSTRING offsets strip the stored prefixes: six characters from CLIENTE (company
        ' and underscore) and five from PTO and HORA. This gives back the bare codes and the slot
        ' number.
        Sql.CommandText = "Select A2.NAME, A5.DESCR, B.OBSERV, SUBSTRING(B.CLIENTE,7,10), SUBSTRING(B.PTO,6,10), SUBSTRING(B.HORA,6,3)," &
            " IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = B.COMPANY AND C5.DOCUMENT = B.PTO AND C5.CODE_CLIENTE = B.CLIENTE), A5.VALOR1), DATEPART(dayofyear, A2.FECHA_NAC), DATEPART(dayofyear, GETDATE()), A2.FECHA_NAC From cr_table25 B, cr_table2 A2, cr_table5 A5 Where B.COMPANY = @company" &
            " AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO AND B.EMPLEADO = @empleado AND B.FECHA = @fecha AND B.HORA = @hora"
        AddParam("@company", codempresa)
        AddParam("@empleado", code_Empleado)
        AddParam("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
        AddParam("@hora", codempresa & hora)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows = True Then
            fila = 0
            Do While recSet.Read()
                TB_14.Text = recSet(0)
                TB_16.Text = recSet(1)
                TB_10.Text = recSet(2)
                code_client = recSet(3)
                codeProd = recSet(4)
                Dim row As Integer = recSet(5)
                Price_Pto = recSet(6)

                Lb_1.Text = FormatNumber(Price_Pto, 2)
                ' Slot number 4 checks list index 3, which needs Load to have filled rLbx_2 first.
                rLbx_2.Items(row - 1).Checked = True
                ' Label1 shows when today's day of the year equals that of the client's birth date
                ' and the stored birth date is later than a fixed cutoff.
                If recSet(7) = recSet(8) And (Format(recSet(9), "yyyyMMdd")) > 19100101 Then
                    Label1.Visible = True
                Else
                    Label1.Visible = False
                End If
                fila = fila + 1
            Loop
        End If
        recSet.Close()
    End Sub
    ''' <summary>
    ''' After confirmation, removes only the single slot given by hora for this client, employee and
    ''' date, then refreshes the agenda and closes. Other slots the same client holds that day stay
    ''' in place.
    ''' </summary>
    Private Sub anular()
        On Error GoTo ErrHandler
        ' An empty slot list means Load found no slots, so there is nothing to cancel.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' tabla is shared state that other routines also set, so it is assigned here before being
        ' built into the statement.
        tabla = "[cr_table25]"
        Mensaje = aviso34
        Estilo = vbYesNo + vbCritical
        Título = aviso23
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta <> vbYes Then
            Exit Sub
        End If
        Call conexionppal()
        Sql.Parameters.Clear()
        Sql.CommandText = "Delete from " & tabla & " WHERE CLIENTE = @cliente AND EMPLEADO = @empleado AND FECHA = @fecha AND HORA = @hora AND COMPANY = @company"
        AddParam("@cliente", codempresa & "_" & code_client)
        AddParam("@empleado", code_Empleado)
        AddParam("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
        AddParam("@hora", codempresa & hora)
        AddParam("@company", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        recSet.Close()
        datConnection.Close()
        AGENDA.generarreporte()
        Me.Close()
        Exit Sub
ErrHandler:
        If Not recSet.IsClosed Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Opens the help page with the system's default handler; if starting it fails, a message is
    ''' shown instead of an error.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo ErrHandler
        System.Diagnostics.Process.Start("http://www.helpdesk.example")
        Exit Sub
ErrHandler:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button4.Click
        Call sav_cita()
    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Button3.Click
        Call anular()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button5.Click
        Call ayuda()
    End Sub
    ''' <summary>
    ''' Runs on every close path, including the ones after saving, cancelling or changing the price.
    ''' </summary>
    Private Sub forms_Closing(ByVal sender As Object, ByVal e As _
        System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Reset the form caption
        Me.Text = "LIBERANDO MEMORIA"
        ClearMemory()
    End Sub
    ''' <summary>
    ''' Double-clicking the price lets the user set a client-specific price for the chosen product.
    ''' It upserts cr_table5det2 together with the current note, then refreshes the agenda and
    ''' closes.
    ''' </summary>
    Private Sub Lb_1_DoubleClick(sender As Object, e As EventArgs) Handles Lb_1.DoubleClick
        If codeProd <> "" And code_client <> "" Then
            mynum = InputBox(aviso30, Title:="CalvaTo", DefaultResponse:=FormatNumber(Price_Pto, 2))
            ' Cancel in InputBox returns an empty string, which is rejected like any other invalid
            ' input.
            If mynum = "" Then
                MsgBox(av_122, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            ElseIf mynum = "Falso" Then
                MsgBox(av_122, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            ElseIf IsNumeric(mynum) = False Then
                MsgBox(av_122, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            End If
            ' Commas are removed before Val, which takes only a dot as the decimal separator, so
            ' "1,250.50" becomes 1250.5.
            mynum = mynum.Replace(",", "")
            Call conexionppal()
            Sql.Parameters.Clear()
            Sql.CommandText = "Select VALOR1 From cr_table5det2 WHERE DOCUMENT = @documento AND CODE_CLIENTE = @cliente AND COMPANY = @company"
            AddParam("@documento", codempresa & codeProd)
            AddParam("@cliente", codempresa & "_" & code_client)
            AddParam("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            If recSet.HasRows Then
                ' Parameters are not cleared here. The UPDATE or INSERT reuses @documento,
                ' @cliente and @company from the lookup, and only @valor and @observ are added.
                recSet.Close()
                Sql.CommandText = "Update cr_table5det2 Set VALOR1 = @valor, OBSERV = @observ WHERE DOCUMENT = @documento AND CODE_CLIENTE = @cliente AND COMPANY = @company"
                ' @valor goes in as a number through AddWithValue directly, unlike the text values
                ' passed through AddParam.
                Sql.Parameters.AddWithValue("@valor", Val(mynum))
                AddParam("@observ", TB_10.Text)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                recSet.Close()
            Else
                recSet.Close()
                Sql.CommandText = "insert into [cr_table5det2] (DOCUMENT, CODE_CLIENTE, COMPANY, VALOR1, OBSERV) values(@documento, @cliente, @company, @valor, @observ)"
                Sql.Parameters.AddWithValue("@valor", Val(mynum))
                AddParam("@observ", TB_10.Text)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                recSet.Close()
            End If
            datConnection.Close()
            AGENDA.generarreporte()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Every text parameter goes through here, with Nothing turned into an empty string. Dates
    ''' arrive already formatted as yyyy/MM/dd text.
    ''' </summary>
    Private Sub AddParam(ByVal name As String, ByVal value As String)
        Sql.Parameters.AddWithValue(name, If(value, ""))
    End Sub
End Class
