' Books, rebooks and cancels one employee's appointments on a single date, drawing on slot, client
' and product tables. Load lists every company time slot, paints booked slots black and checks the
' slot whose position equals hora; when con_datos is "SI" it also refills client, product, notes
' and price from the stored appointment. Client and product are chosen by typing in TB_14 or TB_16
' and pressing Enter, which fills the shared popup rrLbx_3; fromcontrl records which box opened
' it, and filaini holds its paging offset. Saving, cancelling and setting a client price each
' write to the database, refresh AGENDA and close the form. Load reads fecha_sel, code_Empleado,
' hora and con_datos, so callers set them before showing it.
Option Compare Text
Imports System.Data.SqlClient
Imports Microsoft

Public Class ADD_TURNO
    ''' <summary>
    ''' codeProd and code_client hold codes without the company prefix; every query rebuilds the
    ''' stored keys as codempresa &amp; codeProd and codempresa &amp; "_" &amp; code_client.
    ''' fromcontrl is "TB_14" or "TB_16" and decides how popup rows are read back.
    ''' </summary>
    Public codeProd As String, code_client As String, hora As String, code_Empleado As String, con_datos As String, tipo_cliente As String, fromcontrl As String, mynum As String
    Public fecha_sel As Date
    ''' <summary>
    ''' filaini is the zero-based row offset of the popup's five-row page; fila counts rows while
    ''' lists are filled.
    ''' </summary>
    Public filaini As Integer, fila As Integer, Price_Pto As Double

    Private Sub ADD_TURNO_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ToolTip1.SetToolTip(Lb_1, av_121)
        ToolTip1.SetToolTip(rLb_1, av_121)
        On Error GoTo L0
        Call conexionppal()

        ' Each cr_table24 slot comes back in ORDEN order with a second column holding the matching
        ' cr_table25 HORA for this date and employee, or '' when the slot is free.
        Sql.CommandText = "Select HORA, IsNull((Select B.HORA FROM cr_table25 B Where B.FECHA = @fecha AND B.EMPLEADO = @empleado AND B.HORA = A.DOCUMENT),'') From [cr_table24] A Where A.COMPANY = @company ORDER BY A.ORDEN ASC"
        Sql.Parameters.Clear()
        ' The date is passed as a yyyy/MM/dd string because agregarParametro only takes strings.
        agregarParametro("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
        agregarParametro("@empleado", code_Empleado)
        agregarParametro("@company", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        If recSet.HasRows Then
            fila = 0
            Do While recSet.Read
                Dim elarchi As New ListViewItem(recSet(0).ToString)
                elarchi.SubItems.Add(recSet(0))
                rLbx_2.Items.Add(elarchi)
                ' Booked slots are shown black but stay checkable; sav_cita checks availability
                ' again before inserting.
                If recSet(1) <> "" Then rLbx_2.Items(fila).BackColor = Color.Black
                ' Slots are matched by list position, not by stored value: hora "3" checks the
                ' third row (fila 2). sav_cita relies on the same numbering when it builds
                ' codempresa & c.
                If fila + 1 = hora Then
                    rLbx_2.Items(fila).Checked = True
                End If
                fila = fila + 1
            Loop
        End If
        recSet.Close()
        ' traer_datos_de_cita uses the connection opened here and closed below, so it must run
        ' before that close. Option Compare Text makes this test accept "si" too.
        If con_datos = "SI" Then
            Call traer_datos_de_cita()
        End If

        datConnection.Close()

        TB_14.Focus()

        Exit Sub
L0:
        ' The error path closes whatever the failed step left open, so later calls can reopen the
        ' shared connection.
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default

        MsgBox("error " & Err.Description)
    End Sub
    Private Sub ADD_TURNO_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Alt+A and Alt+X act only while their buttons are visible. Suppressing the keypress keeps
        ' the letter out of the focused text box.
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
    Private Sub sav_cita()
        On Error GoTo L0
        ' Both texts must be filled and both codes must come from the popup; typing a name without
        ' picking it leaves the code empty and fails here.
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, vbCritical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_16.Text = "" Then
            MsgBox(aviso9 & " " & rLb_16.Text & " " & aviso10, vbCritical)
            TB_16.Focus()
            Exit Sub
        End If
        If codeProd = "" Then
            MsgBox(aviso9 & " " & rLb_16.Text & " " & aviso10, vbCritical)
            TB_16.Focus()
            Exit Sub
        End If
        If code_client = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, vbCritical)
            TB_14.Focus()
            Exit Sub
        End If

        Call conexionppal()

        ' The confirmation defaults to No, so Enter on the dialog does not save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            Dim cadmal As String = ""
            ' Every row for this client, product, employee and date is removed first, so saving
            ' replaces the booking instead of adding to it. Example: slots 3 and 4 were booked and
            ' 4 and 5 are now checked; both rows go, then 4 and 5 are inserted.
            Sql.CommandText = "Delete from cr_table25 WHERE FECHA = @fecha AND COMPANY = @company AND CLIENTE = @cliente AND EMPLEADO = @empleado AND PTO = @pto"
            Sql.Parameters.Clear()
            agregarParametro("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
            agregarParametro("@company", codempresa)
            agregarParametro("@cliente", codempresa & "_" & code_client)
            agregarParametro("@empleado", code_Empleado)
            agregarParametro("@pto", codempresa & codeProd)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Close()
            ' c is one-based, so the slot key for row c is codempresa followed by c.
            For c = 1 To rLbx_2.Items.Count
                If rLbx_2.Items(c - 1).Checked = True Then
                    ' Because the client's own rows were just deleted, a hit here means another
                    ' booking holds the slot; it is skipped and only the latest such slot is kept
                    ' in cadmal for the message.
                    Sql.CommandText = "Select [HORA] from cr_table25 WHERE FECHA = @fecha AND COMPANY = @company AND EMPLEADO = @empleado AND HORA = @hora"
                    Sql.Parameters.Clear()
                    agregarParametro("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
                    agregarParametro("@company", codempresa)
                    agregarParametro("@empleado", code_Empleado)
                    agregarParametro("@hora", codempresa & c.ToString)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    If recSet.HasRows Then
                        recSet.Close()
                        cadmal = av_120 & " " & Me.rLbx_2.Items(c - 1).Text
                    Else
                        recSet.Close()
                        Sql.CommandText = "insert into [cr_table25] (FECHA, COMPANY, HORA, CLIENTE, EMPLEADO, PTO, OBSERV) values(@fecha, @company, @hora, @cliente, @empleado, @pto, @observ)"
                        Sql.Parameters.Clear()
                        agregarParametro("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
                        agregarParametro("@company", codempresa)
                        agregarParametro("@hora", codempresa & c.ToString)
                        agregarParametro("@cliente", codempresa & "_" & code_client)
                        agregarParametro("@empleado", code_Empleado)
                        agregarParametro("@pto", codempresa & codeProd)
                        agregarParametro("@observ", TB_10.Text)
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        recSet.Close()
                    End If
                End If
            Next
            datConnection.Close()
            If cadmal <> "" Then
                MsgBox(cadmal)
            End If
            ' The agenda is rebuilt before the form closes so the new booking shows at once.
            AGENDA.generarreporte()
            Me.Close()
        Else
            datConnection.Close()
        End If

        Me.Cursor = Cursors.Default

        Exit Sub
L0:
        Me.Cursor = Cursors.Default

        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)
    End Sub
    Private Sub TB_14_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_14.KeyUp
        ' Any key other than Enter hides the popup, so it closes as soon as the user types or tabs
        ' away.
        If e.KeyCode <> Keys.Enter Then
            Me.rrLbx_3.Visible = False
            Exit Sub
        End If
        If TB_14.Text <> "" And e.KeyCode = Keys.Enter Then
            Call conexionppal()

            tabla = "cr_table2"
            fromcontrl = "TB_14"

            ' At most five clients whose name contains the text are returned, excluding TIPO 'V'
            ' and APTO '0000'; APTO becomes code_client when a row is picked.
            Sql.CommandText = "Select TOP 5 APTO, NAME, TIPO from " & tabla & " WHERE COMPANY = @company AND NAME LIKE '%' + @nombre + '%' AND TIPO <> 'V' AND APTO <> '0000' ORDER BY NAME ASC"
            Sql.Parameters.Clear()
            agregarParametro("@company", codempresa)
            agregarParametro("@nombre", TB_14.Text)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            If recSet.HasRows Then
                Me.rrLbx_3.Items.Clear()
                ' Columns are rebuilt only when the popup is hidden, so it takes the client layout
                ' of three columns before rows are added.
                If rrLbx_3.Visible = False Then
                    Me.rrLbx_3.Columns.Clear()
                    Me.rrLbx_3.Visible = True
                    Me.rrLbx_3.Left = TB_14.Left
                    Me.rrLbx_3.Width = TB_14.Width
                    Me.rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    Me.rrLbx_3.Columns.Add("NOMBRE", 450)
                    Me.rrLbx_3.Columns.Add("TIPO", 50)
                End If
                Do While recSet.Read
                    Dim elarchi As New ListViewItem(recSet(0).ToString)
                    elarchi.SubItems.Add(recSet(1))
                    elarchi.SubItems.Add(recSet(2))
                    Me.rrLbx_3.Items.Add(elarchi)
                Loop
            Else
                MsgBox(av_84)
                Me.rrLbx_3.Visible = False
            End If

            recSet.Close()
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                Me.rrLbx_3.Focus()
            End If
            datConnection.Close()
        End If
    End Sub
    Private Sub TB_16_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_16.KeyUp
        If e.KeyCode <> Keys.Enter Then
            Me.rrLbx_3.Visible = False
            Exit Sub
        End If
        If TB_16.Text <> "" And e.KeyCode = Keys.Enter Then
            Call conexionppal()

            tabla = "cr_table5"
            fromcontrl = "TB_16"

            ' The code column takes characters from the sixth onward of DOCUMENT. Both price
            ' columns use the client's own VALOR1 from cr_table5det2 when such a row exists;
            ' otherwise they fall back to the product's VALOR1 and VALOR2.
            Sql.CommandText = "Select TOP 5 SUBSTRING(A5.DOCUMENT,6,15) AS DOCUMENT, A5.DESCR, IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente),A5.VALOR1), IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente),A5.VALOR2) from cr_table5 A5 WHERE COMPANY = @company AND A5.DESCR LIKE '%' + @descr + '%' ORDER BY DESCR ASC"
            Sql.Parameters.Clear()
            agregarParametro("@cliente", codempresa & "_" & code_client)
            agregarParametro("@company", codempresa)
            agregarParametro("@descr", TB_16.Text)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            If recSet.HasRows Then
                Me.rrLbx_3.Items.Clear()
                If rrLbx_3.Visible = False Then
                    Me.rrLbx_3.Columns.Clear()
                    Me.rrLbx_3.Visible = True
                    Me.rrLbx_3.Left = TB_16.Left
                    Me.rrLbx_3.Width = TB_16.Width
                    ' The product layout has four columns; nexttop and the Enter handler read
                    ' PRECIO1 and PRECIO2 by these positions.
                    Me.rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    Me.rrLbx_3.Columns.Add("NOMBRE", 450)
                    Me.rrLbx_3.Columns.Add("PRECIO1", 100)
                    Me.rrLbx_3.Columns.Add("PRECIO2", 100)
                End If
                Do While recSet.Read
                    Dim elarchi As New ListViewItem(recSet(0).ToString)
                    elarchi.SubItems.Add(recSet(1))
                    elarchi.SubItems.Add(recSet(2))
                    elarchi.SubItems.Add(recSet(3))
                    Me.rrLbx_3.Items.Add(elarchi)
                Loop
            Else
                MsgBox(av_84)
                Me.rrLbx_3.Visible = False
            End If

            recSet.Close()
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                Me.rrLbx_3.Focus()
            End If

            datConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Repeats the search of the box named in fromcontrl, numbering matches with ROW_NUMBER and
    ''' keeping rows filaini+1 to filaini+5. Example: filaini 5 returns rows 6 to 10; a page with no
    ''' rows empties the list.
    ''' </summary>
    Private Sub nexttop()
        Call conexionppal()
        Sql.Parameters.Clear()
        If fromcontrl = "TB_14" Then
            ' In this paged form the client code is taken from DOCUMENT starting at the seventh
            ' character rather than from APTO.
            Sql.CommandText = "Select DOCUMENT, NAME, TIPO FROM (Select SUBSTRING(DOCUMENT,7,10) DOCUMENT, NAME, TIPO, ROW_NUMBER() OVER (ORDER BY NAME) as row FROM cr_table2 Where COMPANY = @company AND TIPO <> 'V' AND APTO <> '0000' AND NAME LIKE '%' + @nombre + '%') as alias Where row > " & filaini.ToString & " and row <= " & (filaini + 5).ToString
            agregarParametro("@company", codempresa)
            agregarParametro("@nombre", TB_14.Text)
        ElseIf fromcontrl = "TB_16" Then
            Sql.CommandText = "Select DOCUMENT, DESCR, VALOR1, VALOR2 FROM (Select SUBSTRING(A5.DOCUMENT,6,10) DOCUMENT, A5.DESCR, IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente),A5.VALOR1) as VALOR1, IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = A5.COMPANY AND C5.DOCUMENT = A5.DOCUMENT AND C5.CODE_CLIENTE = @cliente), A5.VALOR2) as VALOR2, ROW_NUMBER() OVER (ORDER BY A5.DESCR) as row FROM cr_table5 A5 Where A5.COMPANY = @company AND A5.DESCR LIKE '%' + @descr + '%') as alias Where row > " & filaini.ToString & " and row <= " & (filaini + 5).ToString
            agregarParametro("@cliente", codempresa & "_" & code_client)
            agregarParametro("@company", codempresa)
            agregarParametro("@descr", TB_16.Text)
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            Me.rrLbx_3.Items.Clear()
            Do While recSet.Read
                Dim elarchi As New ListViewItem(recSet(0).ToString)
                elarchi.SubItems.Add(recSet(1))
                ' The column count tells the layouts apart: three columns add TIPO, and the
                ' product layout also adds the second price.
                If rrLbx_3.Columns.Count > 2 Then
                    elarchi.SubItems.Add(recSet(2))
                    If fromcontrl = "TB_16" Then
                        elarchi.SubItems.Add(recSet(3))
                    End If
                End If
                Me.rrLbx_3.Items.Add(elarchi)
            Loop
        Else
            Me.rrLbx_3.Items.Clear()
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    Private Sub rrLbx_3_KeyUp(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyUp
        ' Plus moves one page forward and minus one page back. filaini is not held at zero, and a
        ' window such as -5 to 0 matches no row.
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then
            filaini = filaini + 5
            nexttop()
        ElseIf e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            filaini = filaini - 5
            nexttop()
        End If
    End Sub
    Private Sub rrLbx_3_KeyDown(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            If rrLbx_3.SelectedItems.Count > 0 Then
                ' A client pick sets the code, the displayed name and tipo_cliente; tipo_cliente
                ' then decides which price a later product pick shows.
                If fromcontrl = "TB_14" Then
                    code_client = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = Me.rrLbx_3.SelectedItems(0).SubItems(1).Text
                    tipo_cliente = rrLbx_3.SelectedItems(0).SubItems(2).Text
                ElseIf fromcontrl = "TB_16" Then
                    codeProd = rrLbx_3.SelectedItems(0).Text
                    TB_16.Text = Me.rrLbx_3.SelectedItems(0).SubItems(1).Text
                    ' Clients of type "X", or "x" under Option Compare Text, see PRECIO2; all
                    ' others see PRECIO1.
                    If tipo_cliente = "X" Then
                        Lb_1.Text = rrLbx_3.SelectedItems(0).SubItems(3).Text
                    Else
                        Lb_1.Text = rrLbx_3.SelectedItems(0).SubItems(2).Text
                    End If
                    Call traer_observ()
                End If
            End If
            ' The popup is closed and paging reset even when Enter is pressed with nothing
            ' selected.
            Call salirlistview3()
        End If
    End Sub
    ''' <summary>
    ''' Loads the note stored for this client and product; when no row exists, TB_10 keeps its
    ''' current text.
    ''' </summary>
    Private Sub traer_observ()
        Call conexionppal()
        Sql.CommandText = "Select OBSERV From cr_table5det2 Where COMPANY = @company AND DOCUMENT = @document AND CODE_CLIENTE = @cliente"
        Sql.Parameters.Clear()
        agregarParametro("@company", codempresa)
        agregarParametro("@document", codempresa & codeProd)
        agregarParametro("@cliente", codempresa & "_" & code_client)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            recSet.Read()
            TB_10.Text = (recSet(0))
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        ' Resetting filaini makes the next search start at the first page; focus then moves on to
        ' the next field.
        filaini = 0
        If fromcontrl = "TB_14" Then
            TB_16.Focus()
        ElseIf fromcontrl = "TB_16" Then
            Button4.Focus()
        End If
    End Sub
    Private Sub traer_datos_de_cita()
        ' Joins the booking with its client and product. SUBSTRING strips the prefixes to recover
        ' code_client, codeProd and the slot number, which are characters six to eight of HORA.
        ' The price is the client's own VALOR1 or the product's VALOR1.
        Sql.CommandText = "Select A2.NAME, A5.DESCR, B.OBSERV, SUBSTRING(B.CLIENTE,7,10), SUBSTRING(B.PTO,6,10), SUBSTRING(B.HORA,6,3), IsNull((Select C5.VALOR1 from cr_table5det2 C5 where C5.COMPANY = B.COMPANY AND C5.DOCUMENT = B.PTO AND C5.CODE_CLIENTE = B.CLIENTE), A5.VALOR1), DATEPART(dayofyear, A2.FECHA_NAC), DATEPART(dayofyear, GETDATE()), A2.FECHA_NAC From cr_table25 B, cr_table2 A2, cr_table5 A5 Where B.COMPANY = @company AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO AND B.EMPLEADO = @empleado AND B.FECHA = @fecha AND B.HORA = @hora"
        Sql.Parameters.Clear()
        agregarParametro("@company", codempresa)
        agregarParametro("@empleado", code_Empleado)
        agregarParametro("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
        agregarParametro("@hora", codempresa & hora)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            fila = 0
            ' When several rows match, each overwrites the fields, so the last row read sets them.
            Do While recSet.Read
                TB_14.Text = recSet(0)
                TB_16.Text = recSet(1)
                TB_10.Text = recSet(2)
                code_client = recSet(3)
                codeProd = recSet(4)
                Dim fila2 As Integer = (recSet(5))
                Price_Pto = (recSet(6))
                Lb_1.Text = FormatNumber(Price_Pto, 2)
                ' The stored slot number becomes a list index: slot 4 checks item 3, matching the
                ' numbering used on load.
                rLbx_2.Items((fila2) - 1).Checked = True
                ' Label1 shows when the birth day of year equals today's and the birth date is
                ' later than 1910-01-01. Example: a birth date of 1985-03-14 gives 19850314, which
                ' passes the year test.
                If recSet(7) = recSet(8) And (CDbl(Format(recSet(9), "yyyyMMdd"))) > 19100101 Then
                    Label1.Visible = True
                Else
                    Label1.Visible = False
                End If

                fila = fila + 1
            Loop
        End If
        recSet.Close()
    End Sub
    Private Sub anular()
        On Error GoTo L0

        ' An empty slot list means no slots are defined, so there is nothing to cancel.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If
        tabla = "[cr_table25]"
        Mensaje = aviso34
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso23

        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Call conexionppal()
            ' Only the row at slot hora for this client, employee and date is deleted; other slots
            ' the client holds stay booked.
            Sql.CommandText = "Delete from " & tabla & " WHERE CLIENTE = @cliente AND EMPLEADO = @empleado AND FECHA = @fecha AND HORA = @hora AND COMPANY = @company"
            Sql.Parameters.Clear()
            agregarParametro("@cliente", codempresa & "_" & code_client)
            agregarParametro("@empleado", code_Empleado)
            agregarParametro("@fecha", Format(fecha_sel, "yyyy/MM/dd"))
            agregarParametro("@hora", codempresa & hora)
            agregarParametro("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Close()
            datConnection.Close()
            AGENDA.generarreporte()
            Me.Close()
        End If
        Exit Sub
L0:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub ayuda()
        On Error GoTo L0
        ' The help page is opened through the shell; any failure falls through to the message
        ' below.
        System.Diagnostics.Process.Start("http://www.soporte-pos.example")
        Exit Sub
L0:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call sav_cita()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Call anular()
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Call ayuda()
    End Sub
    Private Sub forms_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Text = "LIBERANDO MEMORIA"
        ClearMemory()
    End Sub
    ''' <summary>
    ''' Sets a client-specific price for the chosen product, and works only after both client and
    ''' product are picked.
    ''' </summary>
    Private Sub Lb_1_DoubleClick(sender As Object, e As EventArgs) Handles Lb_1.DoubleClick
        If codeProd <> "" And code_client <> "" Then
            mynum = InputBox(aviso30, "CalvaTo", FormatNumber(Price_Pto, 2))
            ' InputBox returns "" on Cancel; that, the literal "Falso" and any non-numeric text
            ' are all rejected with the same message.
            If mynum = "" Then
                MsgBox(av_122, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            ElseIf mynum = "Falso" Then
                MsgBox(av_122, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            ElseIf Not IsNumeric(mynum) Then
                MsgBox(av_122, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            End If
            ' Group commas are removed before the value goes into the SQL text as a number
            ' literal, e.g. "1,250.50" becomes "1250.50".
            mynum = mynum.Replace(",", "")

            Call conexionppal()
            Sql.CommandText = "Select VALOR1 From cr_table5det2 WHERE DOCUMENT = @document AND CODE_CLIENTE = @cliente AND COMPANY = @company"
            Sql.Parameters.Clear()
            agregarParametro("@document", codempresa & codeProd)
            agregarParametro("@cliente", codempresa & "_" & code_client)
            agregarParametro("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Updates the existing client price row or inserts one, saving TB_10 as its note
            ' either way. The new price then shows in later product searches for this client.
            If recSet.HasRows Then
                recSet.Close()
                Sql.CommandText = "Update cr_table5det2 Set VALOR1 = " & mynum & ", OBSERV = @observ WHERE DOCUMENT = @document AND CODE_CLIENTE = @cliente AND COMPANY = @company"
                Sql.Parameters.Clear()
                agregarParametro("@observ", TB_10.Text)
                agregarParametro("@document", codempresa & codeProd)
                agregarParametro("@cliente", codempresa & "_" & code_client)
                agregarParametro("@company", codempresa)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
            Else
                recSet.Close()
                Sql.CommandText = "insert into [cr_table5det2] (DOCUMENT, CODE_CLIENTE, COMPANY, VALOR1, OBSERV) values(@document, @cliente, @company, " & mynum & ", @observ)"
                Sql.Parameters.Clear()
                agregarParametro("@document", codempresa & codeProd)
                agregarParametro("@cliente", codempresa & "_" & code_client)
                agregarParametro("@company", codempresa)
                agregarParametro("@observ", TB_10.Text)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
            End If

            datConnection.Close()

            AGENDA.generarreporte()
            Me.Close()
        End If
    End Sub
    Private Sub agregarParametro(nombre As String, valor As String)
        ' Nothing becomes "", so parameters never carry a null; every value, dates included, is
        ' sent as a string.
        Sql.Parameters.AddWithValue(nombre, If(valor, ""))
    End Sub
End Class
