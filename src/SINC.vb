' Drives a settings dialog whose up to nine buttons work in one of two modes, chosen by
' from_formulario before the form loads. In the "TIP_CONS" mode the buttons upload or download the
' company logo through a GeneraXmlData web-service call, edit invoice notes and certificate values
' kept in SQL tables, run a stored procedure, or open RESOL_FE for one resolution type; the
' actions tied to a series require tip_cons_sel to be non-empty. In the other mode the buttons
' pass a group code to envio_a_sinc, which copies tables through inicio.sincronizar. The database
' methods share the module-level Sql, recSet, datConnection and datConnection3 objects, close them
' before leaving, and route failures to On Error handlers that reset the cursor and close whatever
' is still open. Option Compare Text makes every string "=" here case-insensitive, so "tip_cons"
' selects the same mode as "TIP_CONS".
Option Compare Text
Imports System.IO
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Security.Policy
Imports generaxml_data.facturaDIAN
Imports System.Windows.Forms
Imports System.Drawing

Public Class SINC
    ''' <summary>
    ''' Mode switch read by the Load handler and by every Click handler; it must be set before the
    ''' form is shown, because the captions are assigned only once at load.
    ''' </summary>
    Public from_formulario As String
    ''' <summary>
    ''' Holds the caption that was showing before a long action, so the action can put it back after
    ''' temporarily replacing it with a progress text.
    ''' </summary>
    Public titulo As String
    ''' <summary>
    ''' Series code that certificate editing, the stored procedure and RESOL_FE act on; when it is
    ''' empty, those buttons show an error box and do nothing else.
    ''' </summary>
    Public tip_cons_sel As String
    ''' <summary>
    ''' Scratch flag reused for the logo file check and then for the folder check in
    ''' Read_logo_from_server.
    ''' </summary>
    Public exists As Boolean
    ''' <summary>
    ''' Fills the button captions for the current mode. In the non-TIP_CONS mode only the first six
    ''' buttons stay visible, so the last three are used only in the TIP_CONS mode.
    ''' </summary>
    Private Sub SINC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If from_formulario = "TIP_CONS" Then
            Me.Text = av_437
            CBTf1.Text = av_311 'logo
            CBTf2.Text = av_312
            CBTf3.Text = av_330 'invoice notes
            CBTf4.Text = av_351 'cert
            CBTf5.Text = av_415 'acr
            CBTf6.Text = av_431
            CBTf7.Text = av_438 'facturacion electronica
            CBTf8.Text = av_441 'documento soporte
            CBTf9.Text = av_443 'nomina electronica
            ' Hidden in the TIP_CONS mode, so CBTf6_Click cannot be reached from this button in
            ' that mode.
            CBTf6.Visible = False
        Else
            CBTf1.Text = av_313
            CBTf2.Text = av_314
            CBTf3.Text = av_315
            CBTf4.Text = av_316
            CBTf5.Text = av_317
            CBTf6.Text = av_318
            CBTf7.Visible = False
            CBTf8.Visible = False
            CBTf9.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Each of the nine buttons has this trio of handlers: a hover image on MouseMove, the normal
    ''' image on MouseLeave and a pressed image on MouseDown. No MouseUp handler exists, so the
    ''' pressed image stays until the pointer moves again and MouseMove restores the hover image.
    ''' </summary>
    Private Sub CBTf1_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf1.MouseMove
        CBTf1.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf1_MouseLeave(sender As Object, e As EventArgs) Handles CBTf1.MouseLeave
        CBTf1.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf1_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf1.MouseDown
        CBTf1.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf2_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf2.MouseMove
        CBTf2.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf2_MouseLeave(sender As Object, e As EventArgs) Handles CBTf2.MouseLeave
        CBTf2.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf2_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf2.MouseDown
        CBTf2.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf3_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf3.MouseMove
        CBTf3.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf3_MouseLeave(sender As Object, e As EventArgs) Handles CBTf3.MouseLeave
        CBTf3.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf3_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf3.MouseDown
        CBTf3.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf4_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf4.MouseMove
        CBTf4.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf4_MouseLeave(sender As Object, e As EventArgs) Handles CBTf4.MouseLeave
        CBTf4.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf4_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf4.MouseDown
        CBTf4.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf5_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf5.MouseMove
        CBTf5.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf5_MouseLeave(sender As Object, e As EventArgs) Handles CBTf5.MouseLeave
        CBTf5.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf5_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf5.MouseDown
        CBTf5.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf6_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseMove
        CBTf6.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf6_MouseLeave(sender As Object, e As EventArgs) Handles CBTf6.MouseLeave
        CBTf6.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf6_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseDown
        CBTf6.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf7_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf7.MouseMove
        CBTf7.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf7_MouseLeave(sender As Object, e As EventArgs) Handles CBTf7.MouseLeave
        CBTf7.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf7_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf7.MouseDown
        CBTf7.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf8_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf8.MouseMove
        CBTf8.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf8_MouseLeave(sender As Object, e As EventArgs) Handles CBTf8.MouseLeave
        CBTf8.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf8_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf8.MouseDown
        CBTf8.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf9_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf9.MouseMove
        CBTf9.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf9_MouseLeave(sender As Object, e As EventArgs) Handles CBTf9.MouseLeave
        CBTf9.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf9_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf9.MouseDown
        CBTf9.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf1_Click(sender As Object, e As EventArgs) Handles CBTf1.Click

        ' In the TIP_CONS mode this button uploads the logo; in the other mode it copies table
        ' groups.
        If from_formulario = "TIP_CONS" Then
            save_logo_to_server()
        Else
            ' Group "3" always runs. When T_e is "03", group "1" runs afterwards as a second,
            ' separate envio_a_sinc call, which opens and closes its own connections and shows its
            ' own completion message.
            envio_a_sinc("3")
            If T_e = "03" Then
                envio_a_sinc("1")
            End If
        End If

    End Sub

    Private Sub CBTf2_Click(sender As Object, e As EventArgs) Handles CBTf2.Click
        If from_formulario = "TIP_CONS" Then
            Read_logo_from_server()
        Else
            envio_a_sinc("2")
        End If
    End Sub

    Private Sub CBTf3_Click(sender As Object, e As EventArgs) Handles CBTf3.Click
        If from_formulario = "TIP_CONS" Then
            leer_items_invoice()
        Else
            envio_a_sinc("4")
        End If
    End Sub

    Private Sub CBTf4_Click(sender As Object, e As EventArgs) Handles CBTf4.Click
        If from_formulario = "TIP_CONS" Then
            ' The certificate values are stored per company and series, so a series must be
            ' selected first.
            If tip_cons_sel <> "" Then
                read_and_write_certificate_data(tip_cons_sel)
            Else
                MessageBox.Show(av_352, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Else
            envio_a_sinc("6")
        End If
    End Sub

    Private Sub CBTf5_Click(sender As Object, e As EventArgs) Handles CBTf5.Click
        If from_formulario = "TIP_CONS" Then
            If tip_cons_sel <> "" Then
                create_prefix_ACR(tip_cons_sel)
            Else
                MessageBox.Show(av_352, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            envio_a_sinc("T")
        End If

    End Sub

    Private Sub CBTf7_Click(sender As Object, e As EventArgs) Handles CBTf7.Click
        If from_formulario = "TIP_CONS" Then
            If tip_cons_sel <> "" Then
                ' RESOL_FE receives its resolution type and series through public members before
                ' it is shown. Buttons 7, 8 and 9 differ only in the tipo_Res value they pass:
                ' "FAC", "DOC_SOP" or "NOMINA".
                RESOL_FE.tipo_Res = "FAC"
                RESOL_FE.tip_cons_sel = tip_cons_sel
                RESOL_FE.Show()
            Else
                MessageBox.Show(av_352, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Else
            Me.Close()
        End If
    End Sub
    Private Sub CBTf9_Click(sender As Object, e As EventArgs) Handles CBTf9.Click
        If from_formulario = "TIP_CONS" Then
            If tip_cons_sel <> "" Then
                RESOL_FE.tip_cons_sel = tip_cons_sel
                RESOL_FE.tipo_Res = "NOMINA"
                RESOL_FE.Show()
            Else
                MessageBox.Show(av_352, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Else
            Me.Close()
        End If
    End Sub
    Private Sub CBTf8_Click(sender As Object, e As EventArgs) Handles CBTf8.Click
        If from_formulario = "TIP_CONS" Then
            If tip_cons_sel <> "" Then
                RESOL_FE.tip_cons_sel = tip_cons_sel
                RESOL_FE.tipo_Res = "DOC_SOP"
                RESOL_FE.Show()
            Else
                MessageBox.Show(av_352, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub CBTf6_Click(sender As Object, e As EventArgs) Handles CBTf6.Click
        If from_formulario = "TIP_CONS" Then
            If tip_cons_sel <> "" Then
                ' Unlike buttons 7, 8 and 9, this branch shows RESOL_FE without setting tipo_Res
                ' or tip_cons_sel, so the form keeps whatever values it was last given.
                RESOL_FE.Show()
            Else
                MessageBox.Show(av_352, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Downloads the company logo from the web service as Base64 text and writes it to rutahelp
    ''' &amp; codempresa &amp; "\Logo.jpg".
    ''' </summary>
    Private Sub Read_logo_from_server()
        On Error GoTo ERR1
        titulo = Me.Text
        ' An existing local logo is never overwritten. The method stops before the caption is
        ' changed, so titulo does not need to be restored on this path.
        exists = IO.File.Exists(rutahelp & codempresa & "\Logo.jpg")
        If exists = True Then
            MessageBox.Show(av_319, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Me.Text = "POS Mobile reading logo from server..."
        Dim l_filename As String = rutahelp & codempresa & "\Logo.jpg"
        Dim path_to_save As String = rutahelp & codempresa & "\"
        ' The company folder is created only when it is missing, so the later Save has a place to
        ' write to.
        exists = IO.Directory.Exists(rutahelp & codempresa & "\")
        If exists = True Then
        Else
            My.Computer.FileSystem.CreateDirectory(path_to_save)
        End If
        Dim logo_txt As String
        Dim gen_factu As New GeneraXmlData
        Dim url_ser As String
        url_ser = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
        ' "Read_img" asks the service to return the stored image. The first argument carries no
        ' image data in this direction. The reply is either Base64 text or a message.
        logo_txt = gen_factu.Add_logo_to_server("cod64", codempresa, "SERVICE_KEY_PLACEHOLDER", "Read_img", url_ser, "http://203.0.113.10/webService_21/")
        ' Both "NO EXISTE EL LOGO" and an empty reply count as failures. In the empty case the
        ' error box shows no text.
        If logo_txt = "NO EXISTE EL LOGO" Then
            MessageBox.Show(logo_txt, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf logo_txt = "" Then
            MessageBox.Show(logo_txt, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' Image.FromStream needs its stream to stay open for as long as the image is used.
            ' Copying the image into a new Bitmap makes it independent of the stream, so image0
            ' can be disposed before the copy is saved.
            Dim image0 As Image = convertbytetoimage(logo_txt)
            Dim image1 As Bitmap = New Bitmap(image0)
            image0.Dispose()
            image1.Save(l_filename, Imaging.ImageFormat.Png)
            image1.Dispose()
            MessageBox.Show("the logo was successfuly saved", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Me.Text = titulo
        Exit Sub
ERR1:
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub
    Private Function convertbytetoimage(ByVal stringtoconvert As String) As Image
        Dim binaryimage() As Byte
        Dim ms As MemoryStream
        ' Text that is not valid Base64 raises a FormatException here. The error reaches the
        ' caller's On Error handler, because this function has none of its own.
        binaryimage = Convert.FromBase64String(stringtoconvert)
        ms = New MemoryStream(binaryimage, 0, binaryimage.Length)
        Return Drawing.Image.FromStream(ms)
    End Function
    ''' <summary>
    ''' Reads the whole file into memory and encodes it. Every 3 bytes become 4 characters, so a
    ''' 10-byte file becomes 16 characters, including padding.
    ''' </summary>
    Public Function ConvertFileToBase64(ByVal fileName As String) As String
        Return Convert.ToBase64String(IO.File.ReadAllBytes(fileName))
    End Function
    ''' <summary>
    ''' Shows the company's current COMENT value in an input box, and stores the reply when it is
    ''' numeric. Unless this machine is server "001", the same value is also written to that server.
    ''' </summary>
    Private Sub leer_items_invoice()
        On Error GoTo ERR1
        conexionppal()
        Dim invoice_notes As String
        Dim txt_end As String
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "Checking items..."
        ' Only the first row the reader returns is used, even if several rows match the company.
        Sql.CommandText = "select A1.COMENT from cr_table1 A1 Where A1.COMPANY = @company"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            recSet.Read()
            invoice_notes = recSet(0)
        Else
            invoice_notes = ""
        End If
        recSet.Close()
        ' The stored value is offered as the default answer. Pressing Cancel makes InputBox return
        ' "", which the next test treats as "nothing entered".
        txt_end = InputBox(av_330, "CysaRio", invoice_notes)
        If txt_end = "" Then
            MsgBox(av_331, MsgBoxStyle.Information, "CysaRio")
            Me.Text = titulo
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Under Option Compare Text this also matches "falso" in any letter case, so that reply is
        ' rejected as well.
        If txt_end = "Falso" Then
            MsgBox(av_331, MsgBoxStyle.Information, "CysaRio")
            Me.Text = titulo
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Only numeric text gets through. For example, "30" is saved, while "30 días" ends with
        ' the av_331 message and nothing is written.
        If Not IsNumeric(txt_end) Then
            MsgBox(av_331, MsgBoxStyle.Information, "CysaRio")
            Me.Text = titulo
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Sql.CommandText = "UPDATE cr_table1 SET [COMENT] = @coment WHERE COMPANY = @company"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@coment", txt_end)
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Connection = datConnection
        ' The UPDATE returns no rows. The reader is closed immediately afterwards so the shared
        ' connection can be closed.
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        recSet.Close()
        datConnection.Close()
        ' Runs after datConnection is closed. Sinc_server001 has no handler of its own, so a
        ' failure there jumps to ERR1 below, which is why that handler also closes datConnection3.
        If Swb <> "001" Then
            Sinc_server001(txt_end)
        End If
        MessageBox.Show(av_332, "CysaRio", MessageBoxButtons.OK)
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
ERR1:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs spProcedimiento203 for the given series and shows the first column of its first row.
    ''' When the procedure returns no rows, res_acr stays "" and an empty message box appears.
    ''' </summary>
    Private Sub create_prefix_ACR(tip_cccc As String)
        On Error GoTo ERR1
        conexionppal()
        Dim res_acr As String = ""
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "Checking Data..."

        Sql.CommandText = "Exec spProcedimiento203 @tip_cons, @company, @equipo, @usuario"
        Sql.Connection = datConnection
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@tip_cons", tip_cccc)
        Sql.Parameters.AddWithValue("@company", codempresa)
        ' Builds the machine tag from the last eight characters of av_40. For example, a
        ' 12-character av_40 gives Mid(av_40, 5, 8), which is characters 5 to 12. With fewer than
        ' eight characters the start falls below 1, Mid raises an error, and ERR1 handles it.
        Sql.Parameters.AddWithValue("@equipo", "W_" & Mid(av_40, Len(av_40) - 7, 8))
        Sql.Parameters.AddWithValue("@usuario", usuario)
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            recSet.Read()
            res_acr = recSet(0)
        End If
        recSet.Close()
        datConnection.Close()

        MessageBox.Show(res_acr, "CysaRio", MessageBoxButtons.OK)

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
ERR1:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Edits four certificate fields of one company and series, one InputBox at a time in a fixed
    ''' order. Cancelling any prompt ends the method before the UPDATE, so the row is written either
    ''' with all four new values or not at all.
    ''' </summary>
    Private Sub read_and_write_certificate_data(tip_cccc As String)
        On Error GoTo ERR1
        conexionppal()
        Dim cert_pass As String
        Dim txt_end As String
        Dim cert_str1 As String
        Dim fecha_cad As Date
        Dim cert_amb As String
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "Checking Data..."
        ' Selects the row by both COMPANY and TIP_CONS, and reads only the first match.
        Sql.CommandText = "Select CERTIFICADO_FIRMA, STRING1, FECHA_CAD_CERTIFI, T_AMB from cr_table30 Where COMPANY = @company AND TIP_CONS = @tip_cons"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Parameters.AddWithValue("@tip_cons", tip_cccc)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            recSet.Read()
            ' A series saved by CLIENTE has none of these yet (NULL).
            cert_pass = recSet(0) & ""
            cert_str1 = recSet(1) & ""
            ' A NULL date, or a missing row below, is replaced by a fixed default so that the date
            ' prompt always has a default to show.
            fecha_cad = If(IsDBNull(recSet(2)), "2020-01-01", recSet(2))
            cert_amb = recSet(3) & ""
        Else
            cert_pass = ""
            cert_str1 = ""
            fecha_cad = "2020-01-01"
            cert_amb = ""
        End If
        recSet.Close()
        ' Each prompt shows the stored value as its default, so pressing OK without typing keeps
        ' the current value.
        txt_end = InputBox(av_342, "CysaRio", cert_pass)
        If txt_end = "" Then
            MsgBox(av_346, MsgBoxStyle.Information, "CysaRio")
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If txt_end = "Falso" Then
            MsgBox(av_346, MsgBoxStyle.Information, "CysaRio")
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' cert_str1 is overwritten with the reply, so from this point on it holds the new value
        ' rather than the stored one.
        cert_str1 = InputBox(av_343, "CysaRio", cert_str1)
        If cert_str1 = "" Then
            MsgBox(av_347, MsgBoxStyle.Information, "CysaRio")
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If cert_str1 = "Falso" Then
            MsgBox(av_347, MsgBoxStyle.Information, "CysaRio")
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim fech_env As Date
        ' The reply is converted to Date when it is assigned, so text that is not a date,
        ' including "" from Cancel, raises an error that ERR1 handles.
        fech_env = InputBox(av_344, "CysaRio", fecha_cad)
        If IsDate(fech_env) = False Then
            MsgBox(av_348, MsgBoxStyle.Information, "CysaRio")
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim cert_amb1 As String
        cert_amb1 = InputBox(av_345, "CysaRio", cert_amb)
        If cert_amb1 = "" Then
            MsgBox(av_349, MsgBoxStyle.Information, "CysaRio")
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If cert_amb1 = "Falso" Then
            MsgBox(av_349, MsgBoxStyle.Information, "CysaRio")
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' T_AMB is replaced only while its stored value is '1'. For example, with T_AMB '1' and
        ' the reply '2' the row gets '2', but with T_AMB '2' the reply is ignored and '2' stays.
        Sql.CommandText = "UPDATE cr_table30 SET [CERTIFICADO_FIRMA] = @cert_pass, STRING1 = @cert_str1, FECHA_CAD_CERTIFI = @fecha_cad, T_AMB = CASE WHEN T_AMB = '1' THEN  @cert_amb ELSE T_AMB END WHERE COMPANY = @company AND TIP_CONS = @tip_cons"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@cert_pass", txt_end)
        Sql.Parameters.AddWithValue("@cert_str1", cert_str1)
        ' The date is sent as text in year/month/day order rather than as a Date parameter.
        Sql.Parameters.AddWithValue("@fecha_cad", Format(fech_env, "yyyy/MM/dd"))
        Sql.Parameters.AddWithValue("@cert_amb", cert_amb1)
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Parameters.AddWithValue("@tip_cons", tip_cccc)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        recSet.Close()
        datConnection.Close()

        MessageBox.Show(av_350, "CysaRio", MessageBoxButtons.OK)

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
ERR1:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If
        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the invoice notes value into cr_table1 on the server named by
    ''' My.Settings.Servidor001, using datConnection3, which is opened here and closed again.
    ''' </summary>
    Private Sub Sinc_server001(f_1 As String)
        datConnection3.ConnectionString = "data source = " & My.Settings.Servidor001 & "; initial catalog =12CON34RES2018; user id = <USUARIO_BD>; password = <CLAVE_BD>"
        datConnection3.Open()
        Sql3.CommandText = "UPDATE cr_table1 SET [COMENT] = @coment WHERE COMPANY = @company"
        Sql3.Parameters.Clear()
        Sql3.Parameters.AddWithValue("@coment", f_1)
        Sql3.Parameters.AddWithValue("@company", codempresa)
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
    End Sub

    ''' <summary>
    ''' Copies one group of tables from the main server to the local server, as inicio's
    ''' sincronizar does at the start: "1" bar codes, "2" customers, "3" products, "4" banks,
    ''' "6" numbering series, "T" all seven groups.
    ''' </summary>
    Public Sub envio_a_sinc(grupo As String)
        ' Every group code is handed to inicio.sincronizar. The code "T" runs all seven groups in
        ' order, and one completion message is shown at the end.
        On Error GoTo errores
        conexionppal()
        ' The local connection points at the master catalog, and it stays open across every
        ' sincronizar call, including all seven passes of "T".
        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection3.Open()
        If grupo = "T" Then
            ' Groups run one after another. If one group fails, the loop stops and the handler
            ' closes both connections, so groups already copied stay copied and the later groups
            ' do not run.
            For Each g As String In {"1", "2", "3", "4", "5", "6", "7"}
                inicio.sincronizar(g)
            Next
        Else
            inicio.sincronizar(grupo)
        End If
        datConnection3.Close()
        datConnection.Close()
        MessageBox.Show(av_264, "CysaRio")
        Exit Sub
errores:
        Me.Cursor = Cursors.Default
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Uploads rutahelp\codempresa\Logo.jpg in Base64, the inverse of Read_logo_from_server, and
    ''' shows the server's reply.
    ''' </summary>
    Public Sub save_logo_to_server()
        ' Reverses Read_logo_from_server: it sends the local logo file as Base64 with the
        ' "Save_img" operation.
        On Error GoTo ERR1
        titulo = Me.Text
        Dim l_filename As String = rutahelp & codempresa & "\Logo.jpg"
        ' Nothing is sent when the company folder has no Logo.jpg. The method leaves before the
        ' caption changes.
        If IO.File.Exists(l_filename) = False Then
            MessageBox.Show("No hay un logo en este equipo para subir.", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Me.Text = "POS Mobile saving logo to server..."
        Dim gen_factu As New GeneraXmlData
        Dim url_ser As String
        url_ser = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
        ' The service's reply text is shown as information whatever it says, so a failure message
        ' from the server also appears with the information icon.
        MessageBox.Show(gen_factu.Add_logo_to_server(ConvertFileToBase64(l_filename), codempresa, "SERVICE_KEY_PLACEHOLDER", "Save_img", url_ser, "http://203.0.113.10/webService_21/"), "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Text = titulo
        Exit Sub
ERR1:
        ' Puts the saved caption back before the error text is shown, so the window does not keep
        ' the progress caption.
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

End Class
