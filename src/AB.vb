Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' The start form. It reads the main server from line 1 of C:\CalvaTo\CalvaTo.txt
''' ("server;catalog;user;password;server code", and ";S" to invoice only on the local server),
''' logs the user in against the user rows of cr_table2, sets the session and company globals,
''' then hides itself and opens inicio. It stays open, hidden, while the program runs: closing it
''' ends the program.
''' </summary>
Public Class AB

    ''' <summary>
    ''' KeyData holds the key together with its modifiers, so only Alt+Q matches. Q alone or
    ''' Ctrl+Alt+Q does not close the form.
    ''' </summary>
    Private Sub AB_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = (Keys.Q Or Keys.Alt) Then Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ingresar()
    End Sub

    ''' <summary>Sets ruta, basedat, user, passw and Swb from line 1 of the settings file.</summary>
    Private Function leer_conexion() As Boolean
        ' Starting from an empty array lets a missing file fall through to the length check and
        ' show the same message as a line with too few fields.
        Dim campos() As String = {}
        If File.Exists("C:\CalvaTo\CalvaTo.txt") Then
            campos = Split(File.ReadAllLines("C:\CalvaTo\CalvaTo.txt")(0), ";")
        End If
        If campos.Length < 4 Then
            MsgBox("No se encuentra la conexión al servidor en C:\CalvaTo\CalvaTo.txt (servidor;base de datos;usuario;contraseña;código de servidor).", MsgBoxStyle.Critical, "CalvaTo")
            Return False
        End If
        ruta = campos(0)
        basedat = campos(1)
        user = campos(2)
        passw = campos(3)
        ' The two trailing fields are optional. For example "srv;db;usr;pwd" gives Swb "001" and
        ' ing_solo_local "N", and only a sixth field of "S" turns on local-only invoicing.
        Swb = If(campos.Length > 4, campos(4), "001")
        ing_solo_local = If(campos.Length > 5 AndAlso campos(5) = "S", "S", "N")
        Return True
    End Function

    Private Sub ingresar()
        ' Blank fields are rejected before the settings file is read or the server is contacted.
        If TB_1.Text = "" Or TB_2.Text = "" Then
            MsgBox("Digite el usuario y la contraseña.", MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End If
        If Not leer_conexion() Then Exit Sub
        Dim valido As Boolean = False
        Try
            conexionppal()
            ' IsNull turns missing local-server columns into 'N' and a missing SINC_W into seven
            ' zeros, so later checks compare against these markers instead of DBNull.
            Sql.CommandText = "Select COMPANY, NAME, PASSW, TIPO, PERMISOS, LASTTIME, IsNull(RUTA,'N'), IsNull(MAT_MERCANT,'N'), IsNull(ADRESS2,'N'), IsNull(SINC_W,'0000000') from cr_table2 WHERE MAIL = @mail AND (TIPO = 'A' OR TIPO = 'V')"
            Sql.Parameters.Add("@mail", SqlDbType.VarChar).Value = TB_1.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            ' Sql is a shared command reused by the next query, so its parameters are cleared as
            ' soon as it runs. A leftover @mail would clash with the one added for the update
            ' below.
            Sql.Parameters.Clear()
            ' Several A or V rows may share the e-mail. The loop stops at the first row whose
            ' password matches, and that row's company becomes codempresa.
            While Not valido AndAlso recSet.Read()
                If recSet(2).ToString() = TB_2.Text Then
                    valido = True
                    usuario = TB_1.Text
                    codempresa = recSet(0)
                    nombreuser = recSet(1)
                    tipo_vend = recSet(3)
                    permisos = recSet(4).ToString()
                    ultingreso = recSet(5).ToString()
                    sinc_server = recSet(9)
                    ' The local server is used only when all three columns are set. If any is 'N',
                    ' all three become 'N', which hab_server_local and leer_licencia read as no
                    ' local server.
                    If recSet(6) <> "N" And recSet(7) <> "N" And recSet(8) <> "N" Then
                        Dim simple3 As New Simple3Des("<ENCRYPTION_KEY>")
                        ruta_local = simple3.DecryptData(recSet(6))
                        user_local = simple3.DecryptData(recSet(7))
                        passw_ser_local = simple3.DecryptData(recSet(8))
                    Else
                        ruta_local = "N"
                        user_local = "N"
                        passw_ser_local = "N"
                    End If
                End If
            End While
            ' The reader must be closed before leer_empresa runs its queries on the same
            ' connection.
            recSet.Close()
            If valido Then
                leer_empresa()
                Sql.CommandText = "Update cr_table2 Set LASTTIME = GETDATE() WHERE COMPANY = @company AND MAIL = @mail AND (TIPO = 'A' OR TIPO = 'V')"
                Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@mail", SqlDbType.VarChar).Value = usuario
                ' The UPDATE runs through ExecuteReader, and the reader is closed at once. Only
                ' the LASTTIME change remains.
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
            End If
            datConnection.Close()
        Catch ex As Exception
            ' Any failure aborts the login and leaves the form visible. Session globals set in the
            ' loop before the failure keep their values.
            Sql.Parameters.Clear()
            If datConnection.State = ConnectionState.Open Then datConnection.Close()
            MsgBox("error " & ex.Message, MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End Try
        If Not valido Then
            MsgBox("Usuario o contraseña incorrectos.", MsgBoxStyle.Critical, "CalvaTo")
            ' Only the password is cleared, so the user name can be kept for another try.
            TB_2.Text = ""
            TB_2.Focus()
            Exit Sub
        End If
        hab_server_local = If(ruta_local <> "N", "S", "N")
        server_conting = hab_server_local
        ' leer_licencia runs after ruta_local is set and before ABLEGAL loads, because ABLEGAL's
        ' Load shows diasvigencia.
        leer_licencia()
        ' Hide instead of Close keeps this form, and with it the program, alive while inicio runs.
        Me.Hide()
        ABLEGAL.Show()
        inicio.Show()
        ABLEGAL.Close()
    End Sub

    ''' <summary>The company profile (cr_table1) and its default numbering series (cr_table30).</summary>
    Private Sub leer_empresa()
        ' Appending "" turns DBNull into an empty string, and Val gives 0 for empty text. For
        ' example, a null PORC_PROPINA gives porc_propina 0. With no matching row, every global
        ' keeps its previous value.
        Sql.CommandText = "Select NAME, COMENT, T_E, TIPOEMP, TIPO_ICO, TIP_INV, T_CXP, PARAMETROS_ANDROID, PORC_PROPINA, PREGUNTA_IMP, NIT_PUERTOCOM, COMENT_FRA, RUTAHELP, MOD7, ACTUALI_W, VER_EQ, IDIOMA from cr_table1 WHERE COMPANY = @company"
        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.Read() Then
            empresa = recSet(0) & ""
            items_factura = Val(recSet(1) & "")
            T_e = recSet(2) & ""
            tipoemp = recSet(3) & ""
            tipo_ico = recSet(4) & ""
            tip_inv = recSet(5) & ""
            t_cxp = recSet(6) & ""
            ParametrosAndroid = recSet(7) & ""
            porc_propina = Val(recSet(8) & "")
            pregunta_imp = recSet(9) & ""
            nit_puertocom = recSet(10) & ""
            coment_fra = recSet(11) & ""
            rutahelp = recSet(12) & ""
            mod7 = recSet(13) & ""
            actuali_W = recSet(14) & ""
            Ver_Eq = recSet(15) & ""
            idiomaselect = recSet(16) & ""
        End If
        recSet.Close()
        ' Only the series marked SEL = '1' is read, and the first row returned wins. With none,
        ' porc_iva and copias stay unchanged.
        Sql.CommandText = "Select IVA, [#COPIAS] from cr_table30 WHERE COMPANY = @company AND SEL = '1'"
        Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.Read() Then
            porc_iva = Val(recSet(0) & "")
            copias = Val(recSet(1) & "")
        End If
        recSet.Close()
    End Sub

    ''' <summary>
    ''' Days left of the licence, computed as PEDIDO.bloquear_local does from the local Company row.
    ''' Without a local server or a row, none are left.
    ''' </summary>
    Private Sub leer_licencia()
        ' Reset first, so no local server or any failure below leaves zero days.
        diasvigencia = 0
        If ruta_local = "N" Then Exit Sub
        Try
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
            datConnection3.Open()
            PEDIDO.bloquear_local(Today)
        Catch ex As Exception
            diasvigencia = 0
        Finally
            ' Runs on success and failure alike, so the shared Sql3 command and datConnection3 are
            ' left clean for their next use.
            Sql3.Parameters.Clear()
            datConnection3.Close()
        End Try
    End Sub
End Class
