' Event handlers and helpers for the CLIENTE form, which serves several record kinds selected by
' nameform. In most text boxes and combo boxes, Enter is turned into a Tab so the user moves from
' field to field. The save button dispatches on nameform to a save routine for each kind, and
' other buttons open companion forms keyed by the client code in TB_1. The logo button copies a
' chosen image into a folder for the company, then walks the user through editing the stored print
' position and size of that logo. Option Compare Text makes every string comparison here
' case-insensitive, including the nameform checks and the tipo_f lookups.
Option Compare Text
Imports System.ComponentModel
Imports System.IO
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Swallowing Enter and simulating a Tab moves focus to the next control in tab order, so Enter
    ''' works as field advance; the handlers below repeat this pattern.
    ''' </summary>
    Private Sub TB_1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_1.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            ' Marking the key handled keeps the text box from acting on Enter itself before the
            ' Tab is sent.
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_2.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' One handler serves several boxes; its name comes from only the first of them.
    ''' </summary>
    Private Sub TB_4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_4.KeyPress, TB_50.KeyPress, TB_51.KeyPress, TB_25.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_5.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_6.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_7.KeyPress, TB_22.KeyPress, TB_23.KeyPress, TB_24.KeyPress, TB_45.KeyPress, TB_49.KeyPress, TB_48.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' On forms other than PROVEEDOR and USUARIOS, clicking TB_7 replaces an existing numeric value
    ''' with porc_iva; an empty or non-numeric entry is left as typed.
    ''' </summary>
    Private Sub TB_7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_7.Click
        If Not (nameform = "PROVEEDOR" Or nameform = "USUARIOS") Then
            If TB_7.Text <> "" Then
                If IsNumeric(TB_7.Text) Then
                    TB_7.Text = porc_iva
                End If
            End If
        End If

    End Sub

    Private Sub TB_8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_8.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_9.KeyPress, TB_43.KeyPress, TB_34.KeyPress, TB_35.KeyPress, TB_36.KeyPress, TB_38.KeyPress, TB_39.KeyPress, TB_40.KeyPress, TB_41.KeyPress, TB_44.KeyPress, TB_45.KeyPress
        ' In CONSECUTIVO mode, Enter is left to the control instead of moving focus to the next
        ' field. TB_45 tabs only through TB_7_KeyPress.
        If e.KeyChar = Convert.ToChar(Keys.Enter) And nameform <> "CONSECUTIVO" And sender IsNot TB_45 Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_12.KeyPress, TB_15.KeyPress, TB_16.KeyPress, TB_18.KeyPress, TB_19.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' The same Enter-to-Tab behaviour, applied to the combo boxes.
    ''' </summary>
    Private Sub CB_30_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CB_46.KeyPress, CB_47.KeyPress, CB_42.KeyPress, CB_33.KeyPress, CB_31.KeyPress, CB_30.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    End Sub

    ''' <summary>
    ''' Both SINC fields are set before Show, so they already hold TIP_CONS and the current TB_5
    ''' text when SINC is displayed.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        SINC.from_formulario = "TIP_CONS"
        SINC.tip_cons_sel = TB_5.Text
        SINC.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        limpiar()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        anular()
    End Sub

    ''' <summary>
    ''' The save routine is chosen by nameform; any value not listed here makes the button do
    ''' nothing, and the match ignores case.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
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

    ''' <summary>
    ''' A client code in TB_1 is required; without one, message av_115 is shown and no form opens.
    ''' The window title joins the button caption and empresa with two spaces.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If TB_1.Text <> "" Then
            PRICES_CLIENT.code_client = TB_1.Text
            PRICES_CLIENT.Text = Button6.Text & "  " & empresa
            PRICES_CLIENT.Show()
        Else
            MsgBox(av_115)
        End If
    End Sub

    ''' <summary>
    ''' DETALLES_CL is reused for contacts and for shipping sites; the nameform set before Show
    ''' selects which, and Button8 sets SIT_ENVIO instead.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If TB_1.Text <> "" Then
            DETALLES_CL.code_client = TB_1.Text
            DETALLES_CL.Text = Button7.Text & "  " & empresa
            DETALLES_CL.nameform = "CONTACTOS"
            DETALLES_CL.Show()
        Else
            MsgBox(av_115)
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If TB_1.Text <> "" Then
            DETALLES_CL.code_client = TB_1.Text
            DETALLES_CL.Text = Button8.Text & "  " & empresa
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
        ' Ejecutar el método para agregar el logo
        agregar_logo()
    End Sub

    ''' <summary>
    ''' Copies an image the user picks to Logo.jpg under rutahelp plus codempresa, asking first
    ''' before replacing an existing logo, then calls consulta_medidas to adjust its placement. The
    ''' destination is named Logo.jpg whatever the source extension, and the content is copied
    ''' unchanged. Any runtime error, such as an unreadable file or a failed copy, jumps to
    ''' ErrorHandler and shows Err.Description.
    ''' </summary>
    Private Sub agregar_logo()
        On Error GoTo ErrorHandler
        Dim rutaLogoDestino As String = rutahelp & codempresa & "\Logo.jpg"

        ' Verificar si ya existe un logo en la carpeta
        If IO.File.Exists(rutaLogoDestino) Then
            ' Preguntar al usuario si desea reemplazarlo
            Dim respuesta As DialogResult = MessageBox.Show("Ya existe un logo registrado. ¿Deseas reemplazarlo con uno nuevo?", "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' Answering No, or cancelling the file dialog, falls through to Exit Sub with nothing
            ' copied and no measurement prompts.
            If respuesta = DialogResult.Yes Then
                ' El usuario eligió "Sí", proceder con la selección del nuevo logo
                Dim openFileDialog As OpenFileDialog = OpenFileDialog1

                If openFileDialog.ShowDialog() = DialogResult.OK Then
                    ' Abrir el archivo seleccionado y copiarlo sobre el logo existente
                    Dim lector As New IO.StreamReader(openFileDialog.FileName)
                    ' The reader opened just above is closed at once; its effect is that a file
                    ' which cannot be opened raises an error and reaches ErrorHandler before any
                    ' copy.
                    lector.Close()
                    Dim origen As String = IO.Path.GetDirectoryName(openFileDialog.FileName)
                    Dim archivo As String = IO.Path.GetFileName(openFileDialog.FileName)
                    ' Combining the directory and the file name rebuilds the same full path the
                    ' dialog returned.
                    Dim UBICACION As String = IO.Path.Combine(origen, archivo)
                    ' The True argument lets the copy overwrite the existing Logo.jpg.
                    My.Computer.FileSystem.CopyFile(UBICACION, rutaLogoDestino, True)

                    ' Mostrar mensaje de éxito
                    MessageBox.Show("El logo ha sido reemplazado correctamente.", "CysaRio", MessageBoxButtons.OK)
                    consulta_medidas()
                    Return
                End If
            End If

        Else
            ' No existe un logo en la carpeta, proceder con la selección normal del archivo
            Dim openFileDialog As OpenFileDialog = OpenFileDialog1

            If openFileDialog.ShowDialog() = DialogResult.OK Then
                ' Crear el directorio si no existe
                If Not IO.Directory.Exists(rutahelp & codempresa & "\") Then
                    ' The company folder must exist before the copy. CopyFile below passes no
                    ' overwrite flag, and this branch runs only when Logo.jpg is absent.
                    My.Computer.FileSystem.CreateDirectory(rutahelp & codempresa & "\")
                End If

                ' Abrir el archivo seleccionado y copiarlo en la carpeta
                Dim lector As New IO.StreamReader(openFileDialog.FileName)
                lector.Close()
                Dim origen As String = IO.Path.GetDirectoryName(openFileDialog.FileName)
                Dim archivo As String = IO.Path.GetFileName(openFileDialog.FileName)
                Dim UBICACION As String = IO.Path.Combine(origen, archivo)
                My.Computer.FileSystem.CopyFile(UBICACION, rutaLogoDestino)

                ' Mostrar mensaje de éxito
                MessageBox.Show("El logo ha sido agregado correctamente.", "CysaRio", MessageBoxButtons.OK)
                consulta_medidas()
                Return
            End If
        End If

        ' The normal exit, so the handler below runs only after an error.
        Exit Sub
ErrorHandler:
        ' En caso de error, mostrar mensaje con el detalle del error
        MsgBox("Error: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Reads the first cr_parametro row for this company whose CONTROL contains FACTURAPDF or
    ''' FACTURAIMP and also D1, then asks for new left, top, width and height values. The answers
    ''' are written back to every row matching the same filter. Single quotes in codempresa are
    ''' doubled before it goes into the SQL text. Confirmation av_310 is shown whether or not
    ''' anything was written.
    ''' </summary>
    Private Sub consulta_medidas()
        conexionppal()

        ' The top 1 row only supplies the defaults; the UPDATE below applies the answers to all
        ' rows matching the same filter.
        Sql.CommandText = "SELECT top 1 [LEFT], [TOP], [WIDTH], [HEIGHT] FROM cr_parametro where COMPANY = '" & Replace(codempresa, "'", "''") & "' AND ([CONTROL] LIKE '%FACTURAPDF%' Or [CONTROL] LIKE '%FACTURAIMP%') AND [CONTROL] LIKE '%D1%'"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()

        ' All four values start at 0, so when no row matches, WIDTH stays 0 and the UPDATE is
        ' skipped.
        Dim LEFT As Integer = 0
        Dim TOP As Integer = 0
        Dim WIDTH As Integer = 0
        Dim HEIGHT As Integer = 0

        If recSet.HasRows Then
            recSet.Read()
            LEFT = recSet(0)
            TOP = recSet(1)
            WIDTH = recSet(2)
            HEIGHT = recSet(3)

            ' The stored values are offered as defaults. A cancelled, empty or non-numeric answer
            ' leaves the width at 0, so nothing is written.
            If Not (leer_medida(av_306, recSet(0), LEFT) AndAlso leer_medida(av_307, recSet(1), TOP) AndAlso leer_medida(av_308, recSet(2), WIDTH) AndAlso leer_medida(av_309, recSet(3), HEIGHT)) Then
                ' AndAlso stops at the first failed prompt, so later prompts are not shown, and
                ' zeroing WIDTH discards any values already accepted. Example: entering 10 for
                ' left and then cancelling top writes nothing.
                WIDTH = 0
            End If
        End If

        recSet.Close()

        ' Width and height must both be non-zero; for example, answering 0 for height skips the
        ' write even though the other three answers were numeric.
        If WIDTH <> 0 And HEIGHT <> 0 Then
            Sql.CommandText = "UPDATE cr_parametro SET [LEFT] = " & LEFT.ToString() & ", [TOP] = " & TOP.ToString() & ", [WIDTH] = " & WIDTH.ToString() & ", [HEIGHT] = " & HEIGHT.ToString() & " WHERE COMPANY = '" & Replace(codempresa, "'", "''") & "' AND ([CONTROL] LIKE '%FACTURAPDF%' Or [CONTROL] LIKE '%FACTURAIMP%') AND [CONTROL] LIKE '%D1%'"

            Sql.Connection = datConnection
            ' The statement runs through the shared Sql command, and the reader it returns is
            ' closed before the connection is closed.
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Close()
        End If

        ' The connection opened by conexionppal is closed on both the update and the no-update
        ' paths.
        datConnection.Close()
        MessageBox.Show(av_310, "CysaRio", MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' Shows an InputBox prefilled with the current value and reports whether the answer was
    ''' numeric. Only a numeric answer changes valor, so a False result leaves the caller's value as
    ''' it was. Cancel returns an empty string, which IsNumeric rejects.
    ''' </summary>
    Private Function leer_medida(ByVal prompt As String, ByVal actual As Object, ByRef valor As Integer) As Boolean
        Dim v As String = InputBox(prompt, "CysaRio", actual)
        If Not IsNumeric(v) Then Return False
        ' The string is converted to Integer implicitly, so a decimal answer is rounded; for
        ' example, 12.6 becomes 13.
        valor = v
        Return True
    End Function

    ''' <summary>
    ''' CODIGOS is closed first so that the new nameform and codeProd are in place when it is shown
    ''' again. Nothing happens when TB_1 is empty.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If TB_1.Text <> "" Then
            CODIGOS.Close()
            CODIGOS.nameform = "PRODUCTO"
            CODIGOS.codeProd = TB_1.Text
            CODIGOS.Show()
        End If
    End Sub
    ''' <summary>
    ''' Opens the help address only for USUARIOS and NOVEDAD; other nameform values do nothing. If
    ''' the process fails to start, control goes to merror and a message is shown.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo merror
        If nameform = "USUARIOS" Then
            System.Diagnostics.Process.Start("http://www.posvendor.example")
        ElseIf nameform = "NOVEDAD" Then
            System.Diagnostics.Process.Start("http://www.posvendor.example")
        End If
        Exit Sub
merror:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    ''' <summary>
    ''' Memory is released first. If this form was opened for a new client, focus returns to PEDIDO
    ''' and newClient is cleared, so the next close takes the other branch. Otherwise SubMenu_1 is
    ''' shown, unless the form is in PRESUP mode.
    ''' </summary>
    Private Sub forms_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Text = "LIBERANDO MEMORIA"
        ClearMemory()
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
    ''' Maps an invoice-type label to its code, 1 to 5, through the shared field tipo_f2. An unknown
    ''' label leaves tipo_f2 unchanged, so the previous result is returned; for example, FACTURA IVA
    ''' followed by an unknown label gives 3 both times.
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
    ''' The inverse of tipo_f over the same five pairs, and it behaves the same on unknown input
    ''' because it also writes tipo_f2. For a round trip the labels must match those in tipo_f
    ''' exactly, apart from case.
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
