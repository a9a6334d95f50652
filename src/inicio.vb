' Builds the main menu window shown after sign-in and opens the program's sub-menus and module
' forms from its buttons and Alt shortcuts. On load it sizes itself to the screen's working area,
' shows company, user and last-login text, and shows a licence-days banner that can scroll. At
' load, or on Alt+S, it can copy up to seven groups of company data from the main server into a
' local server. It reads rows on datConnection through Sql/recSet, writes them on datConnection3
' through Sql3/recSet3, and then calls sinc_poner0. note_param exports parameter rows to a local
' text file, and a second local text file stores the on/off state of the help icons. Option
' Compare Text makes every string comparison here case-insensitive, so a flag such as "S" also
' matches "s".
Option Compare Text

Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Public Class inicio
    Public mynum As String
    ''' <summary>
    ''' Holds a caption saved before status text is shown, so it can be restored: note_param saves
    ''' Me.Text here and sincronizar saves SINC.Text here.
    ''' </summary>
    Public titulo As String
    Public bloqueado As String
    ''' <summary>
    ''' Reused by each file-existence check in this form; it only holds the result of the most
    ''' recent File.Exists call.
    ''' </summary>
    Public exists As Boolean
    ''' <summary>
    ''' Mouse offset inside PictureBox5 at the moment the button was pressed; the drag handler
    ''' subtracts it so the window does not jump under the cursor.
    ''' </summary>
    Private px As Integer, py As Integer
    ''' <summary>
    ''' True only between MouseDown and MouseUp on PictureBox5; while true, MouseMove moves the
    ''' window.
    ''' </summary>
    Private mover As Boolean
    ''' <summary>
    ''' Lays out the menu from the shared settings, may rebuild the local parameter file, applies
    ''' the saved help-icon state and, when sync flags are set, offers to copy server data to the
    ''' local server. Steps run in order, and later checks read visibility that earlier steps set
    ''' (CBTf5 is hidden before the help icons are shown).
    ''' </summary>
    Private Sub inicio_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim serverAned As String
        ' Uses WorkingArea rather than Bounds, so the window covers the primary screen without
        ' covering the taskbar.
        Me.Location = Screen.PrimaryScreen.WorkingArea.Location
        Me.Size = Screen.PrimaryScreen.WorkingArea.Size
        ' When entry is local-only and the local server is enabled, five module buttons are
        ' disabled. The KeyDown shortcuts check Enabled, so those modules also cannot be reached
        ' from the keyboard.
        If (ing_solo_local = "S" And hab_server_local = "S") Then
            CBTf2.Enabled = False
            CBTf4.Enabled = False
            CBTf21.Enabled = False
            CBTf16.Enabled = False
            CBTf5.Enabled = False
        End If
        If hab_server_local = "S" Then Button3.Visible = True
        ' The extra av_220 line is added only when actuali_W is "N"; otherwise the label has three
        ' lines.
        If actuali_W = "N" Then
            Label1.Text = empresa + vbCrLf + av_38 + nombreuser + vbCrLf + av_39 + ultingreso + vbCrLf + av_220
        Else
            Label1.Text = empresa + vbCrLf + av_38 + nombreuser + vbCrLf + av_39 + ultingreso
        End If

        ' Picks the banner style from diasvigencia. At 1 it uses large red Arial; below 4 it uses
        ' red Mistral, and this also covers 0 and negative values; at 4 or 5 the plain text
        ' scrolls; at 6 or more the plain text stays still. For example, 3 days gives red text
        ' built as av_445 & "3" & av_446, moved by Timer1.
        If diasvigencia = 1 Then
            Timer1.Start()
            Label2.ForeColor = Color.Red
            Label2.Font = New Font("Arial", MyBase.Font.Size + 22, FontStyle.Regular)
            Label2.BackColor = Color.Transparent
            Label2.Text = av_444
        ElseIf diasvigencia < 4 Then
            Timer1.Start()
            Label2.ForeColor = Color.Red
            Label2.Font = New Font("Mistral", MyBase.Font.Size + 16, FontStyle.Regular)
            Label2.BackColor = Color.Transparent
            Label2.Text = av_445 & diasvigencia.ToString & av_446
        ElseIf diasvigencia < 6 Then
            Timer1.Start()
            Label2.Text = av_40 & "  " & avisolegal2 & diasvigencia.ToString()
        Else
            Label2.Text = av_40 & "  " & avisolegal2 & diasvigencia.ToString()
        End If
        CBTf2.Text = aviso38
        CBTf3.Text = aviso39
        CBTf4.Text = aviso40
        CBTf7.Text = av_7
        CBTf13.Text = av_13
        CBTf16.Text = av_16
        CBTf21.Text = aviso41
        CBTf5.Text = av_182

        CBTf8.Text = av_467

        Me.Text = "CalvaTo  " & empresa
        ' Each company has its own parameter file named after codempresa. If it is missing and
        ' entry is not local-only, note_param recreates it from the server.
        exists = File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
        If Not exists And ing_solo_local <> "S" Then
            note_param()
        End If
        Label1.BackgroundImage = My.Resources.labelimg9
        CBTf2.BackgroundImage = My.Resources.Control10100
        CBTf3.BackgroundImage = My.Resources.Control10100
        CBTf4.BackgroundImage = My.Resources.Control10100
        CBTf5.BackgroundImage = My.Resources.Control10100
        CBTf7.BackgroundImage = My.Resources.Control10100
        CBTf8.BackgroundImage = My.Resources.Control10100
        CBTf13.BackgroundImage = My.Resources.Control10100
        CBTf16.BackgroundImage = My.Resources.Control10100
        CBTf21.BackgroundImage = My.Resources.Control10100

        ToolTip1.SetToolTip(Me.CBTf13, av_29)
        ToolTip1.SetToolTip(Me.CBTf2, av_31)
        ToolTip1.SetToolTip(Me.CBTf3, av_32)
        ToolTip1.SetToolTip(Me.CBTf4, av_33)
        ToolTip1.SetToolTip(Me.CBTf21, av_34)
        ToolTip1.SetToolTip(Me.CBTf16, av_35)
        ToolTip1.SetToolTip(Me.CBTf5, av_36)
        ToolTip1.SetToolTip(Me.CBTf8, av_468)

        ' CBTf5 is hidden unless mod7 is "HA". Later code reads this visibility: PB_hlp6 changes
        ' only while CBTf5 is visible, and Alt+6 also requires it.
        If mod7 <> "HA" Then CBTf5.Visible = False
        ' Compares the last three characters of av_40 with Ver_Eq. On a mismatch the parameter
        ' file is exported again, so note_param can run twice in one load if the file was also
        ' missing.
        If Strings.Right(av_40, 3) <> Ver_Eq And ing_solo_local <> "S" Then
            note_param()
        End If
        ' Reads the second line of the help settings file. LeerDatos ends every line with vbCrLf,
        ' so Split leaves a trailing empty item. A file holding "x" and "true," gives
        ' {"x","true,",""}, and the icons are shown. A one-line file gives {"x",""}, so serverAned
        ' becomes "" and the designer state stays.
        If LoadHelp Then
            exists = File.Exists("C:\CalvaTo\CalvaTo.txt")
            If exists Then
                Dim lineas() As String = Split(LeerDatos("C:\CalvaTo\CalvaTo.txt"), vbCrLf, )
                If lineas.Length > 1 Then serverAned = lineas(1)
            End If
            If serverAned = "true," Then
                ' Changes visibility only when the icons are in the opposite state, so applying
                ' the same saved value twice has no effect.
                If PB_off.Visible Then
                    PB_off.Visible = False
                    PB_on.Visible = True
                    PB_hlp1.Visible = True
                    PB_hlp2.Visible = True
                    PB_hlp3.Visible = True
                    PB_hlp4.Visible = True
                    PB_hlp5.Visible = True
                    If CBTf5.Visible = True Then PB_hlp6.Visible = True
                    PB_hlp7.Visible = True
                End If
            ElseIf serverAned = "false," Then
                If PB_on.Visible Then
                    PB_on.Visible = False
                    PB_off.Visible = True
                    PB_hlp1.Visible = False
                    PB_hlp2.Visible = False
                    PB_hlp3.Visible = False
                    PB_hlp4.Visible = False
                    PB_hlp5.Visible = False
                    If CBTf5.Visible = True Then PB_hlp6.Visible = False
                    PB_hlp7.Visible = False
                End If
            End If
        End If
        ' Any "1" in the first seven characters of sinc_server starts the offer. Mid returns ""
        ' beyond the end of the string, so a shorter string counts as all off at the missing
        ' positions. For example, "0100001" with ruta_local not "N" and server_conting "S" asks
        ' once and then copies groups 2 and 7.
        If (Mid(sinc_server, 1, 1) = "1" Or Mid(sinc_server, 2, 1) = "1" Or Mid(sinc_server, 3, 1) = "1" Or Mid(sinc_server, 4, 1) = "1" Or Mid(sinc_server, 5, 1) = "1" Or Mid(sinc_server, 6, 1) = "1" Or Mid(sinc_server, 7, 1) = "1") And ruta_local <> "N" And server_conting = "S" Then
            ' Only vbYes starts the copy.
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Mensaje = av_255
            Título = av_254
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                ' From here on, any runtime error jumps to error1. That covers the connections,
                ' each sincronizar call and sinc_poner0.
                On Error GoTo error1
                ' sincronizar and sinc_poner0 run their reads and the flag reset on datConnection,
                ' so conexionppal is called before the local connection is opened.
                conexionppal()
                ' The local server is reached through the master catalog with the credentials held
                ' in user_local and passw_ser_local. The group tables are named without a
                ' database, so they are resolved in that catalog.
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()
                ' Groups run in fixed order 1 to 7, each only if its position in sinc_server is
                ' "1". An error in one group skips every later group and the flag reset.
                If Mid(sinc_server, 1, 1) = "1" Then
                    sincronizar("1")
                End If
                If Mid(sinc_server, 2, 1) = "1" Then
                    sincronizar("2")
                End If
                If Mid(sinc_server, 3, 1) = "1" Then
                    sincronizar("3")
                End If
                If Mid(sinc_server, 4, 1) = "1" Then
                    sincronizar("4")
                End If
                If Mid(sinc_server, 5, 1) = "1" Then
                    sincronizar("5")
                End If
                If Mid(sinc_server, 6, 1) = "1" Then
                    sincronizar("6")
                End If
                If Mid(sinc_server, 7, 1) = "1" Then
                    sincronizar("7")
                End If
                ' The local connection is closed before sinc_poner0, which only needs the main
                ' connection; the main one is closed after the reset.
                If datConnection3.State = ConnectionState.Open Then datConnection3.Close()

                sinc_poner0()
                If datConnection.State = ConnectionState.Open Then datConnection.Close()

                ' Keeps the success path from falling into the error block below.
                Exit Sub
