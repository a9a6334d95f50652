Imports System.Data.SqlClient

' The local contingency server (catalog master of the stand-in): its tables, the copies of the
' company's data, and the work against it.
Public Class LocalTests
    ''' <summary>
    ''' Drives the application end to end against the local contingency server, the catalog master,
    ''' with local_sinc as the company catalog, and checks with direct SQL what the sync window, the
    ''' start-up copy, the offline invoice path and order loading leave in both. Each test runs
    ''' inside EnPrograma and first calls ConServidorLocal, so the administrator row names the test
    ''' server as local server. It then prepares rows with Consultar, logs in with Entrar and clicks
    ''' named buttons on named forms. Most tests end by checking that no message in Mensajes begins
    ''' with "error".
    ''' </summary>
    Private Const Catalogo As String = "local_sinc"

    ''' <summary>
    ''' Opens a new connection to the given catalog on Servidor for every call and returns
    ''' ExecuteScalar's result, which is the first column of the first row, or Nothing when the
    ''' query yields no rows. For UPDATE, DELETE and DROP statements the return value is ignored and
    ''' only the side effect matters.
    ''' </summary>
    Private Shared Function Consultar(catalogo As String, sql As String) As Object
        Using c As New SqlConnection("data source = " & Servidor & "; initial catalog = " & catalogo & "; user id = sa; password = clave")
            c.Open()
            Return New SqlCommand(sql, c).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Gives the administrator of CR001 the stand-in as local server, as CLIENTE PARAMETRO stores it.</summary>
    Private Shared Sub ConServidorLocal()
        ' The three values are stored enciphered with this key, the same key MaestrosTests uses to
        ' decipher RUTA and ADRESS2 when it checks the local server settings.
        Dim cifra As New CalvaTo.Simple3Des("<ENCRYPTION_KEY>")
        ' The server name goes to RUTA, the user to MAT_MERCANT and the password to ADRESS2, only
        ' in the row whose MAIL is the administrator's; the cipher text is spliced between quotes
        ' in the statement.
        Consultar(Catalogo, "Update cr_table2 Set RUTA = '" & cifra.EncryptData(Servidor) & "', MAT_MERCANT = '" & cifra.EncryptData("sa") & "', ADRESS2 = '" & cifra.EncryptData("clave") & "' WHERE MAIL = 'admin@calvato.co'")
    End Sub

    <Fact>
    Public Sub TheSyncWindowCopiesEachGroupToTheLocalServer()
        EnPrograma(Sub()
                       ConServidorLocal()
                       ' Emptying CR001's customers in master first means the name check below can
                       ' pass only if the sync writes customer 2 again.
                       Consultar("master", "DELETE FROM Cliente WHERE Company = 'CR001'")
                       Entrar(Catalogo)
                       Clic(Ctl(Of Button)(Abierto("inicio"), "Button3"))
                       Dim sinc = Abierto("SINC")
                       Clic(Ctl(Of Button)(sinc, "CBTf2"))
                       Assert.Equal("CLIENTE DE PRUEBA", Consultar("master", "Select [NAME] from Cliente WHERE Company = 'CR001' AND APTO = '2'"))
                       Clic(Ctl(Of Button)(sinc, "CBTf5"))
                       ' cr_table5 in the company catalog is compared with Novd in master, and
                       ' cr_table30 with Consecutivos, by row count only; CLng brings both COUNT
                       ' results to Long so the two boxed values compare equal.
                       Assert.Equal(CLng(Consultar(Catalogo, "Select COUNT(*) from cr_table5 WHERE COMPANY = 'CR001'")), CLng(Consultar("master", "Select COUNT(*) from Novd WHERE Company = 'CR001'")))
                       Assert.Equal(CLng(Consultar(Catalogo, "Select COUNT(*) from cr_table30 WHERE COMPANY = 'CR001'")), CLng(Consultar("master", "Select COUNT(*) from Consecutivos WHERE Company = 'CR001'")))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AltBMakesTheLocalTablesThatAreMissing()
        EnPrograma(Sub()
                       ConServidorLocal()
                       ' With Barras gone from master, the checks after Alt+B show whether the key
                       ' press recreates the missing table.
                       Consultar("master", "DROP TABLE Barras")
                       Entrar(Catalogo)
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf2"))
                       Clic(Ctl(Of Button)(Abierto("SubMenu_1"), "CBTf15"))
                       Tecla(Abierto("CLIENTE"), Keys.B Or Keys.Alt)
                       Assert.NotNull(Consultar("master", "Select OBJECT_ID('Barras')"))
                       ' The count runs only if Barras exists again, and zero shows the table was
                       ' made empty rather than filled.
                       Assert.Equal(0L, CLng(Consultar("master", "Select COUNT(*) from Barras")))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AtTheStartTheFlaggedGroupsOnlyAreCopiedAndTheFlagsCleared()
        EnPrograma(Sub()
                       ConServidorLocal()
                       ' SINC_W holds one flag character per data group; "0100000" raises only the
                       ' second, the one MaestrosTests shows being set when a customer is saved.
                       Consultar(Catalogo, "Update cr_table2 Set SINC_W = '0100000' WHERE MAIL = 'admin@calvato.co'")
                       Consultar("master", "DELETE FROM Cliente WHERE Company = 'CR001'")
                       ' Both tables are emptied so the counts show which groups the start-up copy
                       ' touched: Cliente gets CR001's 2 customers back, while Novd, whose flag is
                       ' down, stays at 0.
                       Consultar("master", "DELETE FROM Novd WHERE Company = 'CR001'")
                       Responder("Yes")
                       Entrar(Catalogo)
                       Assert.Equal(2L, CLng(Consultar("master", "Select COUNT(*) from Cliente WHERE Company = 'CR001'")))
                       Assert.Equal(0L, CLng(Consultar("master", "Select COUNT(*) from Novd WHERE Company = 'CR001'")))
                       ' After the copy every flag is back to "0".
                       Assert.Equal("0000000", Consultar(Catalogo, "Select SINC_W from cr_table2 WHERE MAIL = 'admin@calvato.co'"))
                       Assert.Contains(CalvaTo.av_264, Mensajes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ALocalOnlyInvoiceIsRefusedByAnExpiredLicenceAndTheRowMarked()
        EnPrograma(Sub()
                       ConServidorLocal()
                       Dim licencia As New CalvaTo.Simple3Des("ENCRYPTION_KEY_PLACEHOLDER")
                       Consultar("master", "DELETE FROM Company WHERE Company = 'CR001'")
                       ' ActualUltFecha holds an enciphered past date, so at the offline save this
                       ' company's licence is treated as expired.
                       Consultar("master", "INSERT INTO Company (Company, Mail, ActualUltFecha) VALUES ('CR001', '" & licencia.EncryptData("admin@calvato.co") & "', '" & licencia.EncryptData("20200101") & "')")
                       ' Online first: the data copied to the local server and the screen layouts cached.
                       Entrar(Catalogo)
                       Clic(Ctl(Of Button)(Abierto("inicio"), "Button3"))
                       Clic(Ctl(Of Button)(Abierto("SINC"), "CBTf5"))
                       ' The forms from the online session are closed so the second Entrar starts
                       ' a local-only session; its returned form is kept to check later that it
                       ' was disposed.
                       CerrarTodo()
                       Dim ab = Entrar(Catalogo, soloLocal:=True)
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
                       Clic(Ctl(Of Button)(Abierto("SubMenu_2"), "CBTf4"))
                       Dim f = Abierto("PEDIDO")
                       Buscar(f, "TB_14", "PRUEBA")
                       Buscar(f, "TB_16", "GRAVADO")
                       Escribir(Ctl(Of TextBox)(f, "TB_8"), "2")
                       Responder("Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       ' Refusing the invoice rewrites the licence date as the enciphered word
                       ' BLOQUEADO, and no invoice row reaches master's cr_table7.
                       Assert.Equal("BLOQUEADO", licencia.DecryptData(CStr(Consultar("master", "Select ActualUltFecha from Company WHERE Company = 'CR001'"))))
                       Assert.Equal(0L, CLng(Consultar("master", "Select COUNT(*) from cr_table7 WHERE Company = 'CR001'")))
                       Assert.True(ab.IsDisposed)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnOfflineInvoiceIsUploadedWhenTheInvoiceFormOpensAndDeletedLocally()
        EnPrograma(Sub()
                       ConServidorLocal()
                       Consultar("master", "DELETE FROM cr_table7 WHERE Company = 'CR001'")
                       ' An invoice that exists only on the local server: TOTAL_FACT 11900 is
                       ' 10000 plus VALT2 1900, which is 19 percent (VALT1) of 10000.
                       Consultar("master", "INSERT INTO cr_table7 (DOC_COMP, Company, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, CAMPO1, CAMPO2, TOTAL_FACT, DCTO, VALT1, VALT2, OBSERV, CadenaFra) VALUES (1, 'CR001', 'POS', '2', 'AD', GETDATE(), '0', '', '', 11900, 0, 19, 1900, '', '1~101¬1¬10000¤¤1')")
                       Entrar(Catalogo)
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
                       ' Opening the invoice form is the step that uploads the local invoice; no
                       ' other action runs before the checks.
                       Clic(Ctl(Of Button)(Abierto("SubMenu_2"), "CBTf4"))
                       Assert.Equal(0L, CLng(Consultar("master", "Select COUNT(*) from cr_table7 WHERE Company = 'CR001'")))
                       Assert.Contains("Se cargaran los datos a la nube", Mensajes)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnOrderIsLoadedByNumberWithALocalServer()
        EnPrograma(Sub()
                       ConServidorLocal()
                       Entrar(Catalogo)
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
                       Clic(Ctl(Of Button)(Abierto("SubMenu_2"), "CBTf21"))
                       Dim f = Abierto("PEDIDO")
                       Buscar(f, "TB_14", "PRUEBA")
                       Buscar(f, "TB_16", "GRAVADO")
                       Escribir(Ctl(Of TextBox)(f, "TB_8"), "2")
                       Escribir(Ctl(Of TextBox)(f, "TB_9"), "10000")
                       Responder("Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       Dim numero = Ctl(Of TextBox)(f, "TextBox52")
                       ' The highest DOC_COMP for CR001 in cr_table22 is taken as the number of
                       ' the order just saved, and Enter in TextBox52 loads it back.
                       numero.Text = CStr(Consultar(Catalogo, "SELECT MAX(DOC_COMP) FROM cr_table22 WHERE COMPANY = 'CR001'"))
                       Tecla(numero, Keys.Enter)
                       Assert.Equal("CLIENTE DE PRUEBA", Ctl(Of TextBox)(f, "TB_14").Text)
                       ' The reloaded order shows the test customer and exactly one line, the
                       ' single product entered above.
                       Assert.Equal(1, Ctl(Of ListView)(f, "rLbx_2").Items.Count)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

End Class
