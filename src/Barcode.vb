' Lists the products of one order document and prints QR labels for them, one page per unit of
' each product's quantity. On load it reads each product's code, description and quantity into
' rLbx_2. Before printing, the user can delete rows or change a row's quantity through TB_37, then
' print with Button10 or Alt+I. For each page, impr sets codetoprint and code_impr, has codificar
' render the QR into PictureBox1, and prints PrintDocument1; its pd_PrintPage handler draws that
' image and name twice. Page height and drawing positions come from fixed character positions in
' coment_fra, so that string must hold digits there before printing.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Public Class BARCODE
    ''' <summary>
    ''' Colors are kept as ARGB integers and turned back into Color values in codificar: opaque
    ''' white for the background, opaque black for the modules.
    ''' </summary>
    Dim qrBackColor As Integer = Color.FromArgb(255, 255, 255, 255).ToArgb()
    Dim qrForeColor As Integer = Color.FromArgb(255, 0, 0, 0).ToArgb()
    ''' <summary>
    ''' Name printed under both QR copies. impr sets it before each Print call and pd_PrintPage
    ''' reads it, so it always belongs to the page being printed.
    ''' </summary>
    Public code_impr As String
    ''' <summary>
    ''' Last quantity read from or written to the selected row. It is an Integer, so text assigned
    ''' to it is converted and a decimal entry becomes a whole number.
    ''' </summary>
    Public val1 As Integer

    Public consecutico As String
    ''' <summary>
    ''' QR payload read by codificar. impr rebuilds it for every page as the product code, an
    ''' underscore, and the text of PEDIDO.TextBox52.
    ''' </summary>
    Public codetoprint As String

    Private Sub BARCODE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The value left in dctotoprint becomes @doccomp below. An empty TextBox52 decrements the
        ' current value by one; otherwise the text is converted into it.
        If PEDIDO.TextBox52.Text = "" Then
            PEDIDO.dctotoprint -= 1
        Else
            PEDIDO.dctotoprint = PEDIDO.TextBox52.Text
        End If

        conexionppal()

        ' Joins header to detail on DOCUMENT, and finds the product by the company parameter
        ' combined with B16.PTO. Columns come back in the order PTO, CANT, DESCR, which the reader
        ' indices 0, 2 and 1 below rely on.
        Sql.CommandText = "Select B16.PTO, B16.CANT, A5.DESCR from cr_table16 A16, cr_table16det B16, cr_table5 A5 WHERE A16.DOCUMENT = B16.DOCUMENT AND B16.COMPANY = @empresa AND A16.DOC_COMP = @doccomp AND A5.DOCUMENT = @empresa + B16.PTO"
        ' Clearing first drops any parameters left on Sql by earlier use, so the two AddWithValue
        ' calls do not add names that already exist.
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa)
        Sql.Parameters.AddWithValue("@doccomp", PEDIDO.dctotoprint.ToString)
        Sql.Connection = datConnection


        recSet = Sql.ExecuteReader()
        ' The reader is already open, so clearing here only leaves Sql with no parameters for its
        ' next use.
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            While recSet.Read
                ' The item text is the running row number, because Count + 1 is taken before the
                ' add (1, 2, 3...). Subitem 1 holds the code, 2 the description and 3 the
                ' quantity; every handler and impr reads these indices.
                Dim Sro As New ListViewItem(rLbx_2.Items.Count + 1)
                Sro.SubItems.Add(recSet(0))
                Sro.SubItems.Add(recSet(2))
                ' The quantity is formatted with no decimal places, e.g. 12 becomes "12". impr and
                ' the selection handler convert this text back to an Integer.
                Sro.SubItems.Add(FormatNumber(recSet(1), 0))
                rLbx_2.Items.Add(Sro)
            End While
        End If
        ' The reader is closed before the connection. The State check closes the connection only
        ' when it is open.
        recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
    End Sub

    Private Sub BARCODE_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyData = (Keys.I Or Keys.Alt) And Button10.Visible = True Then impr()

        If e.KeyData = (Keys.Q Or Keys.Alt) Then Me.Close()

    End Sub

    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Only the first selected row is removed. A deleted row is not printed, and the
            ' remaining row numbers are not renumbered.
            If rLbx_2.SelectedItems.Count > 0 Then rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
        End If
    End Sub

    Private Sub rLbx_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rLbx_2.SelectedIndexChanged
        If rLbx_2.SelectedItems.Count > 0 Then
            ' Copies the selected row's quantity into TB_37. While TB_37 holds text, impr uses
            ' that one number for every row instead of each row's own quantity.
            val1 = rLbx_2.SelectedItems(0).SubItems(3).Text
            TB_37.Text = val1
        End If
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        impr()
    End Sub

    Private Sub TB_37_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_37.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Not TB_37.Text = "" Then
                ' The IsNumeric check guards the Integer conversion on the next line. Non-numeric
                ' text falls to the message branch instead.
                If IsNumeric(TB_37.Text) = True Then
                    val1 = TB_37.Text
                    If rLbx_2.SelectedItems.Count > 0 Then
                        ' Writes the new quantity into column 3 of the selected row, then clears
                        ' TB_37 so impr goes back to per-row quantities. With no row selected, the
                        ' text stays in TB_37.
                        rLbx_2.SelectedItems(0).SubItems(3).Text = val1
                        TB_37.Text = ""
                        Exit Sub
                    End If
                Else
                    ' Shows the av_111 message and empties the box, so a rejected entry never
                    ' reaches val1 or a row.
                    MessageBox.Show(av_111)
                    TB_37.Text = ""
                End If

            End If

        End If
    End Sub