' Error path: clears leftover Sql parameters, restores the cursor and caption, closes the reader
' and both connections if they are open, and shows the error text. The flags are not reset, so the
' next load offers the copy again.
error1:
                Sql.Parameters.Clear()
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                If Not recSet.IsClosed() Then recSet.Close()
                If datConnection.State = ConnectionState.Open Then datConnection.Close()
                If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
                MsgBox("error " & Err.Description)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies one group of company data, chosen by campo "1" to "7", from the main server into the
    ''' local server. Each group reads source rows on datConnection. Only if there are rows does it
    ''' delete the company's local rows and insert each source row with parameters on
    ''' datConnection3. An empty source therefore leaves the local table untouched, and an unknown
    ''' campo does nothing but restore the caption.
    ''' </summary>
    Sub sincronizar(ByVal campo As String)
        ' numreg is the total row count that the source query returns on every row; numacum counts
        ' the rows read so far, for the progress text.
        Dim numreg As Integer = 1
        Dim numacum As Integer = 1
        ' Doubles single quotes so the company code can sit inside the literal SQL strings below;
        ' for example O'X becomes O''X.
        Dim empresaSql As String = Replace(codempresa, "'", "''")
        Dim usuarioSql As String = Replace(usuario, "'", "''")
        ' Concatenating with "" turns a Nothing code into "", so AddWithValue always receives a
        ' string for the local Company parameter.
        Dim empresaPar As String = codempresa & ""
        ' The SINC caption is saved here and restored at the end, after it has shown the progress
        ' text.
        titulo = SINC.Text
        SINC.Cursor = Cursors.WaitCursor
        If campo = "1" Then
            ' Group 1 comes from a stored procedure. Column 4 of every row must hold the total row
            ' count, because the progress bar divides by it.
            Sql.CommandText = "exec spProcedimiento162 '" & empresaSql & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                ' Deletes run through ExecuteReader, and the reader is closed at once: the same
                ' Sql3 command and connection are reused for each insert, and the connection can
                ' hold only one open reader.
                Sql3.CommandText = "DELETE from Barras where [Company] = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()
                numacum = 1
                While recSet.Read
                    numreg = recSet(4)
                    ABLEGAL.Text = av_265 & recSet(0).ToString
                    numacum = numacum + 1
                    ' Progress bands use the ratio numacum/numreg. With numreg = 40, the first row
                    ' makes numacum 2, giving 0.05 and "5%" with five bars. When numacum reaches
                    ' 40 the ratio is 1, no branch matches, and the caption keeps its previous
                    ' text.
                    If numacum / numreg < 0.1 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||---------------------------------------------"
                    ElseIf numacum / numreg < 0.2 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||----------------------------------------"
                    ElseIf numacum / numreg < 0.3 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||-----------------------------------"
                    ElseIf numacum / numreg < 0.4 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||------------------------------"
                    ElseIf numacum / numreg < 0.5 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||-------------------------"
                    ElseIf numacum / numreg < 0.6 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||--------------------"
                    ElseIf numacum / numreg < 0.7 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||||||||||||---------------"
                    ElseIf numacum / numreg < 0.8 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||----------"
                    ElseIf numacum / numreg < 0.9 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||||||||||||||||||||||-----"
                    ElseIf numacum / numreg < 1 Then
                        SINC.Text = av_265 & " IMEIS" & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||||||||||||"
                    End If
                    Sql3.Parameters.Clear()
                    ' Source columns 0, 2 and 3 go to the local row; column 1 is not copied, and
                    ' Company always comes from the current company code.
                    Sql3.CommandText = "insert into Barras (DOC_COMP, Company, PTO, CODE1) values(@DOC_COMP, @Company, @PTO, @CODE1)"
                    Sql3.Parameters.AddWithValue("@DOC_COMP", recSet(0).ToString)
                    Sql3.Parameters.AddWithValue("@Company", empresaPar)
                    Sql3.Parameters.AddWithValue("@PTO", recSet(2).ToString)
                    Sql3.Parameters.AddWithValue("@CODE1", recSet(3).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()
                    recSet3.Close()

                End While
            End If
            recSet.Close()

        ElseIf campo = "2" Then
            ' Group 2 copies customers, leaving out APTO '0000' and the TIPO values V and A.
            ' Nullable columns get defaults on the server. The last column is a per-row count, by
            ' company and TIPO, used as the progress total.
            Sql.CommandText = "Select A2.APTO, A2.PASSW, A2.[NAME], A2.TIPO, IsNull(A2.PHONE1, ''), IsNull(A2.PHONE2, ''), IsNull(A2.ADRESS2, ''), IsNull(A2.MAIL, ''), IsNull(DCTO_CCIAL, 0) DCTO, IsNull(DAYS_PAYMENT, 0) DAYS, IsNull(RUTA, '0.00') RUTA, IsNull(SINC_I, '0.00') SINC_I, IsNull(SINC_W, '0.00') SINC_W, IsNull(TIP_TRIB, '0'), (SELECT COUNT(DOCUMENT) FROM cr_table2 WHERE COMPANY = A2.COMPANY AND (TIPO <> 'V' AND TIPO <> 'A')) from cr_table2 A2 WHERE A2.APTO <> '0000' AND (A2.TIPO <> 'V' AND A2.TIPO <> 'A') and A2.COMPANY = '" & empresaSql & "' ORDER BY A2.NAME"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()

            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                Sql3.CommandText = "DELETE from Cliente where [Company] = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()
                ' The three rates are declared outside the loop, and each row sets all three
                ' again, so no value carries over from one row to the next.
                Dim rute_iva As Double = 0
                Dim rute_fte As Double = 0
                Dim rute_cop As Double = 0
                While recSet.Read
                    numreg = recSet(14)
                    ABLEGAL.Text = av_265 & recSet(2).ToString
                    numacum = numacum + 1
                    If numacum / numreg < 0.1 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||---------------------------------------------"
                    ElseIf numacum / numreg < 0.2 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||----------------------------------------"
                    ElseIf numacum / numreg < 0.3 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||-----------------------------------"
                    ElseIf numacum / numreg < 0.4 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||------------------------------"
                    ElseIf numacum / numreg < 0.5 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||-------------------------"
                    ElseIf numacum / numreg < 0.6 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||--------------------"
                    ElseIf numacum / numreg < 0.7 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||||||||||||---------------"
                    ElseIf numacum / numreg < 0.8 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||----------"
                    ElseIf numacum / numreg < 0.9 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||||||||||||||||||||||-----"
                    ElseIf numacum / numreg < 1 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||||||||||||"
                    End If
                    ' Any value that is not numeric becomes 0. The mapping is: column 10 goes to
                    ' rte_fte, column 11 to rte_iva and column 12 to rte_ica.
                    If IsNumeric(recSet(10)) Then rute_fte = CDbl(recSet(10)) Else rute_fte = 0
                    If IsNumeric(recSet(11)) Then rute_iva = CDbl(recSet(11)) Else rute_iva = 0
                    If IsNumeric(recSet(12)) Then rute_cop = CDbl(recSet(12)) Else rute_cop = 0
                    Sql3.Parameters.Clear()
                    Sql3.CommandText = "insert into Cliente (Company, APTO, PASSW, [NAME], [TIPO], [PHONE1], [PHONE2], [ADRESS2], [MAIL], DCTO, DAYS, rte_fte, rte_iva, rte_ica, TIP_TRIB) values(@Company, @APTO, @PASSW, @NAME, @TIPO, @PHONE1, @PHONE2, @ADRESS2, @MAIL, @DCTO, @DAYS, @rte_fte, @rte_iva, @rte_ica, @TIP_TRIB)"
                    Sql3.Parameters.AddWithValue("@Company", empresaPar)
                    Sql3.Parameters.AddWithValue("@APTO", recSet(0).ToString)
                    Sql3.Parameters.AddWithValue("@PASSW", recSet(1).ToString)
                    ' Apostrophes are removed from the name even though the value is a parameter,
                    ' so local customer names never contain a single quote.
                    Sql3.Parameters.AddWithValue("@NAME", recSet(2).ToString.Replace("'", ""))
                    Sql3.Parameters.AddWithValue("@TIPO", recSet(3).ToString)
                    Sql3.Parameters.AddWithValue("@PHONE1", recSet(4).ToString)
                    Sql3.Parameters.AddWithValue("@PHONE2", recSet(5).ToString)
                    Sql3.Parameters.AddWithValue("@ADRESS2", recSet(6).ToString)
                    Sql3.Parameters.AddWithValue("@MAIL", recSet(7).ToString)
                    ' DCTO and DAYS are passed as raw values, not text, so their numeric types
                    ' reach the local columns.
                    Sql3.Parameters.AddWithValue("@DCTO", recSet(8))
                    Sql3.Parameters.AddWithValue("@DAYS", recSet(9))
                    Sql3.Parameters.AddWithValue("@rte_fte", rute_fte)
                    Sql3.Parameters.AddWithValue("@rte_iva", rute_iva)
                    Sql3.Parameters.AddWithValue("@rte_ica", rute_cop)
                    Sql3.Parameters.AddWithValue("@TIP_TRIB", recSet(13).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()
                    recSet3.Close()
                End While
            End If
            recSet.Close()

        ElseIf campo = "3" Then
            ' Group 3 copies products. Both prices and IVA are cast to varchar on the server, and
            ' the last column is the company's product count used as the progress total.
            Sql.CommandText = "Select A5.DOCUMENT, A5.DESCR, CAST(A5.VALOR1 AS VARCHAR), CAST(A5.VALOR2 AS VARCHAR), IsNull(A5.GRUPO1, ''), IsNull(A5.GRUPO2, ''), IsNull(A5.GRUPO3, ''), A5.OBSERV, CAST(IsNull(A5.IVA,0) AS VARCHAR), IsNull(A5.REFERENCIA,''), (SELECT COUNT(DOCUMENT) FROM cr_table5 WHERE COMPANY = A5.COMPANY) from cr_table5 A5 WHERE A5.COMPANY = '" & empresaSql & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()

            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                Sql3.CommandText = "DELETE from Novd where [Company] = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()

                While recSet.Read
                    numreg = recSet(10)
                    ABLEGAL.Text = av_265 & recSet(1).ToString
                    numacum = numacum + 1
                    If numacum / numreg < 0.1 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||---------------------------------------------"
                    ElseIf numacum / numreg < 0.2 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||----------------------------------------"
                    ElseIf numacum / numreg < 0.3 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||-----------------------------------"
                    ElseIf numacum / numreg < 0.4 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||------------------------------"
                    ElseIf numacum / numreg < 0.5 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||-------------------------"
                    ElseIf numacum / numreg < 0.6 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||--------------------"
                    ElseIf numacum / numreg < 0.7 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||||||||||||---------------"
                    ElseIf numacum / numreg < 0.8 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||----------"
                    ElseIf numacum / numreg < 0.9 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% |||||||||||||||||||||||||||||||||||||||||||||-----"
                    ElseIf numacum / numreg < 1 Then
                        SINC.Text = av_265 & FormatNumber(numacum / numreg * 100, 0).ToString & "% ||||||||||||||||||||||||||||||||||||||||||||||||||"
                    End If
                    Sql3.Parameters.Clear()
                    ' Fields with no source value get fixed literals: 'n' for BODEGA and UND_MED,
                    ' and 0 for invMax, invMin, tiempoRep and Promedio_mens.
                    Sql3.CommandText = "insert into Novd (Company, DOCUMENT, DESCR, PRICE1, PRICE2, GRUPO1, GRUPO2, GRUPO3, OBSERV, BODEGA, UND_MED, invMax, invMin, tiempoRep, Iva, Promedio_mens, REFERENCIA) values(@Company, @DOCUMENT, @DESCR, @PRICE1, @PRICE2, @GRUPO1, @GRUPO2, @GRUPO3, @OBSERV, 'n', 'n', 0, 0, 0, @Iva, 0, @REFERENCIA)"
                    Sql3.Parameters.AddWithValue("@Company", empresaPar)
                    Sql3.Parameters.AddWithValue("@DOCUMENT", recSet(0).ToString)
                    ' As with customer names, apostrophes are removed from product descriptions
                    ' before they are stored locally.
                    Sql3.Parameters.AddWithValue("@DESCR", recSet(1).ToString.Replace("'", ""))
                    Sql3.Parameters.AddWithValue("@PRICE1", recSet(2).ToString)
                    Sql3.Parameters.AddWithValue("@PRICE2", recSet(3).ToString)
                    Sql3.Parameters.AddWithValue("@GRUPO1", recSet(4).ToString)
                    Sql3.Parameters.AddWithValue("@GRUPO2", recSet(5).ToString)
                    Sql3.Parameters.AddWithValue("@GRUPO3", recSet(6).ToString)
                    Sql3.Parameters.AddWithValue("@OBSERV", recSet(7).ToString)
                    Sql3.Parameters.AddWithValue("@Iva", recSet(8))
                    Sql3.Parameters.AddWithValue("@REFERENCIA", recSet(9).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()
                    recSet3.Close()
                End While
            End If
            recSet.Close()

        ElseIf campo = "4" Then
            ' Group 4 is a T-SQL batch. If the user has rows in cr_table2_bancos, it returns
            ' COMPANY + BANCO joined as one string. Otherwise it returns every cr_table15 document
            ' that is active, and a NULL ACTIVO counts as active. Either way the local DOCUMENT
            ' column gets the first column.
            Sql.CommandText = "declare @bancos_int integer" & vbCrLf & "Select @bancos_int  = count(BANCO) FROM cr_table2_bancos where COMPANY = '" & empresaSql & "' AND USUARIO = '" & usuarioSql & "'" & vbCrLf & "if @bancos_int > 0" & vbCrLf & "	begin" & vbCrLf & "		select COMPANY + BANCO  FROM cr_table2_bancos where COMPANY = '" & empresaSql & "' AND USUARIO = '" & usuarioSql & "' " & vbCrLf & "	end" & vbCrLf & "else" & vbCrLf & "	begin" & vbCrLf & "		select A15.DOCUMENT  " & vbCrLf & "			from cr_table15 A15 " & vbCrLf & "			WHERE A15.COMPANY = '" & empresaSql & "' AND IsNull(A15.ACTIVO, '1') = '1'" & vbCrLf & "	end"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()

            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                Sql3.CommandText = "DELETE from Banco where [Company] = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()

                ' This group updates neither the progress text nor ABLEGAL, so the caption shows
                ' whatever the previous group left.
                While recSet.Read
                    Sql3.Parameters.Clear()
                    Sql3.CommandText = "insert into Banco (Company, DOCUMENT) values(@Company, @DOCUMENT)"
                    Sql3.Parameters.AddWithValue("@Company", empresaPar)
                    Sql3.Parameters.AddWithValue("@DOCUMENT", recSet(0).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()
                    recSet3.Close()
                End While
            End If
            recSet.Close()

        ElseIf campo = "5" Then
            Sql.CommandText = "Select A11.DOCUMENT, A11.DESCR from cr_table11 A11 WHERE A11.COMPANY = '" & empresaSql & "' AND IsNull(A11.ACTIVO, '1') = '1'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            recSet.Close()

        ElseIf campo = "6" Then
            ' Group 6 copies numbering settings from a stored procedure called with company and
            ' user. Column 1 is skipped. num_ini, num_fin, copias and consLocal are passed as raw
            ' values; everything else is passed as text.
            Sql.CommandText = "exec spProcedimiento20TEMP '" & empresaSql & "', '" & usuarioSql & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()

            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                Sql3.CommandText = "DELETE from Consecutivos where [Company] = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()

                recSet3.Close()

                While recSet.Read
                    ABLEGAL.Text = av_265 & recSet(0).ToString
                    Sql3.Parameters.Clear()
                    Sql3.CommandText = "insert into Consecutivos (T_C, Company, num_ini, num_fin, res, copias, IVA, sel, VIGENCIA, texto1, texto2, texto3, titulo, Neifra, consLocal, HAB_CysaRio) values(@T_C, @Company, @num_ini, @num_fin, @res, @copias, @IVA, @sel, @VIGENCIA, @texto1, @texto2, @texto3, @titulo, @Neifra, @consLocal, @HAB_CysaRio)"
                    Sql3.Parameters.AddWithValue("@T_C", recSet(0).ToString)
                    Sql3.Parameters.AddWithValue("@Company", empresaPar)
                    Sql3.Parameters.AddWithValue("@num_ini", recSet(2))
                    Sql3.Parameters.AddWithValue("@num_fin", recSet(3))
                    Sql3.Parameters.AddWithValue("@res", recSet(4).ToString)
                    Sql3.Parameters.AddWithValue("@copias", recSet(5))
                    Sql3.Parameters.AddWithValue("@IVA", recSet(6).ToString)
                    Sql3.Parameters.AddWithValue("@sel", recSet(7).ToString)
                    Sql3.Parameters.AddWithValue("@VIGENCIA", recSet(8).ToString)
                    Sql3.Parameters.AddWithValue("@texto1", recSet(9).ToString)
                    Sql3.Parameters.AddWithValue("@texto2", recSet(10).ToString)
                    Sql3.Parameters.AddWithValue("@texto3", recSet(11).ToString)
                    Sql3.Parameters.AddWithValue("@titulo", recSet(12).ToString)
                    Sql3.Parameters.AddWithValue("@Neifra", recSet(13).ToString)
                    Sql3.Parameters.AddWithValue("@consLocal", recSet(14))
                    Sql3.Parameters.AddWithValue("@HAB_CysaRio", recSet(15).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()

                    recSet3.Close()

                End While

            End If
            recSet.Close()

        ElseIf campo = "7" Then
            ' Group 7 runs three separate phases, each with its own HasRows check. The phases copy
            ' the FACTURAIMP_L form layout, then the three report headers, then their details. The
            ' source uses Select *, so each mapped index depends on the table's column order.
            Sql.CommandText = "Select * from cr_parametro where COMPANY = '" & empresaSql & "' AND FORMULARIO = 'FACTURAIMP_L'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()

            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                ' Removes every local parametro row for the company before inserting only the
                ' FACTURAIMP_L rows. Afterwards the local table holds just that form's rows.
                Sql3.CommandText = "DELETE from parametro where [Company] = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()
                While recSet.Read
                    ' Column 16 is the one inserted as FORMULARIO, so the status shows the form
                    ' name for each row.
                    ABLEGAL.Text = av_265 & recSet(16).ToString
                    Sql3.Parameters.Clear()
                    Sql3.CommandText = "insert into parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [Left], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) values(@CONTROL, @COMPANY, @NOMBRE, @HEIGHT, @Left, @TOP, @WIDTH, @CARACT, @TAMLETRA, @TIPFONT, @ALIGNMENT, @TEXTCOLOR, @BackColor, @TIPDATO, @INDEX_C, @TEXTOHELP, @FORMULARIO)"
                    Sql3.Parameters.AddWithValue("@CONTROL", recSet(0).ToString)
                    Sql3.Parameters.AddWithValue("@COMPANY", empresaPar)
                    Sql3.Parameters.AddWithValue("@NOMBRE", recSet(2).ToString)
                    Sql3.Parameters.AddWithValue("@HEIGHT", recSet(3).ToString)
                    Sql3.Parameters.AddWithValue("@Left", recSet(4).ToString)
                    Sql3.Parameters.AddWithValue("@TOP", recSet(5).ToString)
                    Sql3.Parameters.AddWithValue("@WIDTH", recSet(6).ToString)
                    Sql3.Parameters.AddWithValue("@CARACT", recSet(7).ToString)
                    Sql3.Parameters.AddWithValue("@TAMLETRA", recSet(8).ToString)
                    Sql3.Parameters.AddWithValue("@TIPFONT", recSet(9).ToString)
                    Sql3.Parameters.AddWithValue("@ALIGNMENT", recSet(10).ToString)
                    Sql3.Parameters.AddWithValue("@TEXTCOLOR", recSet(11).ToString)
                    Sql3.Parameters.AddWithValue("@BackColor", recSet(12).ToString)
                    Sql3.Parameters.AddWithValue("@TIPDATO", recSet(13).ToString)
                    Sql3.Parameters.AddWithValue("@INDEX_C", recSet(14))
                    Sql3.Parameters.AddWithValue("@TEXTOHELP", recSet(15).ToString)
                    Sql3.Parameters.AddWithValue("@FORMULARIO", recSet(16).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()
                    recSet3.Close()
                End While
            End If
            ' The reader is closed before Sql runs the next select, because the same command and
            ' connection are reused.
            recSet.Close()
            ' Report names are the company code followed by a fixed suffix; for company "01" they
            ' are 01FACTURAIMP_L, 01FACTURAIMPDET_L and 01FACTURAIMPFIN_L.
            Sql.CommandText = "Select * from cr_parametrorep where COMPANY = '" & empresaSql & "' AND ([NAME] = '" & empresaSql & "FACTURAIMP_L' or [NAME] = '" & empresaSql & "FACTURAIMPDET_L' or [NAME] = '" & empresaSql & "FACTURAIMPFIN_L')"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                Sql3.CommandText = "DELETE from parametrorep where COMPANY = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()
                While recSet.Read
                    ABLEGAL.Text = av_265 & recSet(10).ToString
                    Sql3.Parameters.Clear()
                    Sql3.CommandText = "insert into parametrorep ([NAME], COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) values(@NAME, @COMPANY, @CLASS, @TABLESREPORT, @CRITERIAREPORT, @ORDERBYREPORT, @FILTER1, @FILTER2, @TITTLE, @DBTITTLE, @FILTERDATE, @SUBDETALLE, @ORDEN)"
                    Sql3.Parameters.AddWithValue("@NAME", recSet(0).ToString)
                    Sql3.Parameters.AddWithValue("@COMPANY", empresaPar)
                    Sql3.Parameters.AddWithValue("@CLASS", recSet(2).ToString)
                    Sql3.Parameters.AddWithValue("@TABLESREPORT", recSet(3).ToString)
                    Sql3.Parameters.AddWithValue("@CRITERIAREPORT", recSet(4).ToString)
                    Sql3.Parameters.AddWithValue("@ORDERBYREPORT", recSet(5).ToString)
                    Sql3.Parameters.AddWithValue("@FILTER1", recSet(6).ToString)
                    Sql3.Parameters.AddWithValue("@FILTER2", recSet(7).ToString)
                    Sql3.Parameters.AddWithValue("@TITTLE", recSet(8).ToString)
                    Sql3.Parameters.AddWithValue("@DBTITTLE", recSet(9).ToString)
                    Sql3.Parameters.AddWithValue("@FILTERDATE", recSet(10).ToString)
                    Sql3.Parameters.AddWithValue("@SUBDETALLE", recSet(11).ToString)
                    Sql3.Parameters.AddWithValue("@ORDEN", recSet(12).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()
                    recSet3.Close()
                End While
            End If
            recSet.Close()
            Sql.CommandText = "Select * from cr_parametrorepdet where COMPANY = '" & empresaSql & "' AND ([NAME] = '" & empresaSql & "FACTURAIMP_L' or [NAME] = '" & empresaSql & "FACTURAIMPDET_L' or [NAME] = '" & empresaSql & "FACTURAIMPFIN_L')"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            If recSet.HasRows Then
                Sql3.Parameters.Clear()
                Sql3.CommandText = "DELETE from parametrorepdet where COMPANY = @Company"
                Sql3.Parameters.AddWithValue("@Company", empresaPar)
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader()
                recSet3.Close()
                While recSet.Read
                    ABLEGAL.Text = av_265 & recSet(0).ToString
                    Sql3.Parameters.Clear()
                    Sql3.CommandText = "insert into parametrorepdet ([NAME], COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) values(@NAME, @COMPANY, @ORDER_REPORT, @FIELD_REPORT, @ALIAS_REPORT, @WIDTH_REPORT, @FORMAT_REPORT, @ALIGNMENT_REPORT)"
                    Sql3.Parameters.AddWithValue("@NAME", recSet(0).ToString)
                    Sql3.Parameters.AddWithValue("@COMPANY", empresaPar)
                    Sql3.Parameters.AddWithValue("@ORDER_REPORT", recSet(2).ToString)
                    Sql3.Parameters.AddWithValue("@FIELD_REPORT", recSet(3).ToString)
                    Sql3.Parameters.AddWithValue("@ALIAS_REPORT", recSet(4).ToString)
                    Sql3.Parameters.AddWithValue("@WIDTH_REPORT", recSet(5).ToString)
                    Sql3.Parameters.AddWithValue("@FORMAT_REPORT", recSet(6).ToString)
                    Sql3.Parameters.AddWithValue("@ALIGNMENT_REPORT", recSet(7).ToString)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader()
                    recSet3.Close()
                End While
            End If
            recSet.Close()

        End If
        ' Runs for every campo, so the cursor and caption come back even for groups that found no
        ' rows.
        SINC.Cursor = Cursors.Default
        SINC.Text = titulo
    End Sub
    ''' <summary>
    ''' Resets the server-side sync flags by calling the procedure with '0' and 'W' on the main
    ''' connection. It then closes the reader and tells the user. Both callers run it only after
    ''' every selected group has finished.
    ''' </summary>
    Sub sinc_poner0()
        ''''' actualizar banderas de sincro '''''
        Sql.CommandText = "exec spProcedimiento21_N '" & Replace(codempresa, "'", "''") & "','0','" & Replace(usuario, "'", "''") & "', 'W'"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        recSet.Read()
        recSet.Close()
        MessageBox.Show(av_264, "CysaRio")
    End Sub
    ''' <summary>
    ''' Closing asks for confirmation unless bloquedo_x_fecha is "S". Both paths then close the same
    ''' forms in the same order: the known module forms first, then the remaining open forms, then
    ''' AB last. Answering No sets e.Cancel and keeps the window open.
    ''' </summary>
    Private Sub inicio_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim x As Integer
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        Mensaje = av_79
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = av_80

        If bloquedo_x_fecha = "S" Then

            PEDIDO.Close()
            REPORTES.Close()
            CLIENTE.Close()
            REPORTES.Close()

            Me.Text = ".......DISCONNECTED FROM SERVER..."

            recSet = Nothing
            Me.Cursor = Cursors.WaitCursor

            ' Walks the forms from the highest index down, so closing one form does not shift the
            ' forms still to be visited. Index 0 is never visited.
            For x = Application.OpenForms.Count - 1 To 1 Step -1

                Dim frm = Application.OpenForms.Item(x)
                ' Skips AB and this form: AB is closed after memory cleanup, and this form is
                ' already closing.
                If frm.Name <> "AB" AndAlso frm.Name <> "inicio" Then
                    Me.Text = ".......CLOSING SOFTWARE......" & frm.Text
                    frm.Close()
                End If
            Next

            Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"
            ClearMemory()
            Me.Cursor = Cursors.Default
            AB.Close()
        Else
            Respuesta = MsgBox(Mensaje, Estilo, Título)

            If Respuesta = vbYes Then

                PEDIDO.Close()
                REPORTES.Close()
                CLIENTE.Close()
                REPORTES.Close()

                Me.Text = ".......DISCONNECTED FROM SERVER..."

                recSet = Nothing
                Me.Cursor = Cursors.WaitCursor

                For x = Application.OpenForms.Count - 1 To 1 Step -1

                    Dim frm = Application.OpenForms.Item(x)
                    If frm.Name <> "AB" AndAlso frm.Name <> "inicio" Then
                        Me.Text = ".......CLOSING SOFTWARE......" & frm.Text
                        frm.Close()
                    End If
                Next

                Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"
                ClearMemory()
                Me.Cursor = Cursors.Default
                AB.Close()
            Else
                ' Cancelling here keeps the menu and every other form open.
                e.Cancel = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Every key press is suppressed. The Alt shortcuts compare KeyData exactly, so Ctrl+Alt+1
    ''' matches nothing. Each module shortcut works only while its button is enabled, matching what
    ''' a click would allow.
    ''' </summary>
    Private Sub inicio_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        e.SuppressKeyPress = True
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        If e.KeyData = (Keys.R Or Keys.Alt) And CBTf13.Enabled Then
            mostrarreport()
        ElseIf e.KeyData = (Keys.D1 Or Keys.Alt) And CBTf2.Enabled Then
            mostrarListM()
        ElseIf e.KeyData = (Keys.D2 Or Keys.Alt) And CBTf3.Enabled Then
            mostrarVentas()
        ElseIf e.KeyData = (Keys.D3 Or Keys.Alt) And CBTf4.Enabled Then
            mostrarInven()
        ElseIf e.KeyData = (Keys.D6 Or Keys.Alt) And CBTf5.Enabled And CBTf5.Visible = True Then
            mostrarImporte()
        ElseIf e.KeyData = (Keys.D5 Or Keys.Alt) And CBTf16.Enabled Then
            mostrarPresup()
        ElseIf e.KeyData = (Keys.D4 Or Keys.Alt) And CBTf21.Enabled Then
            mostrarMovCa()
        ElseIf e.KeyData = (Keys.Q Or Keys.Alt) Then
            Me.Close()
        ElseIf e.KeyData = (Keys.S Or Keys.Alt) And ruta_local <> "N" And server_conting = "S" Then
            ' Alt+S forces all seven groups. It asks nothing; an error resets the cursor, closes
            ' the reader and both connections, and is shown in a message box. The global
            ' sinc_server is left as "1111111".
            sinc_server = "1111111"
            Try
                ' Each group runs inside the Try, so an exception in one group skips the later
                ' groups and sinc_poner0.
                conexionppal()
                datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
                datConnection3.Open()
                If Mid(sinc_server, 1, 1) = "1" Then
                    sincronizar("1")
                End If
                If Mid(sinc_server, 2, 1) = "1" Then
                    sincronizar("2")
                End If
                If Mid(sinc_server, 3, 1) = "1" Then
                    sincronizar("3")
                End If
                If Mid(sinc_server, 4, 1) = "1" Then
                    sincronizar("4")
                End If
                If Mid(sinc_server, 5, 1) = "1" Then
                    sincronizar("5")
                End If
                If Mid(sinc_server, 6, 1) = "1" Then
                    sincronizar("6")
                End If
                If Mid(sinc_server, 7, 1) = "1" Then
                    sincronizar("7")
                End If
                If datConnection3.State = ConnectionState.Open Then datConnection3.Close()

                sinc_poner0()
                If datConnection.State = ConnectionState.Open Then datConnection.Close()
            Catch ex As Exception
                SINC.Cursor = Cursors.Default
                If recSet IsNot Nothing AndAlso Not recSet.IsClosed() Then recSet.Close()
                If datConnection.State = ConnectionState.Open Then datConnection.Close()
                If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
                MsgBox("error " & ex.Message)
            End Try
        ElseIf e.KeyData = Keys.F12 And ing_solo_local <> "S" Then
            note_param()
            MsgBox(av_92)
        End If
    End Sub
    ''' <summary>
    ''' Scales the form's controls and fonts to the current form size, using 500 as the base. A form
    ''' 1000 wide and 700 high gives width 1.4 and height 0.98, so a 10pt font becomes 9.8pt. Only
    ''' the height factor is applied to fonts, and font errors are ignored.
    ''' </summary>
    Sub escalar1()
        Dim current2 As New SizeF
        With Me

            current2.Height = 0.7 * MyBase.Height / 500
            current2.Width = 0.7 * MyBase.Width / 500


            Dim ctl As System.Windows.Forms.Control

            ' Loop thru all controls on form
            For Each ctl In MyBase.Controls

                ctl.Scale(current2)

                Try
                    ctl.Font = New Font(ctl.Font.OriginalFontName, ctl.Font.Size * current2.Height, ctl.Font.Style, GraphicsUnit.Point)
                Catch ex As Exception
                End Try
                ' Fonts inside a GroupBox are also resized. Deeper nesting is not walked.
                If TypeOf ctl Is GroupBox Then

                    Dim ctl2 As System.Windows.Forms.Control

                    For Each ctl2 In ctl.Controls

                        ctl2.Scale(current2)

                        Try

                            ctl2.Font = New Font(ctl2.Font.OriginalFontName, ctl2.Font.Size * current2.Height, ctl2.Font.Style, GraphicsUnit.Point)

                        Catch ex As Exception

                        End Try
                    Next
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Each menu button closes the open sub-menus before opening its own, so only one sub-menu
    ''' stays open at a time.
    ''' </summary>
    Private Sub CBTf2_Click(sender As Object, e As EventArgs) Handles CBTf2.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        SubMenu_5.Close()
        mostrarListM()
    End Sub

    Private Sub CBTf3_Click(sender As Object, e As EventArgs) Handles CBTf3.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        SubMenu_5.Close()
        mostrarVentas()
    End Sub
    Private Sub CBTf4_Click(sender As Object, e As EventArgs) Handles CBTf4.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        SubMenu_5.Close()
        mostrarInven()
    End Sub
    Private Sub CBTf7_Click(sender As Object, e As EventArgs) Handles CBTf7.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        SubMenu_5.Close()
        mostrarGc()
    End Sub
    Private Sub CBTf13_Click(sender As Object, e As EventArgs) Handles CBTf13.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        SubMenu_5.Close()
        mostrarreport()
    End Sub
    Private Sub CBTf16_Click(sender As Object, e As EventArgs) Handles CBTf16.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        SubMenu_5.Close()
        mostrarPresup()
    End Sub
    Private Sub CBTf21_Click(sender As Object, e As EventArgs) Handles CBTf21.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        SubMenu_5.Close()
        mostrarMovCa()
    End Sub
    Private Sub CBTf5_Click(sender As Object, e As EventArgs) Handles CBTf5.Click
        SubMenu_1.Close()
        SubMenu_2.Close()
        SubMenu_3.Close()
        SubMenu_4.Close()
        mostrarImporte()
    End Sub

    ''' <summary>
    ''' Writes every cr_parametro row for the company to that company's parameter file, in UTF-8
    ''' without a byte-order mark and replacing the old file. The first line is a fixed header. If
    ''' there are no rows, no file is written and any old file is kept. On error the partial file is
    ''' deleted, and the cursor, caption, reader and connection are restored.
    ''' </summary>
    Private Sub note_param()
        On Error GoTo error1
        titulo = Me.Text
        Dim xField As Integer
        Dim sFile As StreamWriter = Nothing
        Me.Cursor = Cursors.WaitCursor
        Me.Text = av_91
        conexionppal()
        Sql.CommandText = "Select * from [cr_parametro] where COMPANY = '" & Replace(codempresa, "'", "''") & "'"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()

        If recSet.HasRows Then
            Dim utf8 As New UTF8Encoding(False)
            sFile = New StreamWriter("C:\CalvaTo\Parametros" & codempresa & ".txt", False, utf8)
            sFile.WriteLine("BeltaFen_Parametros")
            While recSet.Read
                Dim linea As String = ""
                ' Fields are written in column order, each followed by a comma, so fields A, B and
                ' C give "A,B,C," with a trailing comma.
                For xField = 1 To recSet.FieldCount
                    linea = linea & recSet(xField - 1).ToString & ","
                Next
                sFile.WriteLine(linea)
            End While
            sFile.Close()
            sFile = Nothing

        End If
        recSet.Close()
        ' Closes the main connection when it finishes, so later server work has to open it again.
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
error1:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If sFile IsNot Nothing Then
            sFile.Close()
            File.Delete("C:\CalvaTo\Parametros" & codempresa & ".txt")
        End If
        If Not recSet.IsClosed() Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' PEDIDO serves more than one mode, chosen by nameform. If it is showing another mode, it is
    ''' closed and reopened as GESTION with a new caption; otherwise it is only focused.
    ''' </summary>
    Private Sub mostrarGc()
        If PEDIDO.nameform <> "GESTION" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf7.Text & "  " & empresa
            PEDIDO.nameform = "GESTION"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Closing before Show reopens the sub-menu, rather than only raising a copy that is already
    ''' open.
    ''' </summary>
    Private Sub mostrarInven()
        SubMenu_3.Close()
        SubMenu_3.Show()
        SubMenu_3.Focus()
    End Sub
    Private Sub mostrarImporte()
        SubMenu_5.Close()
        SubMenu_5.Show()
        SubMenu_5.Focus()
    End Sub
    Private Sub mostrarMovCa()
        SubMenu_4.Close()
        SubMenu_4.Show()
        SubMenu_4.Focus()
    End Sub
    Private Sub mostrarVentas()
        SubMenu_2.Close()
        SubMenu_2.Show()
        SubMenu_2.Focus()
    End Sub
    Private Sub mostrarListM()
        SubMenu_1.Close()
        SubMenu_1.Show()
        SubMenu_1.Focus()
    End Sub
    ''' <summary>
    ''' Works like mostrarGc, but for CLIENTE in the PRESUP mode.
    ''' </summary>
    Private Sub mostrarPresup()
        If CLIENTE.nameform <> "PRESUP" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf16.Text & "  " & empresa
            CLIENTE.nameform = "PRESUP"
            CLIENTE.Show()
        Else
            CLIENTE.Focus()
        End If
    End Sub
    ''' <summary>
    ''' REPORTES counts as already open when its caption equals this button's text plus the company
    ''' name; it is then focused and a minimized window is maximized. Nothing happens while CBTf13
    ''' is hidden.
    ''' </summary>
    Private Sub mostrarreport()
        If REPORTES.Text = CBTf13.Text & "  " & empresa And CBTf13.Visible = True Then
            REPORTES.Focus()
            If REPORTES.WindowState = FormWindowState.Minimized Then
                REPORTES.WindowState = FormWindowState.Maximized
            End If
        ElseIf CBTf13.Visible <> False Then
            REPORTES.Text = CBTf13.Text & "  " & empresa
            REPORTES.Show()
        End If
    End Sub
    ''' <summary>
    ''' Opens the link in the default browser through the shell.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Process.Start("http://www.vendor.example")
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Process.Start("https://twitter.com/intent/tweet?screen_name=vendorexample")
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Process.Start("https://www.youtube.com/user/vendorexample")
    End Sub

    ''' <summary>
    ''' Each button uses three images: hover on MouseMove, pressed on MouseDown, and the normal
    ''' image from load on MouseLeave.
    ''' </summary>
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
    Private Sub CBTf13_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf13.MouseMove
        CBTf13.BackgroundImage = My.Resources.Control1010

    End Sub

    Private Sub CBTf13_MouseLeave(sender As Object, e As EventArgs) Handles CBTf13.MouseLeave
        CBTf13.BackgroundImage = My.Resources.Control10100

    End Sub

    Private Sub CBTf13_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf13.MouseDown
        CBTf13.BackgroundImage = My.Resources.Control4

    End Sub
    Private Sub CBTf16_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf16.MouseMove
        CBTf16.BackgroundImage = My.Resources.Control1010

    End Sub

    Private Sub CBTf16_MouseLeave(sender As Object, e As EventArgs) Handles CBTf16.MouseLeave
        CBTf16.BackgroundImage = My.Resources.Control10100

    End Sub

    Private Sub CBTf16_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf16.MouseDown
        CBTf16.BackgroundImage = My.Resources.Control4

    End Sub
    Private Sub CBTf21_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf21.MouseMove
        CBTf21.BackgroundImage = My.Resources.Control1010

    End Sub

    Private Sub CBTf21_MouseLeave(sender As Object, e As EventArgs) Handles CBTf21.MouseLeave
        CBTf21.BackgroundImage = My.Resources.Control10100

    End Sub

    Private Sub CBTf21_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf21.MouseDown
        CBTf21.BackgroundImage = My.Resources.Control4

    End Sub

    ''' <summary>
    ''' Close raises the Closing handler, so the same confirmation applies as for Alt+Q.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Process.Start("https://www.facebook.com/vendorexample/?fref=ts")
    End Sub

    ''' <summary>
    ''' Scrolls the banner one pixel per tick. Once Left passes 850 it jumps to -380, and the step
    ''' after it leaves it at -379.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Label2.Left > 850 Then Label2.Left = -380

        Label2.Left = Label2.Left + 1
    End Sub

    ''' <summary>
    ''' Turns help off. The settings file is rewritten with its first line kept and "false," as the
    ''' second line, which load reads back. The icons are then hidden. If the file is missing, the
    ''' first line is written empty.
    ''' </summary>
    Private Sub PB_on_Click(sender As Object, e As EventArgs) Handles PB_on.Click
        Dim AppImportMusic As String
        If LoadHelp Then
            exists = File.Exists("C:\CalvaTo\CalvaTo.txt")
            If exists Then
                AppImportMusic = LeerDatos("C:\CalvaTo\CalvaTo.txt")
                AppImportMusic = Split(AppImportMusic, vbCrLf, )(0)
            End If
            Dim sFile2 As New StreamWriter("C:\CalvaTo\CalvaTo.txt")
            Dim sMainSetting = AppImportMusic
            Dim sLanguange3 As String = "false,"
            sFile2.WriteLine(sMainSetting)
            sFile2.WriteLine(sLanguange3)
            sFile2.Close()
        End If
        If PB_on.Visible Then
            PB_on.Visible = False
            PB_off.Visible = True
            PB_hlp1.Visible = False
            PB_hlp2.Visible = False
            PB_hlp3.Visible = False
            PB_hlp4.Visible = False
            PB_hlp5.Visible = False
            If CBTf5.Visible = True Then PB_hlp6.Visible = False
            PB_hlp7.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors PB_on_Click: it writes "true," and shows the help icons, and PB_hlp6 is shown only
    ''' while CBTf5 is visible.
    ''' </summary>
    Private Sub PB_off_Click(sender As Object, e As EventArgs) Handles PB_off.Click
        Dim AppImportMusic As String
        If LoadHelp Then
            exists = File.Exists("C:\CalvaTo\CalvaTo.txt")
            If exists Then
                AppImportMusic = LeerDatos("C:\CalvaTo\CalvaTo.txt")
                AppImportMusic = Split(AppImportMusic, vbCrLf, )(0)
            End If
            Dim sFile2 As New StreamWriter("C:\CalvaTo\CalvaTo.txt")
            Dim sMainSetting = AppImportMusic
            Dim sLanguange3 As String = "true,"
            sFile2.WriteLine(sMainSetting)
            sFile2.WriteLine(sLanguange3)
            sFile2.Close()
        End If
        If PB_off.Visible Then
            PB_off.Visible = False
            PB_on.Visible = True
            PB_hlp1.Visible = True
            PB_hlp2.Visible = True
            PB_hlp3.Visible = True
            PB_hlp4.Visible = True
            PB_hlp5.Visible = True
            If CBTf5.Visible = True Then PB_hlp6.Visible = True
            PB_hlp7.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the whole file with each line followed by vbCrLf, whatever line endings the file
    ''' used, so "a" and "b" give "a" &amp; vbCrLf &amp; "b" &amp; vbCrLf. Any read error, such as a
    ''' missing file, returns "".
    ''' </summary>
    Function LeerDatos(path As String) As String
        Dim readDatos As StreamReader = Nothing
        Try
            readDatos = New StreamReader(path)
            Dim line As String
            Dim datos As String = ""
            line = readDatos.ReadLine()
            While line IsNot Nothing
                datos &= line & vbCrLf
                line = readDatos.ReadLine()
            End While
            readDatos.Close()
            readDatos.Dispose()
            Return datos
        Catch
            If readDatos IsNot Nothing Then readDatos.Close()
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Each help icon sets form_help and msg_help before showing SubMenu_6, so those two values are
    ''' in place when it opens.
    ''' </summary>
    Private Sub PB_hlp4_Click(sender As Object, e As EventArgs) Handles PB_hlp4.Click
        form_help = aviso41
        msg_help = av_193
        SubMenu_6.Show()
    End Sub

    Private Sub PB_hlp7_Click(sender As Object, e As EventArgs) Handles PB_hlp7.Click
        form_help = av_13
        msg_help = av_189
        SubMenu_6.Show()
    End Sub

    Private Sub PB_hlp1_Click(sender As Object, e As EventArgs) Handles PB_hlp1.Click
        form_help = aviso38
        msg_help = av_190
        SubMenu_6.Show()
    End Sub

    Private Sub PB_hlp2_Click(sender As Object, e As EventArgs) Handles PB_hlp2.Click
        form_help = aviso39
        msg_help = av_191
        SubMenu_6.Show()
    End Sub

    Private Sub PB_hlp3_Click(sender As Object, e As EventArgs) Handles PB_hlp3.Click
        form_help = aviso40
        msg_help = av_192
        SubMenu_6.Show()
    End Sub

    Private Sub PB_hlp5_Click(sender As Object, e As EventArgs) Handles PB_hlp5.Click
        form_help = av_16
        msg_help = av_194
        SubMenu_6.Show()
    End Sub

    Private Sub PB_hlp6_Click(sender As Object, e As EventArgs) Handles PB_hlp6.Click
        form_help = av_182
        msg_help = av_195
        SubMenu_6.Show()
    End Sub

    ''' <summary>
    ''' The button is visible only when hab_server_local is "S", and the handler checks the flag
    ''' again. It clears from_formulario before opening SINC.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If hab_server_local = "S" Then
            SINC.from_formulario = ""

            SINC.Show()

        End If
    End Sub

    Private Sub CBTf8_Click(sender As Object, e As EventArgs) Handles CBTf8.Click
        AI.Show()
    End Sub
    ''' <summary>
    ''' Stores where in PictureBox5 the mouse was pressed and starts the drag.
    ''' </summary>
    Private Sub PictureBox5_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseDown
        px = e.X
        py = e.Y
        mover = True
    End Sub
    Private Sub PictureBox5_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseUp
        mover = False
    End Sub
    Private Sub PictureBox5_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseMove
        ' PointToScreen adds the client origin. If that origin equals Location, the new position
        ' is the mouse position minus the press offset: a mouse at (500,300) with a press at
        ' (20,10) puts the window at (480,290).
        If mover Then Me.Location = Me.PointToScreen(New System.Drawing.Point(Control.MousePosition.X - Me.Location.X - px, Control.MousePosition.Y - Me.Location.Y - py))
    End Sub
End Class
