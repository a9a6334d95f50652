' Runs the button and keyboard events of the shared CLIENTE form, whose behaviour is chosen by the
' string in nameform (USUARIOS, PROVEEDOR, PARAMETRO, CONSECUTIVO, PRESUP and others). Most text
' and combo boxes turn Enter into Tab so the user moves through fields with the keyboard. Buttons
' either call this form's save, clear and cancel routines, or fill fields on other default form
' instances and then show them. The logo upload copies an image into the company folder and then
' calls consulta_medidas, which asks for the logo's position and size and writes them to
' cr_parametro. Option Compare Text makes every string comparison here case-insensitive, including
' the nameform checks and the tipo_f lookups.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Private Sub TB_19_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_19.Leave
        ' An empty box is accepted as is and leaves days_payment unchanged.
        If TB_19.Text = "" Then Exit Sub
        If IsNumeric(TB_19.Text) Then
            ' The text goes into days_payment and is written back, so the box shows the value as
            ' that field stores it; non-numeric text is rejected and cleared.
            days_payment = TB_19.Text
            TB_19.Text = days_payment
        Else
            MessageBox.Show(av_103)
            TB_19.Text = ""
        End If
    End Sub
    Private Sub TB_1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_1.KeyPress
            ' Marking the key handled stops the Enter character from reaching the control;
            ' SendKeys then moves focus to the next control in tab order. The handlers below use
            ' the same pattern.
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                e.Handled = True
                SendKeys.Send("{TAB}")
            End If
        End Sub
    Private Sub TB_2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_2.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_4.KeyPress, TB_25.KeyPress, TB_50.KeyPress, TB_51.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_5.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_6.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_7.KeyPress, TB_22.KeyPress, TB_23.KeyPress, TB_24.KeyPress, TB_45.KeyPress, TB_48.KeyPress, TB_49.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_7.Click
        ' Outside PROVEEDOR and USUARIOS, clicking a box that holds a number replaces it with
        ' porc_iva; empty or non-numeric text is left alone.
        If nameform <> "PROVEEDOR" AndAlso nameform <> "USUARIOS" Then
            If TB_7.Text = "" Then Exit Sub
            If IsNumeric(TB_7.Text) Then
                TB_7.Text = porc_iva
            End If
        End If
    End Sub
    Private Sub TB_8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_8.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_9.KeyPress, TB_34.KeyPress, TB_35.KeyPress, TB_36.KeyPress, TB_38.KeyPress, TB_39.KeyPress, TB_40.KeyPress, TB_41.KeyPress, TB_43.KeyPress, TB_44.KeyPress, TB_45.KeyPress
        ' In CONSECUTIVO, Enter is not turned into Tab for these fields. TB_45 is also wired to
        ' TB_7_KeyPress, so it still tabs there. In other forms TB_45 tabs only through TB_7_KeyPress.
        If e.KeyChar = Convert.ToChar(Keys.Return) And nameform <> "CONSECUTIVO" And sender IsNot TB_45 Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_12.KeyPress, TB_15.KeyPress, TB_16.KeyPress, TB_18.KeyPress, TB_19.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub CB_30_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CB_30.KeyPress, CB_31.KeyPress, CB_33.KeyPress, CB_42.KeyPress, CB_46.KeyPress, CB_47.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    End Sub
    Private Sub Button13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button13.Click
        ' The SINC fields are set before Show so the form has them when it opens.
        SINC.from_formulario = "TIP_CONS"
        SINC.tip_cons_sel = TB_5.Text
        SINC.Show()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        limpiar()
    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        anular()
    End Sub
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Saving is sent to the routine for the current nameform; any other nameform does nothing.
        If nameform = "USUARIOS" Then
            savClient()
        ElseIf nameform = "PARAMETRO" Then
            savParam()
        ElseIf nameform = "NOVEDAD" Then
            savNoved()
        ElseIf nameform = "PRESUP" Then
            savPresup()
        ElseIf nameform = "CUENTA" Then
            savCuenta()
        ElseIf nameform = "BANCO" Then
            savBanco()
        ElseIf nameform = "PROVEEDOR" Then
            savProveed()
        ElseIf nameform = "CONSECUTIVO" Then
            savConsecutivo()
        End If

    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ayuda()
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' A client code in TB_1 is required before the price form opens; otherwise av_115 is
        ' shown.
        If TB_1.Text <> "" Then
            PRICES_CLIENT.code_client = TB_1.Text
            PRICES_CLIENT.Text = Button6.Text + "  " + empresa
            PRICES_CLIENT.Show()
        Else
            MsgBox(av_115)
        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If TB_1.Text <> "" Then
            DETALLES_CL.code_client = TB_1.Text
            DETALLES_CL.Text = Button7.Text + "  " + empresa
            ' DETALLES_CL serves both contacts and shipping sites; nameform picks the mode and
            ' must be set before Show.
            DETALLES_CL.nameform = "CONTACTOS"
            DETALLES_CL.Show()
        Else
            MsgBox(av_115)
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If TB_1.Text <> "" Then
            DETALLES_CL.code_client = TB_1.Text
            DETALLES_CL.Text = Button8.Text + "  " + empresa
            DETALLES_CL.nameform = "SIT_ENVIO"
            DETALLES_CL.Show()
        Else
            MsgBox(av_115)
        End If

    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        If TB_1.Text <> "" Then

        End If
    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        agregar_mail_FE()
    End Sub
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        'SUBIR LOGO IMAGEN
        agregar_logo()
    End Sub

    Private Sub agregar_logo()
        ' Any failure, such as an unreadable file or a failed copy, jumps to erroArch and shows
        ' the error text.
        On Error GoTo erroArch
        ' The chosen image is always stored under the fixed name Logo.jpg in the company folder,
        ' whatever its own name is.
        Dim logoPath As String = rutahelp + codempresa + "\Logo.jpg"

        ' Verificar si ya existe un logo
        If IO.File.Exists(logoPath) Then
            ' If a logo already exists, it is replaced only after the user confirms. Answering No,
            ' or cancelling the file dialog, leaves the old logo unchanged.
            If MessageBox.Show("Ya existe un logo registrado. ¿Deseas reemplazarlo con uno nuevo?", "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Si decide reemplazar el logo
                If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                    ' Leer archivo seleccionado
                    Dim sr As New IO.StreamReader(OpenFileDialog1.FileName)
                    ' Opening and closing a reader on the file makes an unreadable file fail here,
                    ' before anything is copied.
                    sr.Close()
                    Dim ord As String = IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
                    Dim baseName = IO.Path.GetFileName(OpenFileDialog1.FileName)
                    Dim s As String = ord + "\" + baseName
                    ' Copiar el nuevo archivo seleccionado sobre el logo existente
                    My.Computer.FileSystem.CopyFile(s, logoPath, True)

                    MessageBox.Show("El logo ha sido reemplazado correctamente.", "CysaRio", MessageBoxButtons.OK)
                    consulta_medidas()
                End If
            Else
                Exit Sub
            End If
        Else
            ' Si no existe un logo, agregar uno nuevo
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                ' The company folder may not exist yet for a first logo, so it is created before
                ' the copy.
                If Not IO.Directory.Exists(rutahelp + codempresa + "\") Then
                    My.Computer.FileSystem.CreateDirectory(rutahelp + codempresa + "\")
                End If

                ' Leer archivo seleccionado
                Dim sr As New IO.StreamReader(OpenFileDialog1.FileName)
                sr.Close()
                Dim dir As String = IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
                Dim baseName = IO.Path.GetFileName(OpenFileDialog1.FileName)
                Dim s As String = dir + "\" + baseName

                ' Copiar el archivo seleccionado al directorio del cliente
                My.Computer.FileSystem.CopyFile(s, logoPath)

                MessageBox.Show("El logo ha sido agregado correctamente.", "CysaRio", MessageBoxButtons.OK)
                ' After a successful copy, the user is asked for the logo's placement.
                consulta_medidas()
            End If
        End If
        Exit Sub

erroArch:
        MsgBox("Error: " + Err.Description)
    End Sub
    Private Sub consulta_medidas()
        ' This uses the shared Sql command, recSet reader and datConnection, so it relies on
        ' conexionppal opening the connection first, and it closes that connection at the end.
        conexionppal()
        Dim scl As Integer = 0
        Dim cls As Integer = 0
        Dim sw As Integer = 0
        Dim sh As Integer = 0
        Dim swid As Integer = 0
        Dim shei As Integer = 0
        ' Takes the first parameter row for the company whose CONTROL contains FACTURAPDF or
        ' FACTURAIMP and also D1.
        Sql.CommandText = "SELECT top 1 [LEFT], [TOP], [WIDTH], [HEIGHT] FROM cr_parametro where COMPANY = @COMPANY AND ([CONTROL] LIKE '%FACTURAPDF%' Or [CONTROL] LIKE '%FACTURAIMP%') AND [CONTROL] LIKE '%D1%'"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@COMPANY", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            recSet.Read()
            scl = recSet(0)
            cls = recSet(1)
            swid = recSet(2)
            shei = recSet(3)

            ' Each prompt shows the current value from the row. AndAlso stops at the first
            ' non-numeric answer or cancelled prompt, so later prompts are skipped and swid is
            ' zeroed to block the update.
            If Not (leer_medida(av_306, recSet(0), sw) AndAlso leer_medida(av_307, recSet(1), sh) AndAlso leer_medida(av_308, recSet(2), swid) AndAlso leer_medida(av_309, recSet(3), shei)) Then
                swid = 0
            End If
        End If
        recSet.Close()

        ' With no matching row, swid stays 0, so nothing is written. Example: current 10, 20, 100,
        ' 50 and answers 15, 25, 120, 60 update LEFT=15, TOP=25, WIDTH=120, HEIGHT=60.
        If swid <> 0 And shei <> 0 Then
            ' The UPDATE uses the same CONTROL filter without TOP 1, so every matching row for the
            ' company gets the new values.
            Sql.CommandText = "UPDATE cr_parametro SET [LEFT] = " + sw.ToString + ", [TOP] = " + sh.ToString + ", [WIDTH] = " + swid.ToString + ", [HEIGHT] = " + shei.ToString + " WHERE COMPANY = @COMPANY AND ([CONTROL] LIKE '%FACTURAPDF%' Or [CONTROL] LIKE '%FACTURAIMP%') AND [CONTROL] LIKE '%D1%'"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@COMPANY", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            recSet.Close()
        End If
        Sql.Parameters.Clear()
        datConnection.Close()

        ' This message appears whether or not the update ran.
        MessageBox.Show(av_310, "CysaRio", MessageBoxButtons.OK)
    End Sub

    Private Function leer_medida(ByVal prompt As String, ByVal actual As Object, ByRef valor As Integer) As Boolean
        ' InputBox returns an empty string on cancel, and IsNumeric rejects that, so cancelling
        ' returns False.
        Dim v As String = InputBox(prompt, "CysaRio", actual)
        If Not IsNumeric(v) Then Return False
        ' The string is converted to an integer on assignment, so an answer such as 12.6 is stored
        ' as 13.
        valor = v
        Return True
    End Function

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If TB_1.Text = "" Then Exit Sub
        ' Closing the default CODIGOS instance first means the fields below are set on a fresh
        ' instance if one was open.
        CODIGOS.Close()

        CODIGOS.nameform = "PRODUCTO"
        CODIGOS.codeProd = TB_1.Text
        CODIGOS.Show()
    End Sub
    Private Sub ayuda()
        On Error GoTo Err
        ' Only USUARIOS and NOVEDAD open a help page in the default browser; other modes do
        ' nothing. If the start fails, a not-found message is shown.
        If nameform = "USUARIOS" Then
            Process.Start("http://www.pos-help.example")
        ElseIf nameform = "NOVEDAD" Then
            Process.Start("http://www.pos-help.example")
        End If
        Exit Sub
Err:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub
    Private Sub forms_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The title changes before ClearMemory runs, so it shows during the cleanup.
        Text = "LIBERANDO MEMORIA"
        ClearMemory()
        ' A non-empty newClient sends focus back to PEDIDO and is then reset. Otherwise SubMenu_1
        ' is shown, except in PRESUP mode.
        If newClient <> "" Then
            PEDIDO.Focus()
            newClient = ""
        Else
            If nameform <> "PRESUP" Then
                SubMenu_1.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps an invoice type name to its code through the shared tipo_f2 field, for example "FACTURA
    ''' IVA" gives "3". An unmatched name returns whatever tipo_f2 already held.
    ''' </summary>
    Private Function tipo_f(ByVal numero As String) As String
        If numero = "LISTA DE EMPAQUE" Then
            tipo_f2 = "1"
        ElseIf numero = "FACTURA SIN IVA" Then
            tipo_f2 = "2"
        ElseIf numero = "FACTURA IVA" Then
            tipo_f2 = "3"
        ElseIf numero = "FACTURA IVA Y PPROPINA" Then
            tipo_f2 = "4"
        ElseIf numero = "FACTURA PROPINA NO IVA" Then
            tipo_f2 = "5"
        End If
        Return tipo_f2
    End Function
    ''' <summary>
    ''' The reverse of tipo_f: "3" gives "FACTURA IVA". It also writes tipo_f2, so an unknown code
    ''' returns the previous value.
    ''' </summary>
    Private Function arctipo_f(ByVal numero As String) As String
        If numero = "1" Then
            tipo_f2 = "LISTA DE EMPAQUE"
        ElseIf numero = "2" Then
            tipo_f2 = "FACTURA SIN IVA"
        ElseIf numero = "3" Then
            tipo_f2 = "FACTURA IVA"
        ElseIf numero = "4" Then
            tipo_f2 = "FACTURA IVA Y PPROPINA"
        ElseIf numero = "5" Then
            tipo_f2 = "FACTURA PROPINA NO IVA"
        End If
        Return tipo_f2
    End Function

End Class