#Region "DEFINICIONES PARA CODIFICAR EL QRCODE"
    'por versión del QRCODE. A mayor versión, mayor tamaño, mayor densidad
    Private Function AdjustQRVersion(ByVal TextEncode As String,
                                     ByVal qrCodeErrCorrect As ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION) As Integer

        'calcula la longitud del texto a codificar
        Dim BufferLen As Integer = (System.Text.Encoding.UTF8.GetBytes(TextEncode).Length + 1) * 8 + 8

        ' Returns the smallest QR version, 1 to 40, whose bit threshold for the given
        ' error-correction level holds the text. BufferLen is the UTF-8 byte count plus one, times
        ' 8, plus 8: "ABC" gives (3+1)*8+8 = 40 bits, which is version 1 at every level. The
        ' result is -1 when the text passes the version-40 threshold or the level is not one of
        ' the four cases, so a caller must check it before use.
        Select Case qrCodeErrCorrect

            ' Thresholds rise with the version, and Select Case takes the first Case Is <= that
            ' matches, so the smallest fitting version wins. Example: 300 bits under L is above
            ' 272 and at most 440, giving version 3.
            Case ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.L

                Select Case BufferLen
                    Case Is <= 152
                        AdjustQRVersion = 1
                    Case Is <= 272
                        AdjustQRVersion = 2
                    Case Is <= 440
                        AdjustQRVersion = 3
                    Case Is <= 640
                        AdjustQRVersion = 4
                    Case Is <= 864
                        AdjustQRVersion = 5
                    Case Is <= 1088
                        AdjustQRVersion = 6
                    Case Is <= 1248
                        AdjustQRVersion = 7
                    Case Is <= 1552
                        AdjustQRVersion = 8
                    Case Is <= 1856
                        AdjustQRVersion = 9
                    Case Is <= 2192
                        AdjustQRVersion = 10
                    Case Is <= 2592
                        AdjustQRVersion = 11
                    Case Is <= 2960
                        AdjustQRVersion = 12
                    Case Is <= 3424
                        AdjustQRVersion = 13
                    Case Is <= 3688
                        AdjustQRVersion = 14
                    Case Is <= 4184
                        AdjustQRVersion = 15
                    Case Is <= 4712
                        AdjustQRVersion = 16
                    Case Is <= 5176
                        AdjustQRVersion = 17
                    Case Is <= 5768
                        AdjustQRVersion = 18
                    Case Is <= 6360
                        AdjustQRVersion = 19
                    Case Is <= 6888
                        AdjustQRVersion = 20
                    Case Is <= 7456
                        AdjustQRVersion = 21
                    Case Is <= 8048
                        AdjustQRVersion = 22
                    Case Is <= 8752
                        AdjustQRVersion = 23
                    Case Is <= 9392
                        AdjustQRVersion = 24
                    Case Is <= 10208
                        AdjustQRVersion = 25
                    Case Is <= 10960
                        AdjustQRVersion = 26
                    Case Is <= 11744
                        AdjustQRVersion = 27
                    Case Is <= 12248
                        AdjustQRVersion = 28
                    Case Is <= 13048
                        AdjustQRVersion = 29
                    Case Is <= 13880
                        AdjustQRVersion = 30
                    Case Is <= 14744
                        AdjustQRVersion = 31
                    Case Is <= 15640
                        AdjustQRVersion = 32
                    Case Is <= 16568
                        AdjustQRVersion = 33
                    Case Is <= 17528
                        AdjustQRVersion = 34
                    Case Is <= 18448
                        AdjustQRVersion = 35
                    Case Is <= 19472
                        AdjustQRVersion = 36
                    Case Is <= 20528
                        AdjustQRVersion = 37
                    Case Is <= 21616
                        AdjustQRVersion = 38
                    Case Is <= 22496
                        AdjustQRVersion = 39
                    Case Is <= 23648
                        AdjustQRVersion = 40
                    Case Else
                        AdjustQRVersion = -1
                End Select

            ' At the same version, M thresholds are lower than L. Example: 300 bits under M is
            ' above 224 and at most 352, still version 3.
            Case ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.M

                Select Case BufferLen
                    Case Is <= 128
                        AdjustQRVersion = 1
                    Case Is <= 224
                        AdjustQRVersion = 2
                    Case Is <= 352
                        AdjustQRVersion = 3
                    Case Is <= 512
                        AdjustQRVersion = 4
                    Case Is <= 688
                        AdjustQRVersion = 5
                    Case Is <= 864
                        AdjustQRVersion = 6
                    Case Is <= 992
                        AdjustQRVersion = 7
                    Case Is <= 1232
                        AdjustQRVersion = 8
                    Case Is <= 1456
                        AdjustQRVersion = 9
                    Case Is <= 1728
                        AdjustQRVersion = 10
                    Case Is <= 2032
                        AdjustQRVersion = 11
                    Case Is <= 2320
                        AdjustQRVersion = 12
                    Case Is <= 2672
                        AdjustQRVersion = 13
                    Case Is <= 2920
                        AdjustQRVersion = 14
                    Case Is <= 3320
                        AdjustQRVersion = 15
                    Case Is <= 3624
                        AdjustQRVersion = 16
                    Case Is <= 4056
                        AdjustQRVersion = 17
                    Case Is <= 4504
                        AdjustQRVersion = 18
                    Case Is <= 5016
                        AdjustQRVersion = 19
                    Case Is <= 5352
                        AdjustQRVersion = 20
                    Case Is <= 5712
                        AdjustQRVersion = 21
                    Case Is <= 6256
                        AdjustQRVersion = 22
                    Case Is <= 6880
                        AdjustQRVersion = 23
                    Case Is <= 7312
                        AdjustQRVersion = 24
                    Case Is <= 8000
                        AdjustQRVersion = 25
                    Case Is <= 8496
                        AdjustQRVersion = 26
                    Case Is <= 9024
                        AdjustQRVersion = 27
                    Case Is <= 9544
                        AdjustQRVersion = 28
                    Case Is <= 10136
                        AdjustQRVersion = 29
                    Case Is <= 10984
                        AdjustQRVersion = 30
                    Case Is <= 11640
                        AdjustQRVersion = 31
                    Case Is <= 12328
                        AdjustQRVersion = 32
                    Case Is <= 13048
                        AdjustQRVersion = 33
                    Case Is <= 13800
                        AdjustQRVersion = 34
                    Case Is <= 14496
                        AdjustQRVersion = 35
                    Case Is <= 15312
                        AdjustQRVersion = 36
                    Case Is <= 15936
                        AdjustQRVersion = 37
                    Case Is <= 16816
                        AdjustQRVersion = 38
                    Case Is <= 17728
                        AdjustQRVersion = 39
                    Case Is <= 18672
                        AdjustQRVersion = 40
                    Case Else
                        AdjustQRVersion = -1
                End Select

            ' Example: 300 bits under Q is above 272 and at most 384, giving version 4.
            Case ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.Q

                Select Case BufferLen
                    Case Is <= 104
                        AdjustQRVersion = 1
                    Case Is <= 176
                        AdjustQRVersion = 2
                    Case Is <= 272
                        AdjustQRVersion = 3
                    Case Is <= 384
                        AdjustQRVersion = 4
                    Case Is <= 496
                        AdjustQRVersion = 5
                    Case Is <= 608
                        AdjustQRVersion = 6
                    Case Is <= 704
                        AdjustQRVersion = 7
                    Case Is <= 880
                        AdjustQRVersion = 8
                    Case Is <= 1056
                        AdjustQRVersion = 9
                    Case Is <= 1232
                        AdjustQRVersion = 10
                    Case Is <= 1440
                        AdjustQRVersion = 11
                    Case Is <= 1648
                        AdjustQRVersion = 12
                    Case Is <= 1952
                        AdjustQRVersion = 13
                    Case Is <= 2088
                        AdjustQRVersion = 14
                    Case Is <= 2360
                        AdjustQRVersion = 15
                    Case Is <= 2600
                        AdjustQRVersion = 16
                    Case Is <= 2936
                        AdjustQRVersion = 17
                    Case Is <= 3176
                        AdjustQRVersion = 18
                    Case Is <= 3560
                        AdjustQRVersion = 19
                    Case Is <= 3880
                        AdjustQRVersion = 20
                    Case Is <= 4096
                        AdjustQRVersion = 21
                    Case Is <= 4544
                        AdjustQRVersion = 22
                    Case Is <= 4912
                        AdjustQRVersion = 23
                    Case Is <= 5312
                        AdjustQRVersion = 24
                    Case Is <= 5744
                        AdjustQRVersion = 25
                    Case Is <= 6032
                        AdjustQRVersion = 26
                    Case Is <= 6464
                        AdjustQRVersion = 27
                    Case Is <= 6968
                        AdjustQRVersion = 28
                    Case Is <= 7288
                        AdjustQRVersion = 29
                    Case Is <= 7880
                        AdjustQRVersion = 30
                    Case Is <= 8264
                        AdjustQRVersion = 31
                    Case Is <= 8920
                        AdjustQRVersion = 32
                    Case Is <= 9368
                        AdjustQRVersion = 33
                    Case Is <= 9848
                        AdjustQRVersion = 34
                    Case Is <= 10288
                        AdjustQRVersion = 35
                    Case Is <= 10832
                        AdjustQRVersion = 36
                    Case Is <= 11408
                        AdjustQRVersion = 37
                    Case Is <= 12016
                        AdjustQRVersion = 38
                    Case Is <= 12656
                        AdjustQRVersion = 39
                    Case Is <= 13328
                        AdjustQRVersion = 40
                    Case Else
                        AdjustQRVersion = -1
                End Select

            ' H has the lowest thresholds. Example: 300 bits under H is above 288 and at most 368,
            ' giving version 5.
            Case ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.H

                Select Case BufferLen
                    Case Is <= 72
                        AdjustQRVersion = 1
                    Case Is <= 128
                        AdjustQRVersion = 2
                    Case Is <= 208
                        AdjustQRVersion = 3
                    Case Is <= 288
                        AdjustQRVersion = 4
                    Case Is <= 368
                        AdjustQRVersion = 5
                    Case Is <= 480
                        AdjustQRVersion = 6
                    Case Is <= 528
                        AdjustQRVersion = 7
                    Case Is <= 688
                        AdjustQRVersion = 8
                    Case Is <= 800
                        AdjustQRVersion = 9
                    Case Is <= 976
                        AdjustQRVersion = 10
                    Case Is <= 1120
                        AdjustQRVersion = 11
                    Case Is <= 1264
                        AdjustQRVersion = 12
                    Case Is <= 1440
                        AdjustQRVersion = 13
                    Case Is <= 1576
                        AdjustQRVersion = 14
                    Case Is <= 1784
                        AdjustQRVersion = 15
                    Case Is <= 2024
                        AdjustQRVersion = 16
                    Case Is <= 2264
                        AdjustQRVersion = 17
                    Case Is <= 2504
                        AdjustQRVersion = 18
                    Case Is <= 2728
                        AdjustQRVersion = 19
                    Case Is <= 3080
                        AdjustQRVersion = 20
                    Case Is <= 3248
                        AdjustQRVersion = 21
                    Case Is <= 3536
                        AdjustQRVersion = 22
                    Case Is <= 3712
                        AdjustQRVersion = 23
                    Case Is <= 4112
                        AdjustQRVersion = 24
                    Case Is <= 4304
                        AdjustQRVersion = 25
                    Case Is <= 4768
                        AdjustQRVersion = 26
                    Case Is <= 5024
                        AdjustQRVersion = 27
                    Case Is <= 5288
                        AdjustQRVersion = 28
                    Case Is <= 5608
                        AdjustQRVersion = 29
                    Case Is <= 5960
                        AdjustQRVersion = 30
                    Case Is <= 6344
                        AdjustQRVersion = 31
                    Case Is <= 6760
                        AdjustQRVersion = 32
                    Case Is <= 7208
                        AdjustQRVersion = 33
                    Case Is <= 7688
                        AdjustQRVersion = 34
                    Case Is <= 7888
                        AdjustQRVersion = 35
                    Case Is <= 8432
                        AdjustQRVersion = 36
                    Case Is <= 8768
                        AdjustQRVersion = 37
                    Case Is <= 9136
                        AdjustQRVersion = 38
                    Case Is <= 9776
                        AdjustQRVersion = 39
                    Case Is <= 10208
                        AdjustQRVersion = 40
                    Case Else
                        AdjustQRVersion = -1
                End Select

            Case Else
                AdjustQRVersion = -1

        End Select

    End Function

