Option Compare Text

Imports ClosedXML.Excel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Printing
Imports System.ComponentModel

Partial Public Class CLIENTE
    Inherits Form

    ''' <summary>
    ''' Collects the outgoing mail settings for the company through five prompts and stores them in
    ''' cr_table1. The SELECT turns each NULL column into "N", which the code treats as no saved
    ''' settings. The second and third answers must match before anything is written, so the third
    ''' prompt acts as a confirmation of the second. The address and the second answer are
    ''' encrypted, while the SSL and port answers are saved as typed.
    ''' </summary>
    Private Sub agregar_mail_FE()
        ' Every exit path below closes datConnection, so conexionppal has to leave it open before
        ' the query runs.
        conexionppal()

        Sql.CommandText = "SELECT IsNull(A.[EMAIL_S], 'N'),  IsNull(A.[PASSWORD_S], 'N'), IsNull(COMENT2, 'N'), IsNull(PUERTO_MAIL, 'N') from cr_table1 A WHERE A.COMPANY = @company"
        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared as soon as the reader is open, so the shared Sql command starts
        ' empty when the UPDATE further down adds its own.
        Sql.Parameters.Clear()

        Dim mail_access As String = ""
        Dim password_mail As String = ""
        Dim server_mail As String = ""
        Dim port_mail As String = ""
        Dim ssl_mail As String = ""

        ' With no row for the company every value stays empty. Neither branch of the final check
        ' then matches, nothing is written, and the closing av_300 message still appears.
        If recSet.HasRows = True Then
            recSet.Read()

            ' An "N" from IsNull or an empty address means nothing is stored, so all five prompts
            ' start blank. Any prompt cancels the whole routine on an empty reply, which InputBox
            ' also returns on Cancel, or on "Falso", matched case-insensitively under Option
            ' Compare Text. The cancel path shows av_257 and closes the reader and connection
            ' before leaving.
            If recSet(0) = "N" Or recSet(0) = "" Then
                mail_access = InputBox(av_258, "CysaRio", "")
                If mail_access = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf mail_access = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                password_mail = InputBox(av_259, "CysaRio", "")
                If password_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf password_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                server_mail = InputBox(av_260, "CysaRio", "")
                If server_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf server_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                ssl_mail = InputBox(av_297, "CysaRio", "")
                If ssl_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf ssl_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                port_mail = InputBox(av_298, "CysaRio", "")
                If port_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf port_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

            Else
                'DESENCRIPTAR
                Dim passphrase As String = "<PASSPHRASE>"
                ' Settings already exist. The stored address is decrypted and offered as the first
                ' prompt's default, and the stored SSL and port values seed the fourth and fifth
                ' prompts. Both password prompts start blank in either branch, so the user retypes
                ' them on every change.
                Dim _3DES As New Simple3Des(passphrase)

                Dim idic_bc As String = _3DES.DecryptData(recSet(0))

                mail_access = InputBox(av_258, "CysaRio", idic_bc)
                ' Columns 2 and 3 are taken now, while the reader is still open, so they can serve
                ' as prompt defaults later.
                ssl_mail = recSet(2)
                port_mail = recSet(3)

                If mail_access = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf mail_access = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                ' The same cancel rules as in the first branch apply to each remaining prompt.
                password_mail = InputBox(av_259, "CysaRio", "")
                If password_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf password_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                server_mail = InputBox(av_260, "CysaRio", "")
                If server_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf server_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                ssl_mail = InputBox(av_297, "CysaRio", ssl_mail)
                If ssl_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf ssl_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

                port_mail = InputBox(av_298, "CysaRio", port_mail)
                If port_mail = "" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf port_mail = "Falso" Then
                    MsgBox(av_257, vbInformation, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If

            End If
        End If
        ' The reader is closed before the UPDATE reuses the same connection, because a
        ' SqlConnection allows one open reader at a time unless MARS is enabled.
        recSet.Close()

        ' If the second and third answers differ, av_299 is shown and the table is left unchanged.
        ' For example, "abc" and "abd" stop here, while "abc" twice goes on to save.
        If (mail_access <> "") And (password_mail <> "") And (password_mail <> server_mail) Then
            MsgBox(av_299, vbInformation, "CysaRio")
            datConnection.Close()
            Exit Sub
        ElseIf (mail_access <> "") And (password_mail <> "") And (password_mail = server_mail) Then

            ' The write uses the same Simple3Des setup as the read branch above, so the stored
            ' address can be decrypted again on the next run.
            Dim passphrase As String = "<PASSPHRASE>"
            Dim _3DES As New Simple3Des(passphrase)

            Dim mail_access_ As String = _3DES.EncryptData(mail_access)
            Dim password_mail_ As String = _3DES.EncryptData(password_mail)

            Sql.CommandText = "UPDATE cr_table1 SET [EMAIL_S] = @mail, [PASSWORD_S] = @pass, COMENT2 = @ssl, PUERTO_MAIL = @port WHERE COMPANY = @company"
            Sql.Parameters.Add("@mail", SqlDbType.VarChar).Value = mail_access_
            Sql.Parameters.Add("@pass", SqlDbType.VarChar).Value = password_mail_
            Sql.Parameters.Add("@ssl", SqlDbType.VarChar).Value = ssl_mail
            Sql.Parameters.Add("@port", SqlDbType.VarChar).Value = port_mail
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            ' The UPDATE runs through ExecuteReader, and the reader is closed right away so the
            ' connection can be closed. If no row has this COMPANY, nothing is updated and no
            ' error is raised.
            recSet = Sql.ExecuteReader

            Sql.Parameters.Clear()
            recSet.Close()

        End If

        datConnection.Close()

        ' The confirmation appears after a save and also when the company had no row, since that
        ' path reaches here without prompting.
        MessageBox.Show(av_300, "CysaRio", MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' Sets up the USUARIOS form after the file-driven layout in Load. Buttons follow permission
    ''' codes found anywhere in permisos, case-insensitively. "01S" shows Button4, which also gates
    ''' Alt+A in the key handler. "03S" shows Button3. "28S" shows Button6, but only on USUARIOS.
    ''' </summary>
    Private Sub combcliente()

        If InStr(1, permisos, "01S", CompareMethod.Text) > 0 Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
        If InStr(1, permisos, "03S", CompareMethod.Text) > 0 Then
            Button3.Visible = True
        Else
            Button3.Visible = False
        End If
        If InStr(1, permisos, "28S", CompareMethod.Text) > 0 And nameform = "USUARIOS" Then
            Button6.Text = av_114
            Button6.Visible = True
        Else
            Button6.Visible = False
        End If


        If nameform = "USUARIOS" Then
            Button7.Visible = True
            Button8.Visible = True

            Button7.Text = av_126
            Button8.Text = av_127

            ' The right-hand column is laid out only when CB_42 was made visible, by the designer
            ' or by a matching line in the parameter file. Each label is 19 high and its field
            ' starts 19 below it, for example rLb_43 at Top 60 and TB_43 at 79.
            If CB_42.Visible = True Then
                rLb_43.Left = 700
                rLb_43.Height = 19
                rLb_43.Width = 150
                rLb_43.Top = 60
                rLb_43.Visible = True

                TB_43.Left = 700
                TB_43.Height = 26
                TB_43.Width = 150
                TB_43.Top = 79
                TB_43.Visible = True

                rLb_44.Left = 700
                rLb_44.Height = 19
                rLb_44.Width = 150
                rLb_44.Top = 105
                rLb_44.Visible = True

                TB_44.Left = 700
                TB_44.Height = 26
                TB_44.Width = 150
                TB_44.Top = 124
                TB_44.Visible = True

                rLb_45.Left = 700
                rLb_45.Height = 19
                rLb_45.Width = 150
                rLb_45.Top = 150
                rLb_45.Visible = True

                TB_45.Left = 700
                TB_45.Height = 26
                TB_45.Width = 150
                TB_45.Top = 169
                TB_45.Visible = True

                rLb_47.Left = 700
                rLb_47.Height = 19
                rLb_47.Width = 150
                rLb_47.Top = 285
                rLb_47.Visible = True

                CB_47.Left = 700
                CB_47.Height = 26
                CB_47.Width = 150
                CB_47.Top = 304
                CB_47.Visible = True

                ' CB_30 is refilled with fixed fiscal responsibility entries. The empty first item
                ' lets the user pick none, and DropDownList stops free text. Clearing first avoids
                ' duplicates on a repeated load.
                CB_30.DropDownStyle = ComboBoxStyle.DropDownList
                CB_30.Items.Clear()
                CB_30.Items.Add("")
                CB_30.Items.Add("Gran contribuyente")
                CB_30.Items.Add("Autorretenedor")
                CB_30.Items.Add("Agente de retención IVA")
                CB_30.Items.Add("Régimen simple de tributación")
                CB_30.Items.Add("No responsable")
                rLb_30.Text = "RESP. FISCAL"

                ToolTip1.SetToolTip(rLb_30, "Responsabilidad Fiscal para Facturación Electrónica")

            End If

        End If

        CB_31.Items.Clear()
        CB_32.Items.Clear()
        ' The file is read in the same way as in Load, so its first line never adds anything.
        ' Lines whose key starts with company, form name and "DLCB_32_" or "DLCB_33_" add their
        ' field 2 to CB_32 or CB_33. Each match also sets Text, so the last entry in file order is
        ' the one shown.
        exists = File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
        If exists = True Then
            Using objReader As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                LineaLeida = objReader.ReadLine
                Do While Not LineaLeida Is Nothing
                    LineaLeida = objReader.ReadLine

                    miArray = Split(LineaLeida, ",")
                    letras_text = Len(codempresa & nameform)

                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_32_" Then
                        etiqueta = miArray(2)
                        CB_32.Items.Add(etiqueta)
                        CB_32.Text = etiqueta
                    End If

                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_33_" Then
                        etiqueta = miArray(2)
                        CB_33.Items.Add(etiqueta)
                        CB_33.Text = etiqueta
                    End If

                Loop
                objReader.Close()
            End Using
        End If

        ' A non-empty newClient prefills TB_14. Focus ends on TB_14 in every case because that
        ' call comes last.
        If newClient <> "" Then
            TB_14.Text = newClient
            TB_2.Focus()
        End If

        TB_14.Focus()

    End Sub

    ''' <summary>
    ''' Fills the PARAMETRO form. Lines keyed with company, form name and "DLCB_30_" add the same
    ''' entry to both CB_30 and CB_31. Then the path, user and password stored for the current user
    ''' are read from cr_table2, from the same row that savParam writes.
    ''' </summary>
    Private Sub combParametro()

        exists = File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")

        If exists = True Then
            Using objReader As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                LineaLeida = objReader.ReadLine
                Do While Not LineaLeida Is Nothing
                    LineaLeida = objReader.ReadLine

                    miArray = Split(LineaLeida, ",")
                    letras_text = Len(codempresa & nameform)

                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_30_" Then
                        etiqueta = miArray(2)
                        CB_30.Items.Add(etiqueta)
                        CB_31.Items.Add(etiqueta)
                    End If


                Loop
                objReader.Close()
            End Using
        End If

        conexionppal()

        Sql.CommandText = "Select IsNull(RUTA,'N'), IsNull(MAT_MERCANT,'N'), IsNull(ADRESS2,'N') from cr_table2 WHERE COMPANY = @company AND (TIPO = 'A' OR TIPO = 'V') AND MAIL = @user"
        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@user", SqlDbType.VarChar).Value = usuario
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        ' Only the first matching row is read. The fields are filled only when all three columns
        ' hold something other than "N". If any of them is NULL, all three text boxes keep what
        ' Load gave them.
        If recSet.HasRows = True Then
            recSet.Read()

            'DESENCRIPTAR
            Dim passphrase As String = "<PASSPHRASE>"
            Dim _3DES As New Simple3Des(passphrase)
            ' Columns 0, 1 and 2 decrypt into TB_1, TB_5 and TB_6, the three side-by-side fields
            ' that Load places for PARAMETRO.
            If recSet(0) <> "N" And recSet(1) <> "N" And recSet(2) <> "N" Then
                Dim ruta_ As String = _3DES.DecryptData(recSet(0))
                Dim user_ As String = _3DES.DecryptData(recSet(1))
                Dim passw_ser_ As String = _3DES.DecryptData(recSet(2))
                TB_1.Text = ruta_
                TB_5.Text = user_
                TB_6.Text = passw_ser_
            End If

        End If
        recSet.Close()
        datConnection.Close()

    End Sub

    ''' <summary>
    ''' Keyboard shortcuts, checked in order, where the first match wins. Alt+A saves through the
    ''' routine picked by nameform, and only while Button4 is shown; a form name not listed does
    ''' nothing. SuppressKeyPress is set only for a matched save and for Alt+L, so the other
    ''' shortcuts still pass the key on to the focused control.
    ''' </summary>
    Private Sub CLIENTE_KeyDown(sender As Object, e As KeyEventArgs)

        If e.KeyData = (Keys.Alt + Keys.A) And Button4.Visible = True Then
            If nameform = "USUARIOS" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savClient()
            ElseIf nameform = "PARAMETRO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savParam()
            ElseIf nameform = "NOVEDAD" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savNoved()
            ElseIf nameform = "PRESUP" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savPresup()
            ElseIf nameform = "CUENTA" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savCuenta()
            ElseIf nameform = "BANCO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savBanco()
            ElseIf nameform = "PROVEEDOR" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savProveed()
            ElseIf nameform = "CONSECUTIVO" And Button4.Visible = True Then
                e.SuppressKeyPress = True
                savConsecutivo()
            End If

        ElseIf e.KeyData = (Keys.Alt + Keys.X) And Button3.Visible = True Then
            ' Alt+X needs Button3 visible, the same gate that combcliente ties to the "03S"
            ' permission.
            anular()
        ElseIf e.KeyData = Keys.F1 Then
            ayuda()
        ElseIf e.KeyData = (Keys.Alt + Keys.B) And nameform = "PARAMETRO" Then
            ' Alt+B works only on PARAMETRO and runs the same step that savParam runs after a
            ' confirmed save.
            actualizaciones_bases_de_datos()
        ElseIf e.KeyData = (Keys.Alt + Keys.P) And Button6.Visible = True Then
            ' Alt+P passes the client code in TB_1 to PRICES_CLIENT and titles it with Button6's
            ' text and the company name. An empty TB_1 shows av_115 instead.
            If TB_1.Text <> "" Then
                PRICES_CLIENT.code_client = TB_1.Text
                PRICES_CLIENT.Text = Button6.Text & "  " & empresa
                PRICES_CLIENT.Show()
            Else
                MsgBox(av_115)
            End If
        ElseIf e.KeyData = (Keys.Alt + Keys.L) Then
            e.SuppressKeyPress = True
            limpiar()
        ElseIf e.KeyData = (Keys.Alt + Keys.Q) Then
            Close()
        End If

    End Sub

    ''' <summary>
    ''' Validates, confirms and stores the PARAMETRO path, user and password in cr_table2. TB_1 is
    ''' always required, while TB_5 and TB_6 are required only when shown. Values are encrypted
    ''' before the UPDATE. After a save, the plain values are kept in ruta_local, user_local and
    ''' passw_ser_local before actualizaciones_bases_de_datos runs.
    ''' </summary>
    Private Sub savParam()

        ' Any runtime error jumps to error_handler, which clears the parameters and closes an open
        ' reader and connection so the shared objects can be used again.
        On Error GoTo error_handler

        If TB_1.Text = "" Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If
        If TB_5.Text = "" And TB_5.Visible = True Then
            MsgBox(aviso9 & " " & rLb_5.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_5.Focus()
            Exit Sub
        End If
        If TB_6.Text = "" And TB_6.Visible = True Then
            MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_6.Focus()
            Exit Sub
        End If

        ' The connection is opened before the Yes/No question, so a No answer still reaches the
        ' close below.
        Call conexionppal()

        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        Dim ruta_ As String = TB_1.Text
        Dim user_ As String = TB_5.Text
        Dim passw_ser_ As String = TB_6.Text
        ' mensajefin stays empty unless the Yes branch completes. A No answer therefore stops
        ' right after the connection is closed.
        mensajefin = ""

        If Respuesta = MsgBoxResult.Yes Then

            'ENCRIPTAR
            Dim passphrase As String = "<PASSPHRASE>"
            Dim _3DES As New Simple3Des(passphrase)

            Dim ruta_en As String = _3DES.EncryptData(ruta_)
            Dim user_en As String = _3DES.EncryptData(user_)
            Dim passw_ser_en As String = _3DES.EncryptData(passw_ser_)

            Sql.CommandText = "Update cr_table2 Set RUTA = @camp1, MAT_MERCANT = @camp2, ADRESS2 = @camp3 WHERE COMPANY = @company AND (TIPO = 'A' OR TIPO = 'V') AND MAIL = @user"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = ruta_en
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = user_en
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = passw_ser_en
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@user", SqlDbType.VarChar).Value = usuario
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            Sql.Parameters.Clear()
            recSet.Close()

            ' When Swb is anything but "001", the same encrypted values are also written to a
            ' second server. Errors there are handled inside savParam_server001, so this routine
            ' still reports success.
            If Swb <> "001" Then
                savParam_server001(ruta_en, user_en, passw_ser_en)
            End If

            mensajefin = "succesful"
            MsgBox(mensajefin, MsgBoxStyle.Information, "CysaRio")

        End If

        datConnection.Close()
        If mensajefin <> "succesful" Then Exit Sub

        ' The plain text that was typed, not the encrypted form, goes into the local variables.
        ruta_local = ruta_
        user_local = user_
        passw_ser_local = passw_ser_

        actualizaciones_bases_de_datos()
        ' This exit keeps normal flow from falling into the handler.
        Exit Sub

error_handler:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " + Err.Description)

    End Sub

    ''' <summary>
    ''' Repeats the cr_table2 UPDATE on a second database, using its own connection, command and
    ''' reader. datConnection, Sql and recSet, still open in savParam, are therefore left alone. The
    ''' values arrive already encrypted.
    ''' </summary>
    Private Sub savParam_server001(camp1 As String, camp2 As String, camp3 As String)

        On Error GoTo error_handler

        datConnection3.ConnectionString = "data source = 203.0.113.10, 1975; initial catalog =12CON34RES2018; user id = <DB_USER>; password = <DB_PASSWORD>"
        datConnection3.Open()

        Sql3.CommandText = "Update cr_table2 Set RUTA = @camp1, MAT_MERCANT = @camp2, ADRESS2 = @camp3 WHERE COMPANY = @company AND (TIPO = 'A' OR TIPO = 'V') AND MAIL = @user"

        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = camp1
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = camp2
        Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = camp3
        Sql3.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
        Sql3.Parameters.Add("@user", SqlDbType.VarChar).Value = usuario
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader

        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
        Exit Sub

' The handler shows the error and returns normally, so the caller carries on as if this second
' write had succeeded.
error_handler:
        Sql3.Parameters.Clear()
        If recSet3.IsClosed = False Then recSet3.Close()
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        MsgBox("error " + Err.Description)

    End Sub

End Class
