Option Compare Text
Imports ClosedXML
Imports ClosedXML.Excel
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects outgoing mail settings for the company through five prompts (address, password,
    ''' password confirmation, the value stored in COMENT2 and the port) and stores them encrypted
    ''' in cr_table1. Any prompt left empty, cancelled or answered "Falso" (in any case, because of
    ''' Option Compare Text) shows av_257 and ends the method before anything is saved.
    ''' </summary>
    Private Sub agregar_mail_FE()
        conexionppal()
        Dim correo As String = ""
        Dim passw As String = ""
        Dim correo2 As String = ""
        Dim passw2 As String = ""
        Dim com1 As String = ""
        Dim puert As String = ""
        ' Each null column comes back as the letter N, so the code below can use "N" to mean not
        ' yet configured without checking for DBNull.
        Sql.CommandText = "SELECT IsNull(A.[EMAIL_S], 'N'),  IsNull(A.[PASSWORD_S], 'N'), IsNull(COMENT2, 'N'), IsNull(PUERTO_MAIL, 'N') from cr_table1 A WHERE A.COMPANY = @company"
        ' The shared Sql command keeps its parameters between calls, so they are cleared right
        ' after execution; otherwise the UPDATE further down would find @company already defined.
        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa & ""
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' When the company has no row, correo and passw stay empty, neither branch at the end
        ' runs, and the user still sees the av_300 message although nothing was written.
        If recSet.HasRows Then
            recSet.Read()
            ' A missing stored address means there is nothing to prefill, so every prompt in this
            ' branch starts blank.
            If recSet(0) = "N" Or recSet(0) = "" Then
                correo = InputBox(av_258, "CysaRio", "")
                If correo = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf correo = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                passw = InputBox(av_259, "CysaRio", "")
                If passw = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf passw = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                correo2 = InputBox(av_260, "CysaRio", "")
                If correo2 = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf correo2 = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                com1 = InputBox(av_297, "CysaRio", "")
                If com1 = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf com1 = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                puert = InputBox(av_298, "CysaRio", "")
                If puert = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf puert = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
            Else
                ' The stored address is decrypted with the same key that the UPDATE below encrypts
                ' with, so it can be offered as the prompt's default; the password is never
                ' prefilled and must always be typed again.
                Dim pass4 = "<ENCRYPTION_KEY>"
                Dim simple4 As New Simple3Des(pass4)
                Dim plainText2 As String = simple4.DecryptData(recSet(0))
                correo = InputBox(av_258, "CysaRio", plainText2)
                ' Read before the prompts so they serve as defaults at the COMENT2 and port
                ' prompts; a null column arrives as "N" and is offered as that letter.
                com1 = recSet(2)
                puert = recSet(3)
                If correo = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf correo = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                passw = InputBox(av_259, "CysaRio", "")
                If passw = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf passw = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                correo2 = InputBox(av_260, "CysaRio", "")
                If correo2 = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf correo2 = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                com1 = InputBox(av_297, "CysaRio", com1)
                If com1 = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf com1 = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
                puert = InputBox(av_298, "CysaRio", puert)
                If puert = "" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                ElseIf puert = "Falso" Then
                    MsgBox(av_257, MsgBoxStyle.Information, "CysaRio")
                    recSet.Close()
                    datConnection.Close()
                    Exit Sub
                End If
            End If
        End If
        ' The reader must be closed before the same connection can run the UPDATE.
        recSet.Close()
        ' The third prompt is a confirmation: when it differs from the password, av_299 is shown
        ' and nothing is saved. Because of Option Compare Text the comparison ignores case, so
        ' "Abc1" and "abc1" count as a match.
        If correo <> "" And passw <> "" And passw <> correo2 Then
            MsgBox(av_299, MsgBoxStyle.Information, "CysaRio")
            datConnection.Close()
            Exit Sub
        ElseIf correo <> "" And passw <> "" And passw = correo2 Then
            Dim pass2 = "<ENCRYPTION_KEY>"
            Dim simple2 As New Simple3Des(pass2)
            ' Only the address and the password are encrypted; COMENT2 and the port are stored
            ' exactly as typed.
            Dim cryptText2 As String = simple2.EncryptData(correo)
            Dim cryptText3 As String = simple2.EncryptData(passw)
            Sql.CommandText = "UPDATE cr_table1 SET [EMAIL_S] = @email, [PASSWORD_S] = @passw, COMENT2 = @coment2, PUERTO_MAIL = @puerto WHERE COMPANY = @company"
            Sql.Parameters.Add("@email", SqlDbType.VarChar).Value = cryptText2 & ""
            Sql.Parameters.Add("@passw", SqlDbType.VarChar).Value = cryptText3 & ""
            Sql.Parameters.Add("@coment2", SqlDbType.VarChar).Value = com1 & ""
            Sql.Parameters.Add("@puerto", SqlDbType.VarChar).Value = puert & ""
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa & ""
            Sql.Connection = datConnection
            ' The UPDATE is run through ExecuteReader, and the reader is closed at once so the
            ' connection can be reused.
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Close()
        End If
        datConnection.Close()
        MessageBox.Show(av_300, "CysaRio", System.Windows.Forms.MessageBoxButtons.OK)
    End Sub
    ''' <summary>
    ''' Shows or hides the form's buttons from the permission string and, for the USUARIOS form,
    ''' arranges extra fields and fills the combo boxes from the company's parameter file. Button4
    ''' and Button3 set here also decide whether the Alt+A and Alt+X shortcuts in CLIENTE_KeyDown do
    ''' anything.
    ''' </summary>
    Private Sub combcliente()
        ' Permissions are codes inside one string: "01S" enables saving (Button4), "03S" enables
        ' cancelling (Button3), and "28S" together with the USUARIOS form enables the prices
        ' button (Button6).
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
            ' The extra fields are placed only when CB_42 is already visible; their positions are
            ' fixed pixel values in a column at Left 700.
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
                ' DropDownList limits CB_30 to the fixed fiscal-responsibility list that replaces
                ' any earlier items.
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

        ' This clears any CB_31 entries, including those combParametro adds from the parameter
        ' file.
        Me.CB_31.Items.Clear()

        CB_32.Items.Clear()
        exists = File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
        If exists Then
            Using sr As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                ' The first line is read here and then replaced by the loop's own ReadLine before
                ' it is examined, so it is never matched. After the last line LineaLeida is
                ' Nothing; Split then returns a single empty field that matches no prefix, and the
                ' loop ends.
                LineaLeida = sr.ReadLine()
                Do While Not LineaLeida Is Nothing
                    LineaLeida = sr.ReadLine()
                    miArray = Split(LineaLeida, ",")
                    letras_text = Len(codempresa & nameform)
                    ' A line matches when its first field starts with company code, form name and
                    ' the 8-character tag. For example, codempresa "01" and nameform "USUARIOS"
                    ' give letras_text 10, so the first 18 characters must equal
                    ' "01USUARIOSDLCB_32_", compared without regard to case. A matching line needs
                    ' at least three comma-separated fields, because the third is the label.
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_32_" Then
                        etiqueta = miArray(2)
                        CB_32.Items.Add(etiqueta)
                        ' Each match overwrites the selected text, so the last matching line in
                        ' the file ends up selected.
                        CB_32.Text = etiqueta
                    End If
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_33_" Then
                        etiqueta = miArray(2)
                        Me.CB_33.Items.Add(etiqueta)
                        CB_33.Text = etiqueta
                    End If
                Loop
                sr.Close()
            End Using
        End If
        ' When a new client code was passed in, it is prefilled and focus moves on to the next
        ' field; otherwise the user starts at the code field.
        If newClient <> "" Then
            TB_14.Text = newClient
            TB_2.Focus()
        Else
            TB_14.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Loads the DLCB_30_ labels from the parameter file into CB_30 and CB_31, then fills TB_1,
    ''' TB_5 and TB_6 with the current user's three encrypted settings from cr_table2. These are the
    ''' same three values that savParam writes back.
    ''' </summary>
    Private Sub combParametro()
        exists = File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
        If exists Then
            Using sr As StreamReader = File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                LineaLeida = sr.ReadLine()
                Do While Not LineaLeida Is Nothing
                    LineaLeida = sr.ReadLine()
                    miArray = Split(LineaLeida, ",")
                    letras_text = Len(codempresa & nameform)
                    ' Items are appended without clearing first, so each call adds the file's
                    ' entries again.
                    If Mid(miArray(0), 1, letras_text + 8) = codempresa & nameform & "DLCB_30_" Then
                        etiqueta = miArray(2)
                        CB_30.Items.Add(etiqueta)
                        CB_31.Items.Add(etiqueta)
                    End If
                Loop
                sr.Close()
            End Using
        End If
        conexionppal()
        ' Only rows of type A or V for the logged-in user's mail are considered, and only the
        ' first returned row is read.
        Sql.CommandText = "Select IsNull(RUTA,'N'), IsNull(MAT_MERCANT,'N'), IsNull(ADRESS2,'N') from cr_table2 WHERE COMPANY = @company AND (TIPO = 'A' OR TIPO = 'V') AND MAIL = @mail"
        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa & ""
        Sql.Parameters.Add("@mail", SqlDbType.VarChar).Value = usuario & ""
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows() Then
            recSet.Read()
            Dim pass1 = "<ENCRYPTION_KEY>"
            Dim simple3 As New Simple3Des(pass1)
            ' The fields are filled only when all three columns hold a value; if any is null, all
            ' three boxes keep their previous text.
            If recSet(0) <> "N" And recSet(1) <> "N" And recSet(2) <> "N" Then
                Dim plainText1 As String = simple3.DecryptData(recSet(0))
                Dim plainText2 As String = simple3.DecryptData(recSet(1))
                Dim plainText3 As String = simple3.DecryptData(recSet(2))
                TB_1.Text = plainText1
                TB_5.Text = plainText2
                TB_6.Text = plainText3
            End If
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    ''' <summary>
    ''' Dispatches Alt shortcuts, keeping the same permission gates that apply to the buttons set up
    ''' in combcliente.
    ''' </summary>
    Private Sub CLIENTE_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Alt+A calls the save routine for whichever form this instance is showing, selected by
        ' nameform, and only when Button4 is visible (permission "01S"). SuppressKeyPress stops
        ' the key from also reaching the focused control.
        If e.KeyData = (Keys.A Or Keys.Alt) And Button4.Visible Then
            If nameform = "USUARIOS" And Button4.Visible Then
                e.SuppressKeyPress = True
                savClient()
            ElseIf nameform = "PARAMETRO" And Button4.Visible Then
                e.SuppressKeyPress = True
                savParam()
            ElseIf nameform = "NOVEDAD" And Button4.Visible Then
                e.SuppressKeyPress = True
                savNoved()
            ElseIf nameform = "PRESUP" And Button4.Visible Then
                e.SuppressKeyPress = True
                savPresup()
            ElseIf nameform = "CUENTA" And Button4.Visible Then
                e.SuppressKeyPress = True
                savCuenta()
            ElseIf nameform = "BANCO" And Button4.Visible Then
                e.SuppressKeyPress = True
                savBanco()
            ElseIf nameform = "PROVEEDOR" And Button4.Visible Then
                e.SuppressKeyPress = True
                savProveed()
            ElseIf nameform = "CONSECUTIVO" And Button4.Visible Then
                e.SuppressKeyPress = True
                savConsecutivo()
            End If
        ElseIf e.KeyData = (Keys.X Or Keys.Alt) And Button3.Visible Then
            anular()
        ElseIf e.KeyData = Keys.F1 Then
            ayuda()

        ElseIf e.KeyData = (Keys.B Or Keys.Alt) And nameform = "PARAMETRO" Then
            actualizaciones_bases_de_datos()
        ElseIf e.KeyData = (Keys.P Or Keys.Alt) And Button6.Visible Then

            ' The prices window needs a client code in TB_1; without one, only av_115 is shown.
            If TB_1.Text <> "" Then
                PRICES_CLIENT.code_client = TB_1.Text
                PRICES_CLIENT.Text = Button6.Text & "  " & empresa
                PRICES_CLIENT.Show()
            Else
                MsgBox(av_115)
            End If
        ElseIf e.KeyData = (Keys.L Or Keys.Alt) Then
            e.SuppressKeyPress = True
            Call limpiar()
        ElseIf e.KeyData = (Keys.Q Or Keys.Alt) Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Validates the three parameter fields, asks for confirmation, writes them encrypted to
    ''' cr_table2 (and to server 001 when this is not that server), then reruns the local database
    ''' script with the new values.
    ''' </summary>
    Private Sub savParam()
        On Error GoTo errores
        ' TB_1 is always required; TB_5 and TB_6 are required only while visible.
        If TB_1.Text = "" Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()

        ElseIf TB_5.Text = "" And TB_5.Visible Then
            MsgBox(aviso9 & " " & rLb_5.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_5.Focus()
        ElseIf TB_6.Text = "" And TB_6.Visible Then
            MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_6.Focus()
        Else

            Dim camp1 = TB_1.Text
            Dim camp2 = TB_5.Text
            Dim camp3 = TB_6.Text
            mensajefin = ""
            ' The connection is opened before the question, so it is closed further down whether
            ' the user answers yes or no.
            conexionppal()
            ' vbDefaultButton2 makes No the default answer, so pressing Enter does not save.
            Mensaje = aviso14 : Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Título = aviso13 : Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                Dim pass1 = "<ENCRYPTION_KEY>"
                Dim simple1 As New Simple3Des(pass1)
                Dim cryptText1 As String = simple1.EncryptData(camp1)
                Dim cryptText2 As String = simple1.EncryptData(camp2)
                Dim cryptText3 As String = simple1.EncryptData(camp3)
                Sql.CommandText = "Update cr_table2 Set RUTA = @camp1, MAT_MERCANT = @camp2, ADRESS2 = @camp3 WHERE COMPANY = @company AND (TIPO = 'A' OR TIPO = 'V') AND MAIL = @mail"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = cryptText1
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = cryptText2
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = cryptText3
                Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa & ""
                Sql.Parameters.Add("@mail", SqlDbType.VarChar).Value = usuario & ""
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                ' The already-encrypted values are passed on, so both servers store the same
                ' ciphertext.
                If Swb <> "001" Then
                    savParam_server001(cryptText1, cryptText2, cryptText3)
                End If
                mensajefin = "succesful"
                MsgBox(mensajefin, MsgBoxStyle.Information, "CysaRio")
            End If
            datConnection.Close()
            ' mensajefin stays empty when the user answered No, which ends the method without
            ' touching the local settings.
            If mensajefin <> "succesful" Then Exit Sub
            ' The plain values become the data source, user id and password that
            ' actualizaciones_bases_de_datos builds its connection string from, so TB_1 must hold
            ' a server address, TB_5 a login and TB_6 its password.
            ruta_local = camp1
            user_local = camp2
            passw_ser_local = camp3

            actualizaciones_bases_de_datos()

        End If

        Exit Sub
errores:
        ' Parameters are cleared so that a failure halfway does not leave @camp1 and the others on
        ' the shared command for its next use.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Repeats the cr_table2 UPDATE on the server named by the Servidor001 setting, with values
    ''' that are already encrypted. It uses datConnection3, Sql3 and recSet3, which
    ''' actualizaciones_bases_de_datos also uses, so each routine closes the connection before the
    ''' other can reassign its connection string.
    ''' </summary>
    Private Sub savParam_server001(ByVal camp1 As String, ByVal camp2 As String, ByVal camp3 As String)
        On Error GoTo errores
        datConnection3.ConnectionString = "data source = " & My.Settings.Servidor001 & "; initial catalog =<DATABASE>; user id = <DB_USER>; password = <DB_PASSWORD>"
        ' Servidor001 comes from application settings, while the catalog and credentials are fixed
        ' in the string.
        datConnection3.Open()
        Sql3.CommandText = "Update cr_table2 Set RUTA = @camp1, MAT_MERCANT = @camp2, ADRESS2 = @camp3 WHERE COMPANY = @company AND (TIPO = 'A' OR TIPO = 'V') AND MAIL = @mail"
        Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = camp1
        Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = camp2
        Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = camp3
        Sql3.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa & ""
        Sql3.Parameters.Add("@mail", SqlDbType.VarChar).Value = usuario & ""
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()
        recSet3.Close()
        datConnection3.Close()
        Exit Sub
errores:
        Sql3.Parameters.Clear()
        If recSet3.IsClosed = False Then recSet3.Close()
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Creates on the user's local server (catalog master) the local tables that are missing: the
    ''' script db/master/01_tablas.sql that the program carries, run batch by batch.
    ''' </summary>
    Public Sub actualizaciones_bases_de_datos()
        ' Any failure, including a missing embedded resource (which makes the StreamReader
        ' constructor throw), jumps to errores and shows the error text.
        On Error GoTo errores
        Dim script As String
        Using lector As New StreamReader(GetType(CLIENTE).Assembly.GetManifestResourceStream("CalvaTo.local.sql"))
            script = lector.ReadToEnd()
        End Using
        ' ruta_local, user_local and passw_ser_local must already be set, as savParam does after a
        ' successful save; the connection always targets the master catalog.
        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection3.Open()
        ' GO is a batch separator that SqlCommand does not accept, so the script is cut at every
        ' line holding only GO; Multiline makes ^ and $ match at each line. For example, "CREATE
        ' TABLE a (...)", a GO line and "CREATE TABLE b (...)" become two batches.
        For Each lote As String In System.Text.RegularExpressions.Regex.Split(script, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline)
            ' Empty pieces, such as the text after a final GO, are skipped.
            If lote.Trim() <> "" Then
                Sql3.CommandText = lote
                Sql3.Connection = datConnection3
                ' Each batch runs on its own with no surrounding transaction, so when one fails,
                ' the batches before it stay applied and the rest are not run.
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()
            End If
        Next
        datConnection3.Close()
        MsgBox("Base de datos local actualizada.", MsgBoxStyle.Information, "CalvaTo")
        Exit Sub
errores:
        ' The connection is closed here so that later users of datConnection3 can set a new
        ' connection string.
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        MsgBox("error " & Err.Description)
    End Sub

End Class
