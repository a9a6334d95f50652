Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program's forms for the tests: every test body runs on one UI thread (the forms'
''' default instances live there), from a working folder of its own whose
''' C:\CalvaTo\CalvaTo.txt points at the SQL Server stand-in; the program's message boxes and
''' input boxes are answered from a queue and their texts kept.
''' </summary>
Public Module Programa
    Public ReadOnly Servidor As String = "127.0.0.1," & If(Environment.GetEnvironmentVariable("CALVATO_SQL_PORT"), "14330")
    Public ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "calvato-tests-" & Process.GetCurrentProcess().Id)
    Public ReadOnly Mensajes As New List(Of String)
    Private ReadOnly respuestas As New Queue(Of String)
    Private ReadOnly trabajos As New BlockingCollection(Of Action)
    Private hilo As Thread

    ''' <summary>Runs the body on the UI thread and waits for it; its exception fails the test.</summary>
    Public Sub EnPrograma(cuerpo As Action)
        SyncLock trabajos
            If hilo Is Nothing Then
                Directory.CreateDirectory(Carpeta)
                hilo = New Thread(AddressOf Bucle) With {.IsBackground = True}
                hilo.SetApartmentState(ApartmentState.STA)
                hilo.Start()
            End If
        End SyncLock
        Dim fallo As Exception = Nothing
        Using hecho As New ManualResetEventSlim()
            trabajos.Add(Sub()
                             Try
                                 cuerpo()
                             Catch ex As Exception
                                 fallo = ex
                             Finally
                                 CerrarTodo()
                                 hecho.Set()
                             End Try
                         End Sub)
            hecho.Wait()
        End Using
        If fallo IsNot Nothing Then Throw New Exception(fallo.Message, fallo)
    End Sub

    ''' <summary>
    ''' The folder of the files that the tests pick in an open-file dialog, which the dialog shows.
    ''' Mono's file dialog makes thumbnails of the images in the folder it shows, on a thread that
    ''' deadlocks with the click on Open, and the program writes its images (LOGO2.png) in the
    ''' working folder. So no image stays in this one.
    ''' </summary>
    Public Function CarpetaSinImagenes() As String
        Return Directory.CreateDirectory(Path.Combine(Carpeta, "archivos")).FullName
    End Function

    Private Sub Bucle()
        Environment.CurrentDirectory = Carpeta
        GetType(Form).Assembly.GetType("System.Windows.Forms.MWFConfig").GetMethod("SetValue").Invoke(Nothing, {"FileDialog", "LastFolder", CarpetaSinImagenes()})
        Dim reloj As New Windows.Forms.Timer With {.Interval = 40}
        AddHandler reloj.Tick, AddressOf Responder
        reloj.Start()
        Dim trabajo As Action = Nothing
        Do
            If trabajos.TryTake(trabajo, 20) Then trabajo()
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>Queues the answers ("Yes", "No", "OK", or the text for an input box) for the next questions.</summary>
    Public Sub Responder(ParamArray textos() As String)
        SyncLock respuestas
            For Each t In textos
                respuestas.Enqueue(t)
            Next
        End SyncLock
    End Sub

    Private Sub Responder(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim botones = f.Controls.OfType(Of Button)().ToList()
            Dim entrada = f.Controls.OfType(Of TextBox)().FirstOrDefault()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim texto = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                Mensajes.Add(texto)
                Dim r As String = Siguiente(If(botones.Any(Function(b) b.Text = "OK"), "OK", "No"))
                Dim boton = botones.FirstOrDefault(Function(b) b.Text = r)
                If boton Is Nothing Then boton = botones.First()
                boton.PerformClick()
            ElseIf f.GetType() Is GetType(Form) AndAlso entrada IsNot Nothing AndAlso botones.Any(Function(b) b.Text = "Cancel") Then
                ' Microsoft.VisualBasic's InputBox.
                Mensajes.Add(String.Join(" ", f.Controls.OfType(Of Label)().Select(Function(l) l.Text)))
                entrada.Text = Siguiente("")
                botones.First(Function(b) b.Text = "OK").PerformClick()
            End If
        Next
    End Sub

    Private Function Siguiente(porDefecto As String) As String
        SyncLock respuestas
            Return If(respuestas.Count > 0, respuestas.Dequeue(), porDefecto)
        End SyncLock
    End Function

    ''' <summary>
    ''' Starts the program as a user does: C:\CalvaTo\CalvaTo.txt points at a catalog of the SQL
    ''' Server stand-in (a new catalog starts from the db/ scripts), AB opens, the e-mail and
    ''' password are typed and INGRESAR pressed. Returns AB.
    ''' </summary>
    Public Function Entrar(catalogo As String, Optional correo As String = "admin@calvato.co", Optional clave As String = "Calvato2024", Optional codigoServidor As String = "001", Optional soloLocal As Boolean = False) As CalvaTo.AB
        File.WriteAllText("C:\CalvaTo\CalvaTo.txt", Servidor & ";" & catalogo & ";sa;clave;" & codigoServidor & If(soloLocal, ";S", "") & vbCrLf)
        Dim ab = CalvaTo.My.MyProject.Forms.AB
        ab.Show()
        Ctl(Of TextBox)(ab, "TB_1").Text = correo
        Ctl(Of TextBox)(ab, "TB_2").Text = clave
        Clic(Ctl(Of Button)(ab, "Button4"))
        Esperar()
        Return ab
    End Function

    ''' <summary>Lets the forms process what is pending for a while.</summary>
    Public Sub Esperar(Optional milisegundos As Integer = 100)
        Dim fin = DateTime.Now.AddMilliseconds(milisegundos)
        Do
            Application.DoEvents()
            Thread.Sleep(5)
        Loop While DateTime.Now < fin
    End Sub

    ''' <summary>The open form of that name, or Nothing.</summary>
    Public Function Abierto(nombre As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = nombre AndAlso f.Visible)
    End Function

    ''' <summary>A control of a form by name, searched in every container.</summary>
    Public Function Ctl(Of T As Control)(form As Control, nombre As String) As T
        Return CType(form.Controls.Find(nombre, True).First(), T)
    End Function

    Private Sub Invocar(ctl As Control, metodo As String, e As EventArgs)
        ctl.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(ctl, {e})
    End Sub

    ''' <summary>Presses a key on a control (or a form with KeyPreview): KeyDown, then KeyUp.</summary>
    Public Sub Tecla(ctl As Control, tecla As Keys)
        Invocar(ctl, "OnKeyDown", New KeyEventArgs(tecla))
        Invocar(ctl, "OnKeyUp", New KeyEventArgs(tecla))
        Esperar(20)
    End Sub

    ''' <summary>Types a text into a field and leaves it, as the user does with Tab.</summary>
    Public Sub Escribir(ctl As Control, texto As String)
        Invocar(ctl, "OnEnter", EventArgs.Empty)
        ctl.Text = texto
        Invocar(ctl, "OnLeave", EventArgs.Empty)
        Esperar(20)
    End Sub

    ''' <summary>Types a search into a box of the form, presses Enter and picks the first row of the pop-up list rrLbx_3 (Enter, or a double-click).</summary>
    Public Sub Buscar(form As Control, caja As String, texto As String, Optional conDobleClic As Boolean = False)
        Dim tb = Ctl(Of TextBox)(form, caja)
        tb.Text = texto
        Tecla(tb, Keys.Enter)
        Dim lista = Ctl(Of ListView)(form, "rrLbx_3")
        If lista.Items.Count > 0 Then
            lista.Items(0).Selected = True
            If conDobleClic Then DobleClic(lista) Else Tecla(lista, Keys.Enter)
        End If
    End Sub

    ''' <summary>Clicks a control, as the user can only where it is shown and enabled.</summary>
    Public Sub Clic(ctl As Control)
        If Not ctl.Visible OrElse Not ctl.Enabled Then Exit Sub
        Invocar(ctl, "OnClick", EventArgs.Empty)
        Esperar(20)
    End Sub

    Public Sub DobleClic(ctl As Control)
        Invocar(ctl, "OnDoubleClick", EventArgs.Empty)
        Esperar(20)
    End Sub

    ''' <summary>The PDF files the CUPS-PDF printer has written so far (~/PDF).</summary>
    Public Function Impresos() As String()
        Dim carpetaPdf = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Return If(Directory.Exists(carpetaPdf), Directory.GetFiles(carpetaPdf, "*.pdf"), New String() {})
    End Function

    ''' <summary>
    ''' Waits for a PDF not among those given whose text holds the words expected and returns its
    ''' text (pdftotext): other runs, or a job of an earlier test, may print to the queue meanwhile.
    ''' </summary>
    Public Function TextoImpreso(antes As String(), esperado As String, Optional segundos As Integer = 30) As String
        Dim fin = DateTime.Now.AddSeconds(segundos)
        Do
            For Each archivo In Impresos().Except(antes)
                If New FileInfo(archivo).Length > 0 Then
                    Dim texto = TextoPdf(archivo)
                    If texto.Contains(esperado) Then Return texto
                End If
            Next
            Esperar(200)
        Loop While DateTime.Now < fin
        Throw New TimeoutException("nothing was printed with " & esperado)
    End Function

    ''' <summary>
    ''' Runs an action that prints through the print dialog and the preview, answering them as the
    ''' user does (OK, then the preview's print button and Close); returns the printed text that
    ''' holds the words expected.
    ''' </summary>
    Public Function Imprimir(accion As Action, esperado As String) As String
        Dim antes = Impresos()
        Dim reloj As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler reloj.Tick, Sub()
                                   For Each f In Application.OpenForms.OfType(Of Form)().ToList()
                                       If TypeOf f Is PrintPreviewDialog AndAlso f.Visible Then
                                           reloj.Stop()
                                           Dim barra = f.Controls.OfType(Of ToolBar)().First()
                                           barra.GetType().GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(barra, {New ToolBarButtonClickEventArgs(barra.Buttons(0))})
                                           f.Close()
                                       ElseIf f.GetType().Name = "DialogForm" AndAlso f.Text = "Print" Then
                                           f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        accion()
        reloj.Stop()
        Return TextoImpreso(antes, esperado)
    End Function

    Public Function TextoPdf(archivo As String) As String
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & archivo & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim texto = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return texto
    End Function

    ''' <summary>Closes what a test left open, the start form last, without questions.</summary>
    Public Sub CerrarTodo()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Dispose()
        Next
        ' The next start is a new run of the program: a licence blocked in this one is not, and no
        ' new customer is pending (CLIENTE would return to PEDIDO instead of its menu).
        bloquedo_x_fecha = ""
        newClient = ""
        ' The closed forms' fonts are finalized now, while this thread waits: libgdiplus can crash
        ' when the finalizer thread frees fonts while this thread makes others.
        ClearMemory()
        SyncLock respuestas
            respuestas.Clear()
        End SyncLock
        Mensajes.Clear()
    End Sub
End Module