#End Region

#Region "PANEL CODIGO QR"
    'CODIFICAR
    Private Sub codificar()
        ' Renders codetoprint as a byte-mode QR code, taken as UTF-8, into PictureBox1.Image,
        ' which pd_PrintPage draws. It must run after codetoprint is set and before Print is
        ' called.
        Dim qrCodeEncoder As ThoughtWorks.QRCode.Codec.QRCodeEncoder
        qrCodeEncoder = New ThoughtWorks.QRCode.Codec.QRCodeEncoder
        'Tipo de codificación.
        qrCodeEncoder.QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE
        'Escala o tamaño la dimensión, en pixeles, del código QR.
        qrCodeEncoder.QRCodeScale = Int32.Parse(4)
        'Nivel de corrección de errores.
        qrCodeEncoder.QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.M
        'Versión del código QR o nivel de complejidad.
        qrCodeEncoder.QRCodeVersion = 0
        'Generación del QR (puede generar un QR con color de fondo y primer plano).
        qrCodeEncoder.QRCodeBackgroundColor = Color.FromArgb(qrBackColor)
        qrCodeEncoder.QRCodeForegroundColor = Color.FromArgb(qrForeColor)
        Try
            ' On an exception the message is shown and PictureBox1.Image keeps whatever image it
            ' held.
            PictureBox1.Image = qrCodeEncoder.Encode(codetoprint, System.Text.Encoding.UTF8)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Prints every row of rLbx_2. Each unit of a row's quantity becomes one Print call, and each
    ''' call prints one page holding two copies of that product's QR code and name. The form closes
    ''' once all rows are done.
    ''' </summary>
    Private Sub impr()

        ' The loop counts from 1, so every row access uses i - 1 as the zero-based index.
        For i = 1 To rLbx_2.Items.Count

            Dim thiscant As Integer

            If TB_37.Text = "" Then
                thiscant = rLbx_2.Items(i - 1).SubItems(3).Text
            Else
                thiscant = TB_37.Text
            End If

            ' A quantity of 0 or less means the inner loop never runs, so that row prints no
            ' pages.
            For j = 1 To thiscant

                ' The product code is kept as text, so "00123" and "A12" print as typed.
                consecutico = rLbx_2.Items(i - 1).SubItems(1).Text
                ' Example: code "A12" with TextBox52 "5001" gives "A12_5001". An empty TextBox52
                ' gives "A12_".
                codetoprint = consecutico & "_" & PEDIDO.TextBox52.Text
                ' codificar has to run here, before Print, so that PictureBox1 holds this page's
                ' QR code when pd_PrintPage draws it.
                codificar()


                ' The short name is the description up to its first "_", so "SHIRT_RED" prints
                ' "SHIRT". A description without "_" prints whole.
                Dim separador As Integer = InStr(1, rLbx_2.Items(i - 1).SubItems(2).Text, "_", CompareMethod.Text) - 1
                ' InStr is 1-based and returns 0 when there is no match, so subtracting one gives
                ' either the Substring length or -1. A description that starts with "_" gives
                ' separador 0 and an empty name.
                code_impr = If(separador < 0, rLbx_2.Items(i - 1).SubItems(2).Text, rLbx_2.Items(i - 1).SubItems(2).Text.Substring(0, separador))


                ' Cargando configuración de impresión

                Dim borde1 As New PageSettings
                ' Page settings are rebuilt for each page: zero margins and portrait. They are
                ' assigned to PrintDocument1 before the paper size is set on them.
                Dim pd As New PrintDocument
                borde1.Margins.Left = 0
                borde1.Margins.Right = 0
                borde1.Margins.Top = 0
                borde1.Margins.Bottom = 0
                borde1.Landscape = False 'con matricial el remedio es True
                PrintDocument1.DefaultPageSettings = borde1
                AddHandler pd.PrintPage, AddressOf pd_PrintPage


                Dim ps1 As PaperSize
                ' PaperSize uses hundredths of an inch, so a width of 400 is 4 inches. The height
                ' comes from the three characters at index 33 of coment_fra, e.g. "150" gives 1.5
                ' inches. CInt throws if those characters are not numeric, and Substring throws if
                ' the string is shorter than 36 characters.
                ps1 = New PaperSize("KKK", 400, CInt(coment_fra.Substring(33, 3)))
                PrintDocument1.DefaultPageSettings.PaperSize = ps1

                ' Print raises PrintPage on PrintDocument1, which pd_PrintPage handles using the
                ' code_impr and PictureBox1 image set above.
                PrintDocument1.Print()

            Next

        Next

        ' Closing the form here ends the label run after the last row has been printed.
        Me.Close()

    End Sub

    Private Sub pd_PrintPage(ByVal sender As System.Object,
                          ByVal ev As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage


        Dim f5 As Font

        ' Reads the top and two left offsets from fixed character positions in coment_fra (indices
        ' 5, 14 and 23, two, two and three digits long) on every page. Non-digit text there makes
        ' CInt throw.
        Dim marg_sup As Integer = CInt(coment_fra.Substring(5, 2))
        Dim marg_iz1 As Integer = CInt(coment_fra.Substring(14, 2))
        Dim marg_iz2 As Integer = CInt(coment_fra.Substring(23, 3))


        ' The same QR is drawn at two left offsets to make the two-up pair. Positions and sizes are
        ' hundredths of an inch, drawn in points (x 0.72), a unit every printer's graphics keep.
        ev.Graphics.PageUnit = GraphicsUnit.Point
        ' Example: marg_iz1 of 20 becomes 14.4 points, and a 100-pixel-wide image is drawn 72
        ' points (one inch) wide. Both copies share marg_sup; only their left offsets differ.
        ev.Graphics.DrawImage(PictureBox1.Image, marg_iz1 * 0.72F, marg_sup * 0.72F, PictureBox1.Image.Width * 0.72F, PictureBox1.Image.Height * 0.72F)
        ev.Graphics.DrawImage(PictureBox1.Image, marg_iz2 * 0.72F, marg_sup * 0.72F, PictureBox1.Image.Width * 0.72F, PictureBox1.Image.Height * 0.72F)

        f5 = New Font("Arial", 9)
        ' Each name sits 86 hundredths of an inch below the top offset, in 9-point Arial: marg_sup
        ' 10 gives (10+86)*0.72 = 69.12 points.
        ev.Graphics.DrawString(code_impr, f5, Brushes.Black, marg_iz1 * 0.72F, (marg_sup + 86) * 0.72F)
        ev.Graphics.DrawString(code_impr, f5, Brushes.Black, marg_iz2 * 0.72F, (marg_sup + 86) * 0.72F)


        ' 0 converts to False, so each Print call produces exactly one page. impr makes one call
        ' per page.
        ev.HasMorePages = 0
    End Sub
End Class
