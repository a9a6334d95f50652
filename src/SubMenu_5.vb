' Imports rows from a user-chosen CSV file into database tables, with one of five buttons or Alt
' shortcuts choosing the kind of data. Each button passes its caption to validardatosYguardar,
' which shows a file dialog titled with it and rejects the file if Buscar finds a listed keyword
' in any line. Otherwise the caption picks one of five Guardar importers. Each importer skips the
' header line, splits rows on commas or semicolons, turns decimal commas into dots through
' comprobarComas and the shared field valor, and writes through the shared Sql command on
' datConnection, which conexionppal opens and the importer closes. Option Compare Text makes the
' caption and empty-field comparisons case-insensitive.
Option Compare Text
Imports System.IO

Public Class SubMenu_5
    ''' <summary>
    ''' valor is scratch storage shared with comprobarComas, which writes its converted text here.
    ''' Each importer clears it at the start of every row before copying it into a field.
    ''' </summary>
    Public numFactura, valor As String
    ''' <summary>
    ''' Set by GuardarClientes to the same fixed date before every client insert.
    ''' </summary>
    Public date_birthday As Date
    Public exists As Boolean

    ''' <summary>
    ''' Handles both Resize and Load, so the rounded outline is applied once at start and again
    ''' after every size change.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize, MyBase.Load
        RoundShapeMod.RoundShape(Me, 20.0F)

    End Sub

    ''' <summary>
    ''' Each button's text is set to the same av_ string that its Click handler later passes to
    ''' validardatosYguardar. That string becomes the dialog title and selects the importer, so the
    ''' caption and the import stay paired.
    ''' </summary>
    Private Sub inicio_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        CBTf7.Text = av_205
        CBTf6.Text = av_214
        CBTf11.Text = av_204 'FACTURACIÓN
        CBTf12.Text = av_203
        CBTf5.Text = av_217

        'ESTILO BOTONES****************************
        CBTf5.BackgroundImage = My.Resources.Control10100
        CBTf6.BackgroundImage = My.Resources.Control10100
        CBTf7.BackgroundImage = My.Resources.Control10100
        CBTf11.BackgroundImage = My.Resources.Control10100
        CBTf12.BackgroundImage = My.Resources.Control10100

        ToolTip1.SetToolTip(CBTf5, av_35)
        ToolTip1.SetToolTip(CBTf6, av_34)
        ToolTip1.SetToolTip(CBTf7, av_33)
        ToolTip1.SetToolTip(CBTf11, av_32)
        ToolTip1.SetToolTip(CBTf12, av_31)

    End Sub

    ''' <summary>
    ''' Keys.LButton, RButton and MButton are 1, 2 and 4, and ShiftKey|Space is 16|32 = 48. So the
    ''' combinations below are 49 to 52, the codes of the digit keys 1 to 4, and each test matches
    ''' Alt plus one digit.
    ''' </summary>
    Private Sub inicio_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown


        ' Set before any test, so every key reaching this handler is suppressed, not only the
        ' shortcuts.
        e.SuppressKeyPress = True

        ' Alt+1 (1|16|32 = 49 = Keys.D1) runs only while CBTf11 is enabled, and it imports with
        ' the av_203 caption.
        If e.KeyData = (Keys.LButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf11.Enabled Then
            validardatosYguardar(av_203)

        ElseIf e.KeyData = (Keys.RButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf12.Enabled Then
            validardatosYguardar(av_204)

        ElseIf e.KeyData = (Keys.LButton Or Keys.RButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf7.Enabled Then
            validardatosYguardar(av_205)

        ElseIf e.KeyData = (Keys.MButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf6.Enabled Then

        ElseIf e.KeyData = (Keys.Q Or Keys.Alt) Then 'alt+q

            Me.Close() 'cierra la pagina  

        End If

    End Sub

    Private Sub CBTf11_Click(sender As Object, e As EventArgs)


    End Sub
    ''' <summary>
    ''' Lets the user pick a CSV file, checks its lines with Buscar, then runs the importer whose
    ''' caption equals aviso and reports the importer's result in a message box. If aviso matches
    ''' none of the five captions, the file is opened and closed and nothing is imported.
    ''' </summary>
    Public Function validardatosYguardar(aviso As String) As Boolean
        Dim stream As Stream = Nothing

        Dim OFDMovimientos As New OpenFileDialog

        OFDMovimientos.InitialDirectory = "c:\"
        OFDMovimientos.Filter = "csv files (*.csv)|*.csv"
        OFDMovimientos.Title = aviso
        OFDMovimientos.FilterIndex = 2
        OFDMovimientos.RestoreDirectory = True


        ' Nothing happens if the dialog is cancelled.
        If OFDMovimientos.ShowDialog() = DialogResult.OK Then

            Try
                ' The stream only proves the file can be opened. The importers reopen the file by
                ' name with their own StreamReader.
                stream = OFDMovimientos.OpenFile()

                If (stream IsNot Nothing) Then

                    Dim filename As String
                    filename = OFDMovimientos.FileName


                    ' Any forbidden keyword anywhere in the file, including the header line,
                    ' blocks the whole import before anything is written.
                    If Buscar(filename) Then
                        MsgBox(av_154)


                    ElseIf aviso = av_205 Then

                        ' Under Option Compare Text these equality tests ignore case, and they are
                        ' tried in order, so the first matching caption wins.
                        If GuardarFacturacion(filename) Then ' av_205 = facturacion
                            MsgBox(av_165, MsgBoxStyle.Information)

                        Else
                            MsgBox(av_166, MsgBoxStyle.Critical)
                        End If
                    ElseIf aviso = av_217 Then

                        If GuardarCompras(filename) Then ' av_217 = compras
                            MsgBox(av_218, MsgBoxStyle.Information)

                        Else
                            MsgBox(av_219, MsgBoxStyle.Critical)
                        End If
                    ElseIf aviso = av_203 Then

                        If GuardarClientes(filename) Then
                            MsgBox(av_167, MsgBoxStyle.Information)
                        Else
                            MsgBox(av_168, MsgBoxStyle.Critical)
                        End If

                    ElseIf aviso = av_214 Then ' av_214 = kardex.

                        If GuardarPtos(filename) Then
                            MsgBox(av_215, MsgBoxStyle.Information)
                        Else
                            MsgBox(av_216, MsgBoxStyle.Critical)
                        End If

                    ElseIf aviso = av_204 Then


                        If GuardarProveedores(filename) Then

                            MsgBox(av_169, MsgBoxStyle.Information)
                        Else
                            MsgBox(av_170, MsgBoxStyle.Critical)
                        End If

                    End If
                End If

            Catch Ex As Exception
                ' Exceptions from inside an importer also land here, such as a row with more
                ' fields than its array holds, an unparsable date or a database error. Rows
                ' inserted before the failing one stay written, since no transaction is used in
                ' this code.
                MessageBox.Show("Cannot read file from disk. Original error: " & Ex.Message)
            Finally
                ' Check this again, since we need to make sure we didn't throw an exception on open.
                If (stream IsNot Nothing) Then
                    ' Runs on success and on failure; the null check covers an exception thrown by
                    ' OpenFile itself.
                    stream.Close()
                End If
            End Try
        End If
    End Function
    ''' <summary>
    ''' Scans the file line by line and returns True at the first line containing any of the five
    ''' keyword values. It returns False after the last line, or when the file does not exist,
    ''' because the function result is then left at its default.
    ''' </summary>
    Private Function Buscar(filename As String) As Boolean

        Dim archivo As String
        archivo = filename

        If File.Exists(archivo) Then

            Dim objReader As New StreamReader(archivo)

            Do
                Dim variable As String

                variable = objReader.ReadLine()

                If variable Is Nothing Then
                    Exit Do
                End If

                ' String.Contains is an ordinal, case-sensitive match that Option Compare Text
                ' does not affect, so each line is upper-cased first and is then compared against
                ' the keyword values as they stand.
                If UCase(variable).Contains(delete) Or UCase(variable).Contains(update_1) Or UCase(variable).Contains(back) Or UCase(variable).Contains(truncate_1) Or UCase(variable).Contains(replace_1) Then
                    Return True
                Else

                    Buscar = False
                End If

            Loop

        End If

    End Function

    ''' <summary>
    ''' A missing value (Nothing) is sent as an empty string. Array slots past the last field of a
    ''' short row are Nothing, so absent columns reach the database as "".
    ''' </summary>
    Private Sub AgregarParametro(nombre As String, dato As String)
        Sql.Parameters.AddWithValue(nombre, If(dato, ""))
    End Sub


    ''' <summary>
    ''' Imports purchases. A row whose fields 0, 3, 4, 5 and 7 are all filled first inserts a
    ''' cr_table16 header. Every row with fields 8 to 11 filled then inserts a cr_table16det detail
    ''' line under the newest cr_table16 document of the company. Returns True once at least one
    ''' detail line was written; otherwise it returns False.
    ''' </summary>
    Private Function GuardarCompras(filename As String) As Boolean
        Dim strrArchivo As String
        Dim strPrimerBuffer As Boolean

        strrArchivo = filename

        ' When the file is missing, conexionppal is not called and the function returns False.
        If File.Exists(strrArchivo) Then
            conexionppal()
            Dim objReader As New StreamReader(strrArchivo)

            Do
                Dim strBuffer As String

                strBuffer = objReader.ReadLine()

                ' The first line read is treated as a header and discarded; an empty file ends at
                ' the next read, which returns Nothing.
                If strPrimerBuffer = False Then
                    strPrimerBuffer = True
                Else
                    If strBuffer Is Nothing Then
                        Exit Do
                    End If

                    ' Both splits are computed and the one with more parts is used; on a tie the
                    ' semicolon split wins. For example, "1,5;2;3" gives 2 comma parts and 3
                    ' semicolon parts, so the semicolon parts are used.
                    Dim arrCoincidencias() As String = strBuffer.Split(New Char() {","c})
                    Dim arrCoincidencias2() As String = strBuffer.Split(New Char() {";"c})

                    Dim variable, unidades As String
                    ' Chars(15) has 16 slots, 0 to 15. A row with more than 16 fields raises
                    ' IndexOutOfRangeException inside the loop, which stops the import and is
                    ' reported by validardatosYguardar.
                    Dim Chars(15) As String
                    Dim num As Integer = 0

                    valor = ""
                    For Each variable In If(arrCoincidencias.Length > arrCoincidencias2.Length, arrCoincidencias, arrCoincidencias2)
                        Chars(num) = variable

                        num = num + 1
                    Next

                    ' A slot that is Nothing equals "" in VB string comparison, so a row too short
                    ' to reach field 11 is skipped entirely.
                    If Chars(8) <> "" And Chars(9) <> "" And Chars(10) <> "" And Chars(11) <> "" Then
                        If Chars(0) <> "" And Chars(7) <> "" And Chars(3) <> "" And Chars(4) <> "" And Chars(5) <> "" Then


                            ' CDate parses with the current culture and the result is written as
                            ' yyyy-MM-dd. Text that is not a date throws and stops the import.
                            unidades = Format(CDate(Chars(7)), "yyyy-MM-dd")

                            ' Monetary fields with a decimal comma are replaced by the dot form
                            ' left in valor, for example "12,5" becomes "12.5".
                            If comprobarComas(Chars(0)) Then
                                Chars(0) = valor
                            End If

                            If comprobarComas(Chars(3)) Then
                                Chars(3) = valor
                            End If

                            If comprobarComas(Chars(4)) Then
                                Chars(4) = valor
                            End If

                            If comprobarComas(Chars(5)) Then
                                Chars(5) = valor

                            End If

                            ' DOC_COMP is the highest purchase number for this company with type
                            ' 'C' plus one, so the first purchase gets 1.
                            Sql.CommandText = "insert into [cr_table16] (DOC_COMP, COMPANY, VALOR1, VALOR2, PROVEEDOR, BANK, FORMA_PAGO, [OBSERV], VAL_1, VAL_2, VAL_3, VAL_TOTAL, FECHA_M, FACTURA, USUARIO, TIPO) values((Select IsNull(Max(DOC_COMP),0)+1 as total from [cr_table16] Where COMPANY = @emp and tipo = 'C'), @emp,0,0, @proveedor, '0', '0', @observ, @val1, @val2, @val3, @total, @fecha, @factura, @usuario, 'C' )"
                            Sql.Parameters.Clear()
                            ' All parameters are bound as strings, so the numeric columns depend
                            ' on SQL Server converting the text. Dot decimals convert where comma
                            ' decimals would not.
                            AgregarParametro("@emp", codempresa)
                            AgregarParametro("@proveedor", Chars(8))
                            AgregarParametro("@observ", Chars(1))
                            AgregarParametro("@val1", Chars(3))
                            AgregarParametro("@val2", Chars(4))
                            AgregarParametro("@val3", Chars(5))
                            AgregarParametro("@total", Chars(0))
                            AgregarParametro("@fecha", unidades)
                            AgregarParametro("@factura", Chars(6))
                            AgregarParametro("@usuario", usuario)
                            Sql.Connection = datConnection
                            ' ExecuteReader is used for the insert, and the reader is closed right
                            ' away so the shared Sql command and connection can run the next
                            ' statement.
                            recSet = Sql.ExecuteReader()
                            Sql.Parameters.Clear()
                            recSet.Close()

                        End If
                        ' valor is emptied after each use so a stale value from the header fields
                        ' cannot leak into the next conversion.
                        If comprobarComas(Chars(11)) Then
                            Chars(11) = valor
                            valor = ""

                        End If


                        If comprobarComas(Chars(10)) Then
                            Chars(10) = valor
                            valor = ""

                        End If


                        Dim concatenar As String
                        ' The detail goes under the highest DOCUMENT value that this company has
                        ' in cr_table16 at that moment, including a header inserted by an earlier
                        ' row of the same file. A row without header fields therefore attaches its
                        ' detail to the most recent header.
                        concatenar = " (SELECT TOP(1) DOCUMENT FROM [cr_table16] WHERE COMPANY = @emp ORDER BY DOCUMENT DESC)"
                        'Etiqueta Detalle del producto
                        Sql.CommandText = "insert into [cr_table16det] (DOCUMENT, COMPANY, PTO, CANT, PRECIO, VALOR3) values(" & concatenar & ", @emp, @pto, @cant, @precio, 0)"
                        Sql.Parameters.Clear()
                        AgregarParametro("@emp", codempresa)
                        AgregarParametro("@pto", Chars(9))
                        AgregarParametro("@cant", Chars(10))
                        AgregarParametro("@precio", Chars(11))
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader()
                        Sql.Parameters.Clear()
                        recSet.Close()



                        ' Stays True for the rest of the file once set; rows skipped later do not
                        ' reset it.
                        GuardarCompras = True
                    End If
                End If
            Loop

        Else

            ' The connection is not opened on this path, so the close check below finds it in
            ' whatever state it already had.
            GuardarCompras = False

        End If

        ' Closed only if open, so it is safe after both the file-missing path and a normal end of
        ' file.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
    End Function


    ''' <summary>
    ''' Imports invoices with the same row layout rules as GuardarCompras. A row with fields 0, 3,
    ''' 4, 5 and 7 filled inserts a cr_table7 header, and every row with fields 8 to 11 filled
    ''' inserts a cr_table7det line under the newest cr_table7 document of the company. Returns True
    ''' once a detail line was written.
    ''' </summary>
    Private Function GuardarFacturacion(filename As String) As Boolean
        Dim strrArchivo As String
        Dim strPrimerBuffer As Boolean

        strrArchivo = filename

        If File.Exists(strrArchivo) Then
            conexionppal()
            Dim objReader As New StreamReader(strrArchivo)

            Do
                Dim strBuffer As String

                strBuffer = objReader.ReadLine()

                If strPrimerBuffer = False Then
                    strPrimerBuffer = True
                Else
                    If strBuffer Is Nothing Then
                        Exit Do
                    End If

                    Dim arrCoincidencias() As String = strBuffer.Split(New Char() {","c})
                    Dim arrCoincidencias2() As String = strBuffer.Split(New Char() {";"c})

                    Dim variable, fechaHora, cod, unidades As String

                    Dim Chars(15) As String
                    Dim num As Integer = 0

                    valor = ""
                    For Each variable In If(arrCoincidencias.Length > arrCoincidencias2.Length, arrCoincidencias, arrCoincidencias2)
                        Chars(num) = variable

                        num = num + 1
                    Next

                    If Chars(8) <> "" And Chars(9) <> "" And Chars(10) <> "" And Chars(11) <> "" Then
                        ' These fields make the row an invoice header; without them only the
                        ' detail insert below runs.
                        If Chars(0) <> "" And Chars(7) <> "" And Chars(3) <> "" And Chars(4) <> "" And Chars(5) <> "" Then


                            ' The parsed date is used for both the NOW and FECHA_FRA columns.
                            fechaHora = Format(CDate(Chars(7)), "yyyy-MM-dd")

                            If comprobarComas(Chars(0)) Then
                                Chars(0) = valor
                            End If

                            If comprobarComas(Chars(3)) Then
                                Chars(3) = valor
                            End If

                            If comprobarComas(Chars(4)) Then
                                Chars(4) = valor
                            End If

                            If comprobarComas(Chars(5)) Then
                                Chars(5) = valor
                            End If


                            '*******Etiqueta Cabecera factura
                            cod = Mid(usuario, 1, 2)
                            ' DOC_COMP counts separately for each company and TIP_CONS (field 6),
                            ' so each type starts at 1. VENDEDOR gets the first two characters of
                            ' usuario, or the whole value when it is shorter.
                            Sql.CommandText = "insert into [cr_table7] (DOC_COMP, NOW, COMPANY, TOTAL_FACT, [OBSERV], IMP, VENDEDOR, FORMA_PAGO, CAMPO1, CAMPO2, VALT1, VALT2, VALT3, VALT4, VALT5, TIP_CONS, CLIENTE, FECHA_FRA) values((Select IsNull(Max(DOC_COMP),0)+1 as total from [cr_table7] Where COMPANY = @emp AND TIP_CONS = @tipcons), @fecha, @emp, @total, @observ, 'S', @vendedor, @formapago, '0', '', @valt1, 0, 0, @valt4, @valt5, @tipcons, @cliente, @fecha)"
                            Sql.Parameters.Clear()
                            AgregarParametro("@emp", codempresa)
                            AgregarParametro("@tipcons", Chars(6))
                            AgregarParametro("@fecha", fechaHora)
                            AgregarParametro("@total", Chars(0))
                            AgregarParametro("@observ", Chars(1))
                            AgregarParametro("@vendedor", cod)
                            AgregarParametro("@formapago", Chars(2))
                            AgregarParametro("@valt1", Chars(3))
                            AgregarParametro("@valt4", Chars(4))
                            AgregarParametro("@valt5", Chars(5))
                            AgregarParametro("@cliente", Chars(8))
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader()
                            Sql.Parameters.Clear()
                            recSet.Close()
                        End If

                        ' A missing or empty field 12 is sent as "".
                        If Chars(12) <> "" Then
                            unidades = Chars(12)

                        Else
                            unidades = ""
                        End If

                        If comprobarComas(Chars(11)) Then
                            Chars(11) = valor
                            valor = ""

                        End If


                        If comprobarComas(Chars(10)) Then
                            Chars(10) = valor
                            valor = ""

                        End If

                        '*******Etiqueta Detalle del producto
                        Dim concatenar As String
                        ' Links the detail to the highest DOCUMENT for this company in cr_table7,
                        ' which after a header row is the header just inserted if no other insert
                        ' came in between.
                        concatenar = " SELECT TOP(1) DOCUMENT FROM [cr_table7] WHERE COMPANY = @emp ORDER BY DOCUMENT DESC"

                        Sql.CommandText = "insert into [cr_table7det] (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA) values((" & concatenar & "), @emp, @apto, @pto, @valor1, 0, 0, 0, 0, 0, @valor7, '', @dato2, getdate())"
                        Sql.Parameters.Clear()
                        AgregarParametro("@emp", codempresa)
                        AgregarParametro("@apto", Chars(8))
                        ' The product code is prefixed with the company code, for example company
                        ' "01" and field "A5" give "01A5".
                        AgregarParametro("@pto", codempresa & Chars(9))
                        AgregarParametro("@valor1", Chars(11))
                        AgregarParametro("@valor7", Chars(10))
                        AgregarParametro("@dato2", unidades)
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader()
                        Sql.Parameters.Clear()
                        recSet.Close()
                        ' Only reached when fields 8 to 11 are filled, so a header-only row never
                        ' marks the import as successful.
                        GuardarFacturacion = True

                    End If

                End If


            Loop

        Else

            GuardarFacturacion = False

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
    End Function


    ''' <summary>
    ''' Imports product (kardex) rows. Each row with fields 0, 2 and 3 filled is passed to the
    ''' stored procedure spProcedimiento106 together with the company code. Returns True once any
    ''' row was sent.
    ''' </summary>
    Private Function GuardarPtos(filename As String) As Boolean
        Dim strrArchivo As String
        Dim strPrimerBuffer As Boolean

        strrArchivo = filename

        If File.Exists(strrArchivo) Then
            conexionppal()
            Dim objReader As New StreamReader(strrArchivo)

            Do
                Dim strBuffer As String

                strBuffer = objReader.ReadLine()

                If strPrimerBuffer = False Then
                    strPrimerBuffer = True
                Else
                    If strBuffer Is Nothing Then
                        Exit Do
                    End If

                    Dim arrCoincidencias() As String = strBuffer.Split(New Char() {","c})
                    Dim arrCoincidencias2() As String = strBuffer.Split(New Char() {";"c})

                    Dim variable As String
                    ' Chars(20) allows up to 21 fields per row before an index error stops the
                    ' import.
                    Dim Chars(20) As String
                    Dim num As Integer = 0

                    valor = ""
                    For Each variable In If(arrCoincidencias.Length > arrCoincidencias2.Length, arrCoincidencias, arrCoincidencias2)


                        Chars(num) = variable

                        num = num + 1
                    Next

                    ' Rows missing any of fields 0, 2 or 3 are skipped without notice.
                    If Chars(0) <> "" And Chars(2) <> "" And Chars(3) <> "" Then

                        ' An empty field becomes "0" through the implicit integer-to-string
                        ' conversion; otherwise a decimal comma becomes a dot.
                        If Chars(7) = "" Then
                            Chars(7) = 0

                        ElseIf comprobarComas(Chars(7)) Then
                            Chars(7) = valor
                        End If

                        If Chars(9) = "" Then
                            Chars(9) = 0

                        ElseIf comprobarComas(Chars(9)) Then
                            Chars(9) = valor
                        End If
                        ' The procedure receives its arguments by position, with field 6 before a
                        ' literal '1' and field 1 after field 2. Changing the order of this text
                        ' changes which value each procedure parameter gets.
                        Sql.CommandText = "exec [spProcedimiento106] @emp, @c0, @c6, '1', @c2, @c1, @c3, @c4, @c5, @c7, @c8, @c9 "
                        Sql.Parameters.Clear()
                        AgregarParametro("@emp", codempresa)
                        AgregarParametro("@c0", Chars(0))
                        AgregarParametro("@c6", Chars(6))
                        AgregarParametro("@c2", Chars(2))
                        AgregarParametro("@c1", Chars(1))
                        AgregarParametro("@c3", Chars(3))
                        AgregarParametro("@c4", Chars(4))
                        AgregarParametro("@c5", Chars(5))
                        AgregarParametro("@c7", Chars(7))
                        AgregarParametro("@c8", Chars(8))
                        AgregarParametro("@c9", Chars(9))
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader()
                        recSet.Close()
                        Sql.Parameters.Clear()

                        GuardarPtos = True

                    End If

                End If

            Loop

        Else

            GuardarPtos = False

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
    End Function

    ''' <summary>
    ''' Imports clients. Each row with fields 0, 1, 2 and 7 filled inserts one cr_table2 record and
    ''' one matching cr_table2pd record, numbered from the company's highest numeric APTO. Returns
    ''' True once any row was stored.
    ''' </summary>
    Private Function GuardarClientes(filename As String) As Boolean

        Dim strrArchivo As String
        Dim strPrimerBuffer As Boolean

        strrArchivo = filename

        If File.Exists(strrArchivo) Then
            conexionppal()
            Dim objReader As New StreamReader(strrArchivo)

            Do
                Dim strBuffer As String

                strBuffer = objReader.ReadLine()


                If strPrimerBuffer = False Then
                    strPrimerBuffer = True
                Else
                    If strBuffer Is Nothing Then
                        Exit Do
                    End If

                    Dim arrCoincidencias() As String = strBuffer.Split(New Char() {","c})
                    Dim arrCoincidencias2() As String = strBuffer.Split(New Char() {";"c})

                    Dim variable As String
                    Dim Chars(20) As String
                    Dim num As Integer = 0



                    valor = ""

                    For Each variable In If(arrCoincidencias.Length > arrCoincidencias2.Length, arrCoincidencias, arrCoincidencias2)

                        Chars(num) = variable

                        num = num + 1
                    Next


                    ' A client row needs fields 0, 1, 2 and 7; any other row is skipped.
                    If Chars(0) <> "" And Chars(1) <> "" And Chars(2) <> "" And Chars(7) <> "" Then



                        If Chars(10) = "" Then
                            Chars(10) = 0

                        ElseIf comprobarComas(Chars(10)) Then
                            Chars(10) = valor

                        End If

                        ' Every imported client gets this same birth date, since no CSV field
                        ' feeds it.
                        date_birthday = CDate("1910-01-01")

                        ' The city code is left-padded to five digits when it has three or four
                        ' characters, for example "123" becomes "00123" and "4567" becomes
                        ' "04567"; other lengths pass unchanged.
                        If (Chars(7).Length = 4) Then
                            Chars(7) = "0" & Chars(7)

                        ElseIf (Chars(7).Length = 3) Then
                            Chars(7) = "00" & Chars(7)

                        End If

                        Dim consecutivo As String
                        consecutivo = "CAST((Select IsNull(Max(cast(APTO as integer)),0)from [cr_table2] Where COMPANY = '" & codempresa & "') AS VARCHAR)"

                        ' APTO is the company's highest APTO cast to integer plus one, and
                        ' DOCUMENT is the company code, an underscore and that same number. If the
                        ' highest APTO is 41, the new client gets APTO "42" and DOCUMENT
                        ' "<company>_42". The cast requires every APTO of the company to be
                        ' numeric text.
                        Sql.CommandText = "insert into cr_table2 (DOCUMENT, MAIL, PASSW, NAME, APTO, COMPANY, PHONE1, PHONE2, TIPO, CUOTA, LASTTIME, PARK, ENV_MAIL, IMPRM, FECHA_NAC, ADRESS2, CODE_CITY, DAYS_PAYMENT, MUNICIPIO) values(@emp + '_' + CAST((Select IsNull(Max(cast(APTO as integer)),0)+1 from [cr_table2] Where COMPANY = @emp) AS VARCHAR), @mail, @passw, @name, CAST((Select IsNull(Max(cast(APTO as integer)),0)+1 from [cr_table2] Where COMPANY = @emp) AS VARCHAR), @emp, @phone1, @phone2, @tipo, '0', getdate(), @park, @envmail ,'N', @fechanac, @adress2, @city, @days, @municipio)"
                        Sql.Parameters.Clear()
                        AgregarParametro("@emp", codempresa)
                        AgregarParametro("@mail", Chars(8))
                        AgregarParametro("@passw", Chars(0))
                        AgregarParametro("@name", Chars(1))
                        AgregarParametro("@phone1", Chars(5))
                        AgregarParametro("@phone2", Chars(6))
                        AgregarParametro("@tipo", Chars(2))
                        AgregarParametro("@park", Chars(10))
                        AgregarParametro("@envmail", Chars(3))
                        AgregarParametro("@fechanac", Format(date_birthday, "yyyy/MM/dd"))
                        AgregarParametro("@adress2", Chars(4))
                        AgregarParametro("@city", Chars(7))
                        AgregarParametro("@days", Chars(9))
                        AgregarParametro("@municipio", Chars(11))
                        Sql.Connection = datConnection


                        recSet = Sql.ExecuteReader()


                        recSet.Close()

                        ' Uses Max without +1, so it has to run after the cr_table2 insert to pick
                        ' up the APTO just written and build the same DOCUMENT, "<company>_42" in
                        ' the example above.
                        Sql.CommandText = "insert into [cr_table2pd] (DOCUMENT, COMPANY, CODE_CITY, TEL1, TEL2, ADRESS, OBSERV) values(@emp + '_' + CAST((Select IsNull(Max(cast(APTO as integer)),0) from [cr_table2] Where COMPANY = @emp) AS VARCHAR), @emp, @city, @tel1, @tel2, @adress, 'N')"
                        Sql.Parameters.Clear()
                        AgregarParametro("@emp", codempresa)
                        AgregarParametro("@city", Chars(7))
                        AgregarParametro("@tel1", Chars(5))
                        AgregarParametro("@tel2", Chars(6))
                        AgregarParametro("@adress", Chars(4))
                        Sql.Connection = datConnection


                        recSet = Sql.ExecuteReader()
                        recSet.Close()
                        Sql.Parameters.Clear()

                        GuardarClientes = True

                    End If
                End If

            Loop

        Else

            GuardarClientes = False

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

    End Function


    ''' <summary>
    ''' Imports suppliers. Each row with fields 0 and 1 filled inserts one cr_table12 record.
    ''' Returns True once any row was stored.
    ''' </summary>
    Private Function GuardarProveedores(filename As String) As Boolean

        Dim strrArchivo As String
        Dim strPrimerBuffer As Boolean

        strrArchivo = filename

        If File.Exists(strrArchivo) Then
            conexionppal()
            Dim objReader As New StreamReader(strrArchivo)

            Do
                Dim strBuffer As String

                strBuffer = objReader.ReadLine()


                If strPrimerBuffer = False Then
                    strPrimerBuffer = True
                Else
                    If strBuffer Is Nothing Then
                        Exit Do
                    End If

                    Dim arrCoincidencias() As String = strBuffer.Split(New Char() {","c})
                    Dim arrCoincidencias2() As String = strBuffer.Split(New Char() {";"c})

                    Dim variable As String
                    Dim Chars(15) As String
                    Dim num As Integer = 0

                    valor = ""
                    For Each variable In If(arrCoincidencias.Length > arrCoincidencias2.Length, arrCoincidencias, arrCoincidencias2)

                        Chars(num) = variable

                        num = num + 1
                    Next


                    ' Only the document and name fields are required; the other columns may be
                    ' empty and are then sent as "".
                    If Chars(0) <> "" And Chars(1) <> "" Then

                        ' DOCUMENT joins the company code and field 0 with no separator, for
                        ' example "01" and "900" give "01900". The SQL text literal spans two
                        ' source lines.
                        Sql.CommandText = "insert into cr_table12 (DOCUMENT, NAME, MAIL, COMPANY, PHONE1, PHONE2, TIPO, VALOR1, VALOR2, OBSERV) values(@emp +  @doc, @name, @mail,
                        @emp, @phone1, @phone2, 'N', 0, 0, @observ)"
                        Sql.Parameters.Clear()
                        AgregarParametro("@emp", codempresa)
                        AgregarParametro("@doc", Chars(0))
                        AgregarParametro("@name", Chars(1))
                        AgregarParametro("@mail", Chars(5))
                        AgregarParametro("@phone1", Chars(3))
                        AgregarParametro("@phone2", Chars(4))
                        AgregarParametro("@observ", Chars(2))
                        Sql.Connection = datConnection


                        recSet = Sql.ExecuteReader()
                        recSet.Close()
                        Sql.Parameters.Clear()

                        GuardarProveedores = True

                    End If
                End If

            Loop

        Else

            GuardarProveedores = False

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

    End Function

    ''' <summary>
    ''' Replaces the first comma with a dot and drops any later commas. "12,5" becomes "12.5", and
    ''' "1,234,56" is built as "1." then "1.234" then "1.23456". The result goes into valor and True
    ''' is returned; text without a comma returns False and leaves valor unchanged.
    ''' </summary>
    Function comprobarComas(ByVal cadena As String) As Boolean
        Dim var As String
        Dim num As Integer

        If UCase(cadena).Contains(",") Then
            Dim arrCoincidencias() As String = cadena.Split(New Char() {","c})
            num = 0

            For Each var In arrCoincidencias
                num = num + 1
                If num = 1 Then

                    cadena = var
                    cadena = cadena & "."
                Else
                    cadena = cadena & var
                End If
            Next

            ' The converted text is handed back only through the shared field, so callers must
            ' read valor right after a True result, before the next call overwrites it.
            valor = cadena

            Return True
        Else
            Return False
        End If


    End Function
    Private Sub CBTf9_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub CBTf12_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs)

    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click

    End Sub

    ''' <summary>
    ''' Each button uses three images: Control1010 while the pointer is over it, Control10100 at
    ''' rest and Control4 while pressed.
    ''' </summary>
    Private Sub CBTf6_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseMove

        CBTf6.BackgroundImage = My.Resources.Control1010 'Cambia la imagen y levanta el botón
    End Sub
    Private Sub CBTf5_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf5.MouseMove

        CBTf5.BackgroundImage = My.Resources.Control1010 'Cambia la imagen y levanta el botón
    End Sub

    ''' <summary>
    ''' Restores the resting image that inicio_Load also sets.
    ''' </summary>
    Private Sub CBTf6_MouseLeave(sender As Object, e As EventArgs) Handles CBTf6.MouseLeave
        CBTf6.BackgroundImage = My.Resources.Control10100 'Regresa al estado original del botón
    End Sub

    Private Sub CBTf5_MouseLeave(sender As Object, e As EventArgs) Handles CBTf5.MouseLeave
        CBTf5.BackgroundImage = My.Resources.Control10100 'Regresa al estado original del botón
    End Sub

    ''' <summary>
    ''' Shows the pressed image; the next MouseMove switches back to the hover image.
    ''' </summary>
    Private Sub CBTf5_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf5.MouseDown
        CBTf5.BackgroundImage = My.Resources.Control4 'Muestra el botón presionado
    End Sub

    Private Sub CBTf6_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseDown
        CBTf6.BackgroundImage = My.Resources.Control4 'Muestra el botón presionado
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

    Private Sub CBTf11_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf11.MouseMove

        CBTf11.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf11_MouseLeave(sender As Object, e As EventArgs) Handles CBTf11.MouseLeave
        CBTf11.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf11_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf11.MouseDown
        CBTf11.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf12_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf12.MouseMove
        CBTf12.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf12_MouseLeave(sender As Object, e As EventArgs) Handles CBTf12.MouseLeave
        CBTf12.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf12_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf12.MouseDown
        CBTf12.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Drag state for moving the window by PictureBox5: px and py are where the press happened
    ''' inside the picture box, and mover is True only between MouseDown and MouseUp.
    ''' </summary>
    Dim px, py As Integer
    Dim mover As Boolean


    ''' <summary>
    ''' Records the grab offset so the window keeps the same point under the cursor while dragging.
    ''' </summary>
    Private Sub PictureBox5_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox5.MouseDown
        px = e.X
        py = e.Y
        mover = True

    End Sub


    ''' <summary>
    ''' Each click handler passes the caption string that inicio_Load gave its button, so the dialog
    ''' title always matches the button pressed.
    ''' </summary>
    Private Sub CBTf12_Click_1(sender As Object, e As EventArgs) Handles CBTf12.Click


        validardatosYguardar(av_203)
    End Sub

    Private Sub CBTf11_Click_1(sender As Object, e As EventArgs) Handles CBTf11.Click
        validardatosYguardar(av_204)

    End Sub

    Private Sub CBTf7_Click(sender As Object, e As EventArgs) Handles CBTf7.Click
        validardatosYguardar(av_205)
    End Sub


    Private Sub CBTf6_Click(sender As Object, e As EventArgs) Handles CBTf6.Click
        validardatosYguardar(av_214) ' av_214 = kardex
    End Sub

    Private Sub CBTf5_Click(sender As Object, e As EventArgs) Handles CBTf5.Click
        validardatosYguardar(av_217) ' av_217 = compras
    End Sub

    Private Sub PictureBox5_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox5.MouseUp
        mover = False
    End Sub
    ''' <summary>
    ''' Moves the window only while the left press on PictureBox5 is held.
    ''' </summary>
    Private Sub PictureBox5_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox5.MouseMove

        If mover Then
            ' When the client area starts at the form's top-left corner, PointToScreen adds
            ' Location back, so the window lands at the cursor minus the grab offset. For example,
            ' a cursor at (500, 300) with a grab at (10, 5) puts the window at (490, 295).
            Me.Location = Me.PointToScreen(New Point(MousePosition.X - Me.Location.X - px, MousePosition.Y - Me.Location.Y - py))
        End If
    End Sub

End Class
