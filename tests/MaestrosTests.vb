Imports System.Data.SqlClient
Imports System.IO

' Master data: CLIENTE's modes (customers, products, suppliers, accounts, banks, numbering series,
' budgets), special prices, contacts and addresses, and SubMenu_5's CSV imports.
Public Class MaestrosTests
    ''' <summary>
    ''' Exercises the master-data modes of the CLIENTE form and SubMenu_5's CSV imports, checking
    ''' each save with Leer against the maestros catalog and the shown messages through Mensajes.
    ''' Abrir logs in and opens one mode; Enter and Elegir drive the search and load keys and the
    ''' search pop-ups; Importar writes a CSV file and hands it to ConArchivo, which fills the
    ''' open-file dialog from a timer. Several tests read the administrator row CR001_4's SINC_W,
    ''' where a save raises one character: 2 for customers, 3 for products, 4 for banks, 5 for
    ''' accounts and 6 for numbering series. The last two tests point the Servidor001 setting at the
    ''' test server and log in as server 002 to check mirroring.
    ''' </summary>
    Private Const Catalogo As String = "maestros"

    ''' <summary>Logs in and opens a master-data mode: its SubMenu_1 button, or inicio's for budgets.</summary>
    Private Shared Function Abrir(boton As String, Optional correo As String = "admin@calvato.co", Optional servidor As String = "001") As Form
        Entrar(Catalogo, correo, codigoServidor:=servidor)
        ' Budgets (CBTf16) are opened from inicio directly, so CBTf16 on SubMenu_1 cannot be
        ' reached through this method; every other code goes through CBTf2 and SubMenu_1.
        If boton = "CBTf16" Then
            Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf16"))
        Else
            Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf2"))
            Clic(Ctl(Of Button)(Abierto("SubMenu_1"), boton))
        End If
        ' Every mode comes up in the same form, named CLIENTE.
        Return Abierto("CLIENTE")
    End Function

    ''' <summary>
    ''' Returns ExecuteScalar's boxed value, so the test asserts must match both value and type:
    ''' float columns are compared with Double literals such as 500000.0, COUNT(*) with Integer 0 or
    ''' 12, and bigint columns with Long. The optional catalog lets the mirroring tests read
    ''' 12CON34RES2018 and a second catalog.
    ''' </summary>
    Private Shared Function Leer(sql As String, Optional catalogo As String = Catalogo) As Object
        Using c As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & catalogo & ";User ID=sa;Password=clave")
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Sub SinErrores()
        Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
    End Sub

    ''' <summary>Types a text and presses Enter in a field (the search and load keys).</summary>
    Private Shared Sub Enter(ctl As Control, texto As String)
        ' Text is set directly rather than through Escribir, and the Enter key then fires the
        ' field's own key handling, which searches or loads.
        ctl.Text = texto
        Tecla(ctl, Keys.Enter)
    End Sub

    ''' <summary>Picks a row of a search pop-up with Enter.</summary>
    Private Shared Sub Elegir(lista As ListView, texto As String)
        ' The row is matched on its second column, exactly; First throws when no row matches,
        ' which fails the test at this point.
        Dim fila = lista.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(1).Text = texto)
        fila.Selected = True
        Tecla(lista, Keys.Enter)
    End Sub

    <Fact>
    Public Sub ACustomerIsCreatedChangedAndDeleted()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf1")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "FERRETERIA EL TORNILLO")
                       Escribir(Ctl(Of TextBox)(f, "TB_2"), "800111222")
                       Ctl(Of ComboBox)(f, "CB_32").Text = "D"
                       Ctl(Of ComboBox)(f, "CB_42").SelectedIndex = 1
                       Ctl(Of ComboBox)(f, "CB_30").SelectedIndex = 5
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "tornillo@correo.co")
                       Escribir(Ctl(Of TextBox)(f, "TB_4"), "500000")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' The application assigns the customer number, so it is read back by name;
                       ' DOCUMENT is "CR001_" followed by that number, e.g. "CR001_5" for APTO 5.
                       Dim codigo As String = Leer("SELECT APTO FROM cr_table2 WHERE NAME = 'FERRETERIA EL TORNILLO'")
                       Assert.Equal(500000.0, Leer("SELECT CUOTA FROM cr_table2 WHERE DOCUMENT = 'CR001_" & codigo & "'"))
                       Assert.Equal("1", Leer("SELECT TIP_TRIB FROM cr_table2 WHERE DOCUMENT = 'CR001_" & codigo & "'"))
                       ' Mid is 1-based, so this reads the second flag of the administrator row,
                       ' the one raised for customers.
                       Assert.Equal("1", Mid(Leer("SELECT SINC_W FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"), 2, 1))

                       Enter(Ctl(Of TextBox)(f, "TB_1"), codigo)
                       Assert.Equal("800111222", Ctl(Of TextBox)(f, "TB_2").Text)
                       Escribir(Ctl(Of TextBox)(f, "TB_7"), "3105550000")
                       ' Two answers, OK then Yes, are supplied for the prompts of the change save
                       ' with Alt+A.
                       Responder("OK", "Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       Assert.Equal("3105550000", Leer("SELECT PHONE1 FROM cr_table2 WHERE DOCUMENT = 'CR001_" & codigo & "'"))

                       Enter(Ctl(Of TextBox)(f, "TB_1"), codigo)
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button3"))
                       ' After the Yes and Button3 the customer row is gone; COUNT(*) comes back
                       ' as Integer, hence the Integer 0.
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table2 WHERE DOCUMENT = 'CR001_" & codigo & "'"))
                       SinErrores()
                   End Sub)
    End Sub
    <Fact>
    Public Sub AProductIsCreatedWithItsSerialsOfferChangedAndDeleted()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf2")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "TALADRO PERCUTOR")
                       Escribir(Ctl(Of TextBox)(f, "TB_4"), "250000")
                       Escribir(Ctl(Of TextBox)(f, "TB_9"), "230000")
                       Escribir(Ctl(Of TextBox)(f, "TB_25"), "19")
                       ' Five answers are supplied in order for the prompts of saving a new
                       ' product.
                       Responder("Yes", "OK", "Yes", "0", "0")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' Mid from the sixth character drops the "CR001" prefix, so "CR001101"
                       ' gives "101"; product documents have no underscore, unlike customers'.
                       Dim codigo = Mid(Leer("SELECT DOCUMENT FROM cr_table5 WHERE DESCR = 'TALADRO PERCUTOR'"), 6)
                       Assert.Equal(250000.0, Leer("SELECT VALOR1 FROM cr_table5 WHERE DOCUMENT = 'CR001" & codigo & "'"))
                       Assert.Equal("1", Mid(Leer("SELECT SINC_W FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"), 3, 1))
                       ' Saving a new product opens CODIGOS for its serials with codeProd set to
                       ' the new code; it is closed so it does not stay open over the next steps.
                       Assert.Equal(codigo, CType(Abierto("CODIGOS"), CalvaTo.CODIGOS).codeProd)
                       Abierto("CODIGOS").Close()

                       Enter(Ctl(Of TextBox)(f, "TB_1"), codigo)
                       Escribir(Ctl(Of TextBox)(f, "TB_4"), "260000")
                       Responder("OK", "Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       Assert.Equal(260000.0, Leer("SELECT VALOR1 FROM cr_table5 WHERE DOCUMENT = 'CR001" & codigo & "'"))

                       Enter(Ctl(Of TextBox)(f, "TB_1"), codigo)
                       Responder("Yes")
                       ' Alt+X deletes the loaded product after the Yes answer.
                       Tecla(f, Keys.X Or Keys.Alt)
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table5 WHERE DOCUMENT = 'CR001" & codigo & "'"))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ASupplierIsCreatedAndFound()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf10")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "DISTRIBUIDORA ANDINA")
                       Escribir(Ctl(Of TextBox)(f, "TB_1"), "901222333")
                       Ctl(Of ComboBox)(f, "CB_42").Text = CalvaTo.Module1.av_356
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "andina@correo.co")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' Suppliers go to cr_table12 with DOCUMENT "CR001" plus the NIT typed in
                       ' TB_1, and TIPO "P".
                       Assert.Equal("P", Leer("SELECT TIPO FROM cr_table12 WHERE DOCUMENT = 'CR001901222333' AND NAME = 'DISTRIBUIDORA ANDINA'"))
                       ' A part of the name is enough: Enter in TB_14 searches and fills the
                       ' rrLbx_3 pop-up, and picking the row loads the saved email back.
                       Enter(Ctl(Of TextBox)(f, "TB_14"), "ANDINA")
                       Elegir(Ctl(Of ListView)(f, "rrLbx_3"), "DISTRIBUIDORA ANDINA")
                       Assert.Equal("andina@correo.co", Ctl(Of TextBox)(f, "TB_5").Text)
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnAccountIsCreated()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf8")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "PUBLICIDAD")
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "Publicidad")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       Assert.Equal("D", Leer("SELECT TIPO FROM cr_table11 WHERE DOCUMENT = 'CR0013' AND DESCR = 'PUBLICIDAD'"))
                       ' The fifth flag is the one raised for accounts.
                       Assert.Equal("1", Mid(Leer("SELECT SINC_W FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"), 5, 1))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ABankIsCreated()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf17")
                       Escribir(Ctl(Of TextBox)(f, "TB_1"), "BANCO2")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "BANCO DE OCCIDENTE")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' The bank's DOCUMENT is "CR001" plus the code typed in TB_1, and it is
                       ' saved as active.
                       Assert.Equal("1", Leer("SELECT ACTIVO FROM cr_table15 WHERE DOCUMENT = 'CR001BANCO2' AND DESCR = 'BANCO DE OCCIDENTE'"))
                       Assert.Equal("1", Mid(Leer("SELECT SINC_W FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"), 4, 1))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ANumberingSeriesItsMailSenderAndLogoAreSaved()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf7")
                       Assert.Equal("TIPO", Ctl(Of ListView)(f, "rLbx_2").Columns(1).Text)
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "NC")
                       Escribir(Ctl(Of TextBox)(f, "TB_1"), "1")
                       Escribir(Ctl(Of TextBox)(f, "TB_2"), "5000")
                       Ctl(Of ComboBox)(f, "CB_30").Text = "N"
                       Escribir(Ctl(Of TextBox)(f, "TB_7"), "19")
                       Escribir(Ctl(Of TextBox)(f, "TB_6"), "1")
                       Escribir(Ctl(Of TextBox)(f, "TB_8"), "2030-12-31")
                       Escribir(Ctl(Of TextBox)(f, "TB_9"), "18760000000099")
                       Escribir(Ctl(Of TextBox)(f, "TB_24"), "NOTA CREDITO")
                       ' These five answers go to Button11's prompts in turn; the last, 587, is
                       ' checked as PUERTO_MAIL in cr_table1.
                       Responder("facturas@calvato.co", "clave1", "clave1", "smtp.calvato.co", "587")
                       Clic(Ctl(Of Button)(f, "Button11"))
                       Assert.Equal("587", Leer("SELECT PUERTO_MAIL FROM cr_table1 WHERE COMPANY = 'CR001'"))
                       Dim logo = Path.Combine(CarpetaSinImagenes(), "logo.jpg")
                       ' A four-byte file is enough, because the check below compares only the
                       ' copied file's length.
                       File.WriteAllBytes(logo, {&HFF, &HD8, &HFF, &HD9})
                       ' These answers are supplied for the prompts that Button12 shows while the
                       ' logo is loaded.
                       Responder("OK", "10", "10", "100", "50")
                       ConArchivo(logo, Ctl(Of Button)(f, "Button12"))
                       File.Delete(logo)
                       ' The logo is copied under the company's folder with the same 4 bytes, then
                       ' deleted so later runs do not find it already there.
                       Assert.Equal(4L, New FileInfo("C:\CalvaTo\CR001\Logo.jpg").Length)
                       File.Delete("C:\CalvaTo\CR001\Logo.jpg")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' The series range end 5000 is stored in HASTA# and read as Long; SEL "0"
                       ' is part of the match.
                       Assert.Equal(5000L, Leer("SELECT [HASTA#] FROM cr_table30 WHERE COMPANY = 'CR001' AND TIP_CONS = 'NC' AND SEL = '0'"))
                       Assert.Equal("1", Mid(Leer("SELECT SINC_W FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"), 6, 1))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheInvoiceOffersANewSeries()
        EnPrograma(Sub()
                       ' The invoice reads the series by the name [12CON34RES2018], so the series is made there.
                       Entrar("12CON34RES2018", "etiquetas@calvato.co")
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf2"))
                       Clic(Ctl(Of Button)(Abierto("SubMenu_1"), "CBTf7"))
                       Dim f = Abierto("CLIENTE")
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "PV")
                       Escribir(Ctl(Of TextBox)(f, "TB_1"), "1")
                       Escribir(Ctl(Of TextBox)(f, "TB_2"), "500")
                       Ctl(Of ComboBox)(f, "CB_30").Text = "N"
                       Escribir(Ctl(Of TextBox)(f, "TB_7"), "19")
                       Escribir(Ctl(Of TextBox)(f, "TB_6"), "1")
                       Escribir(Ctl(Of TextBox)(f, "TB_8"), "2030-12-31")
                       Escribir(Ctl(Of TextBox)(f, "TB_9"), "18760000000500")
                       Escribir(Ctl(Of TextBox)(f, "TB_24"), "FACTURA PV")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' CLIENTE is closed before the invoice form is opened from inicio.
                       f.Close()
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
                       Clic(Ctl(Of Button)(Abierto("SubMenu_2"), "CBTf4"))
                       ' The series combo CB_39 on the invoice form must list the new PV series.
                       Assert.Contains("PV", Ctl(Of ComboBox)(Abierto("PEDIDO"), "CB_39").Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ABudgetIsSavedForTwelveMonths()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf16")
                       Enter(Ctl(Of TextBox)(f, "TB_14"), "GASTOS")
                       ' Picking GASTOS GENERALES makes CR0011 the budget's account, the CUENTA
                       ' the check below reads.
                       Elegir(Ctl(Of ListView)(f, "rrLbx_3"), "GASTOS GENERALES")
                       Escribir(Ctl(Of TextBox)(f, "TB_2"), "2025")
                       Escribir(Ctl(Of TextBox)(f, "TB_4"), "1200000")
                       Ctl(Of CheckBox)(f, "rChB_1").Checked = True
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' With rChB_1 checked, twelve rows are written, each with the full 1200000,
                       ' not one twelfth of it (100000); in LIKE, [_] matches a literal underscore
                       ' after the year.
                       Assert.Equal(12, Leer("SELECT COUNT(*) FROM cr_table13 WHERE CUENTA = 'CR0011' AND PERIODO LIKE 'CR0012025[_]%' AND VALOR1 = 1200000"))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ACustomerGetsSpecialPricesContactsAndAddresses()
        EnPrograma(Sub()
                       ' A stored price for a 13-digit barcode keeps its whole code when the list is saved again.
                       Leer("INSERT INTO cr_table5 (DOCUMENT, DESCR, COMPANY, VALOR1) VALUES ('CR0017701234567890', 'PRODUCTO EAN', 'CR001', 1000)")
                       ' A special price of 900 for that barcode product and customer CR001_2 is
                       ' inserted directly, before the price window saves its list.
                       Leer("INSERT INTO cr_table5det2 (DOCUMENT, CODE_CLIENTE, COMPANY, VALOR1, OBSERV) VALUES ('CR0017701234567890', 'CR001_2', 'CR001', 900, '')")
                       Dim f = Abrir("CBTf1")
                       Enter(Ctl(Of TextBox)(f, "TB_1"), "2")
                       ' Button6 opens the customer's price window, PRICES_CLIENT, for the
                       ' customer loaded with code 2.
                       Clic(Ctl(Of Button)(f, "Button6"))
                       Dim p = Abierto("PRICES_CLIENT")
                       Enter(Ctl(Of TextBox)(p, "TB_16"), "GRAVADO")
                       Elegir(Ctl(Of ListView)(p, "rrLbx_3"), "PRODUCTO GRAVADO")
                       Escribir(Ctl(Of TextBox)(p, "TB_9"), "8500")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(p, "Button4"))
                       ' Product 101's special price for customer CR001_2 is 8500, and the
                       ' 13-digit barcode row keeps its 900 under the full code.
                       Assert.Equal(8500.0, Leer("SELECT VALOR1 FROM cr_table5det2 WHERE DOCUMENT = 'CR001101' AND CODE_CLIENTE = 'CR001_2'"))
                       Assert.Equal(900.0, Leer("SELECT VALOR1 FROM cr_table5det2 WHERE DOCUMENT = 'CR0017701234567890' AND CODE_CLIENTE = 'CR001_2'"))

                       ' Button7 opens DETALLES_CL for contacts; its first list column reads
                       ' NOMBRE.
                       Clic(Ctl(Of Button)(f, "Button7"))
                       Dim d = Abierto("DETALLES_CL")
                       Assert.Equal("NOMBRE", Ctl(Of ListView)(d, "rLbx_2").Columns(1).Text)
                       Escribir(Ctl(Of TextBox)(d, "TB_1"), "ANA PEREZ")
                       Escribir(Ctl(Of TextBox)(d, "TB_2"), "COMPRAS")
                       Escribir(Ctl(Of TextBox)(d, "TB_3"), "ana@correo.co")
                       Escribir(Ctl(Of TextBox)(d, "TB_6"), "LLAMAR EN LA MAÑANA")
                       Responder("Yes")
                       Tecla(d, Keys.A Or Keys.Alt)
                       Assert.Equal("COMPRAS", Leer("SELECT CARGO FROM cr_table2lc WHERE DOCUMENT = 'CR001_2' AND NAME = 'ANA PEREZ'"))

                       ' Button8 opens a new DETALLES_CL for addresses, so d is fetched again.
                       Clic(Ctl(Of Button)(f, "Button8"))
                       d = Abierto("DETALLES_CL")
                       Escribir(Ctl(Of TextBox)(d, "TB_1"), "CALLE 80 # 10-20")
                       Enter(Ctl(Of TextBox)(d, "TB_7"), "MEDEL")
                       ' Picking MEDELLIN from the pop-up sets the city code that is stored as
                       ' 05001.
                       Elegir(Ctl(Of ListView)(d, "rrLbx_3"), "MEDELLIN")
                       Escribir(Ctl(Of TextBox)(d, "TB_6"), "PORTERIA")
                       ' A second address whose city is typed, not picked, does not take the first one's city.
                       Escribir(Ctl(Of TextBox)(d, "TB_1"), "CARRERA 7 # 1-2")
                       Escribir(Ctl(Of TextBox)(d, "TB_7"), "BOGOTA")
                       Escribir(Ctl(Of TextBox)(d, "TB_6"), "OFICINA")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(d, "Button4"))
                       Assert.Equal("05001", Leer("SELECT CODE_CITY FROM cr_table2pd WHERE DOCUMENT = 'CR001_2' AND ADRESS = 'CALLE 80 # 10-20'"))
                       ' The second address, with its city only typed, leaves no row at all.
                       Assert.Equal(0, CInt(Leer("SELECT COUNT(*) FROM cr_table2pd WHERE DOCUMENT = 'CR001_2' AND ADRESS = 'CARRERA 7 # 1-2'")))
                       SinErrores()
                   End Sub)
    End Sub
    ''' <summary>Opens SubMenu_5 from the main menu and runs one import button, choosing a CSV file written with these lines in the open-file dialog.</summary>
    Private Shared Sub Importar(boton As String, ParamArray lineas() As String)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf5"))
        ' The file is named after the button and overwritten on each run.
        Dim archivo = Path.Combine(CarpetaSinImagenes(), boton & ".csv")
        File.WriteAllLines(archivo, lineas)
        ' The click on SubMenu_5's button goes through ConArchivo, so the path is entered in the
        ' dialog it opens.
        ConArchivo(archivo, Ctl(Of Button)(Abierto("SubMenu_5"), boton))
    End Sub

    ''' <summary>Clicks a button that asks for a file, and chooses this file in the open-file dialog.</summary>
    Private Shared Sub ConArchivo(archivo As String, boton As Button)
        ' A Windows Forms timer raises Tick on the UI thread, so it keeps firing while Clic waits
        ' on the dialog and can fill it from there.
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   ' OpenForms is copied to a list before the loop, because
                                   ' clicking Open can close the dialog and change the collection.
                                   For Each d In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim abrir = d.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Open")
                                       If abrir Is Nothing Then Continue For
                                       ' The timer is stopped at the first form with an Open
                                       ' button, so the path is entered only once.
                                       reloj.Stop()
                                       ' The first combo box in DropDown style takes the path as
                                       ' its text.
                                       d.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = archivo
                                       abrir.PerformClick()
                                   Next
                               End Sub
        reloj.Start()
        Clic(boton)
        ' The timer is released only after Clic returns, once the dialog has closed.
        reloj.Dispose()
    End Sub

    <Fact>
    Public Sub CustomersAreImportedFromACsvFile()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Importar("CBTf12", "NIT,NOMBRE,TIPO,ENV_MAIL,DIRECCION,TEL1,TEL2,CIUDAD,CORREO,DIAS,PARK,MUNICIPIO",
                                "900555666,CLIENTE IMPORTADO,D,N,CALLE 1 # 2-3,6015551234,,11001,importado@correo.co,30,0,BOGOTA")
                       ' The NIT from the file ends up in PASSW, so the customer is looked up by
                       ' name and NIT.
                       Dim documento = Leer("SELECT DOCUMENT FROM cr_table2 WHERE NAME = 'CLIENTE IMPORTADO' AND PASSW = '900555666'")
                       ' The address column of the file becomes a row in cr_table2pd for that
                       ' customer's document.
                       Assert.Equal("CALLE 1 # 2-3", Leer("SELECT ADRESS FROM cr_table2pd WHERE DOCUMENT = '" & documento & "'"))
                       Assert.Contains(CalvaTo.Module1.av_167, Mensajes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub SuppliersAreImportedFromACsvFile()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Importar("CBTf11", "NIT,NOMBRE,OBSERVACIONES,TEL1,TEL2,CORREO",
                                "901777888,PROVEEDOR IMPORTADO,SIN NOTAS,6017778888,,prov@correo.co")
                       Assert.Equal("prov@correo.co", Leer("SELECT MAIL FROM cr_table12 WHERE DOCUMENT = 'CR001901777888'"))
                       Assert.Contains(CalvaTo.Module1.av_169, Mensajes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub SalesInvoicesAreImportedFromACsvFile()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       ' This file is split on semicolons and uses a decimal comma, so "59500,50"
                       ' is stored as 59500.5.
                       Importar("CBTf7", "TOTAL;OBSERV;FORMA_PAGO;VALT1;VALT4;VALT5;TIPO;FECHA;CLIENTE;PRODUCTO;CANT;PRECIO;UNIDADES",
                                "59500,50;FACTURA IMPORTADA;0;50000,25;9500,25;0,00;POS;2025-01-15;2;101;5;10000;UND")
                       Dim documento = Leer("SELECT DOCUMENT FROM cr_table7 WHERE COMPANY = 'CR001' AND OBSERV = 'FACTURA IMPORTADA' AND TIP_CONS = 'POS'")
                       Assert.Equal(59500.5, Leer("SELECT TOTAL_FACT FROM cr_table7 WHERE DOCUMENT = " & documento))
                       ' The line's quantity 5 is stored in VALOR7, and the product code 101 is
                       ' stored with the company prefix as CR001101.
                       Assert.Equal(5.0, Leer("SELECT VALOR7 FROM cr_table7det WHERE DOCUMENT = " & documento & " AND PTO = 'CR001101'"))
                       Assert.Contains(CalvaTo.Module1.av_165, Mensajes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ProductsAreImportedFromACsvFile()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Importar("CBTf6", "CODIGO,REFERENCIA,DESCRIPCION,GRUPO1,GRUPO2,GRUPO3,UNIDAD,PRECIO,IVA,COSTO",
                                "205,7700000000205,ESCALERA DE ALUMINIO,GENERAL,,,UND,180000,19,120000")
                       ' Product code 205 becomes DOCUMENT CR001205, with the price column as
                       ' VALOR1.
                       Assert.Equal(180000.0, Leer("SELECT VALOR1 FROM cr_table5 WHERE DOCUMENT = 'CR001205' AND DESCR = 'ESCALERA DE ALUMINIO'"))
                       Assert.Contains(CalvaTo.Module1.av_215, Mensajes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub PurchasesAreImportedFromACsvFile()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       ' The expected purchase number is computed before the import as the highest
                       ' DOC_COMP plus 1, or 1 when ISNULL finds no purchase yet.
                       Dim numero = CInt(Leer("SELECT ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table16 WHERE COMPANY = 'CR001' AND TIPO = 'C'"))
                       Importar("CBTf5", "TOTAL;OBSERV;X;VAL1;VAL2;VAL3;FACTURA;FECHA;PROVEEDOR;PRODUCTO;CANT;PRECIO",
                                "119000,50;COMPRA IMPORTADA;;100000,25;19000,25;0,00;FV-77;2025-02-01;900555111;101;10;10000")
                       Dim documento = Leer("SELECT DOCUMENT FROM cr_table16 WHERE COMPANY = 'CR001' AND FACTURA = 'FV-77' AND TIPO = 'C' AND OBSERV = 'COMPRA IMPORTADA'")
                       Assert.Equal(119000.5, Leer("SELECT VAL_TOTAL FROM cr_table16 WHERE DOCUMENT = " & documento))
                       Assert.Equal(numero, CInt(Leer("SELECT DOC_COMP FROM cr_table16 WHERE DOCUMENT = " & documento)))
                       ' The purchase line keeps the product code 101 without the company prefix.
                       Assert.Equal(10.0, Leer("SELECT CANT FROM cr_table16det WHERE DOCUMENT = " & documento & " AND PTO = '101'"))
                       Assert.Contains(CalvaTo.Module1.av_218, Mensajes)
                   End Sub)
    End Sub
    <Fact>
    Public Sub ARequiredFieldLeftEmptyIsRefused()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf17")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "CAJA MENOR")
                       ' Only the name is filled, so the save is refused and nothing is written to
                       ' cr_table15.
                       Clic(Ctl(Of Button)(f, "Button4"))
                       ' The refusal text is aviso9, then the caption of label rLb_1, then
                       ' aviso10, joined by single spaces.
                       Assert.Contains(CalvaTo.Module1.aviso9 & " " & Ctl(Of Label)(f, "rLb_1").Text & " " & CalvaTo.Module1.aviso10, Mensajes)
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table15 WHERE DESCR = 'CAJA MENOR'"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub TextHoldingSqlWordsIsRefused()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf1")
                       ' The name holds a quote and DROP TABLE; the check passes only if no row
                       ' with such a name is stored and av_154 is shown.
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "X'; DROP TABLE cr_table2")
                       Ctl(Of ComboBox)(f, "CB_32").Text = "D"
                       Ctl(Of ComboBox)(f, "CB_30").SelectedIndex = 1
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table2 WHERE NAME LIKE 'X%DROP%'"))
                       Assert.Contains(CalvaTo.Module1.av_154, Mensajes)
                       ' Mensajes is cleared so the final check sees only the messages of the
                       ' import, which must be exactly av_154 once.
                       Mensajes.Clear()
                       Importar("CBTf11", "NIT,NOMBRE,OBSERVACIONES,TEL1,TEL2,CORREO", "901999000,PROVEEDOR MALO,UPDATE cr_table12 SET NAME = '',,,")
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table12 WHERE DOCUMENT = 'CR001901999000'"))
                       Assert.Equal({CalvaTo.Module1.av_154}, Mensajes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheRowsOfUsersAreNotLoadedSavedOrDeletedAsCustomers()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf1")
                       ' Code 4 is the administrator's row: loading it gives av_98 and leaves the
                       ' fields empty.
                       Enter(Ctl(Of TextBox)(f, "TB_1"), "4")
                       Assert.Contains(CalvaTo.Module1.av_98, Mensajes)
                       Assert.Equal("", Ctl(Of TextBox)(f, "TB_14").Text)
                       ' The code is set without Enter, so Button3 tries to delete row 4 directly;
                       ' it is refused and the row keeps TIPO "A".
                       Ctl(Of TextBox)(f, "TB_1").Text = "4"
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button3"))
                       Assert.Contains("NO SE PUEDE ELIMINAR", Mensajes)
                       Assert.Equal("A", Leer("SELECT TIPO FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"))
                       Ctl(Of TextBox)(f, "TB_1").Text = ""
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "OTRO ADMINISTRADOR")
                       ' A new record of type "A" is refused with av_99 and no row is written.
                       Ctl(Of ComboBox)(f, "CB_32").Text = "A"
                       Ctl(Of ComboBox)(f, "CB_30").SelectedIndex = 1
                       Ctl(Of ComboBox)(f, "CB_33").Text = "SI"
                       Clic(Ctl(Of Button)(f, "Button4"))
                       Assert.Contains(CalvaTo.Module1.av_99, Mensajes)
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table2 WHERE NAME = 'OTRO ADMINISTRADOR'"))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AChangeOnAnotherServerIsMirroredToServer001()
        EnPrograma(Sub()
                       ' Servidor001 is pointed at the test server, so the mirror writes land in a
                       ' catalog this test can read.
                       CalvaTo.My.MySettings.Default("Servidor001") = Servidor
                       Dim banderas = "SELECT SINC_W FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"
                       ' The bank flag in 12CON34RES2018 starts at "0", so the later "1" shows the
                       ' mirror wrote it after the bank was saved from server 002.
                       Assert.Equal("0", Mid(Leer(banderas, "12CON34RES2018"), 4, 1))
                       Dim f = Abrir("CBTf17", servidor:="002")
                       Escribir(Ctl(Of TextBox)(f, "TB_1"), "BANCO3")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "BANCO AGRARIO")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       Assert.Equal(1, Leer("SELECT COUNT(*) FROM cr_table15 WHERE DOCUMENT = 'CR001BANCO3'"))
                       Assert.Equal("1", Mid(Leer(banderas, "12CON34RES2018"), 4, 1))
                       SinErrores()
                   End Sub)
    End Sub
    <Fact>
    Public Sub TheLocalServerSettingsAreSavedEncryptedAndMirroredToServer001()
        EnPrograma(Sub()
                       CalvaTo.My.MySettings.Default("Servidor001") = Servidor
                       ' Logs in as the agenda user on server 002, whose administrator row is
                       ' CR002_4.
                       Dim f = Abrir("CBTf15", "agenda@calvato.co", "002")
                       Escribir(Ctl(Of TextBox)(f, "TB_1"), Servidor)
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "sa")
                       Escribir(Ctl(Of TextBox)(f, "TB_6"), "clave")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       Dim clave As New CalvaTo.Simple3Des("<ENCRYPTION_KEY>")
                       ' Both catalogs must hold the same enciphered RUTA and ADRESS2 for CR002_4,
                       ' deciphered here with the same key as LocalTests.
                       For Each servidor001 In {Catalogo, "<DATABASE>"}
                           Assert.Equal(Servidor, clave.DecryptData(Leer("SELECT RUTA FROM cr_table2 WHERE DOCUMENT = 'CR002_4'", servidor001)))
                           Assert.Equal("clave", clave.DecryptData(Leer("SELECT ADRESS2 FROM cr_table2 WHERE DOCUMENT = 'CR002_4'", servidor001)))
                       Next
                       SinErrores()
                   End Sub)
    End Sub
End Class
