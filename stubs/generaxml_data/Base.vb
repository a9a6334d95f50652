' Part of the generaxml_data stand-in: the company database (the connection the program's start
' reads from line 1 of C:\CalvaTo\CalvaTo.txt) and the stand-in service of the vendor and the tax
' authority, whose address is the environment variable CALVATO_SERVICIO_FE, else the app setting
' ServicioFE, else http://127.0.0.1:8093/.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text

Friend Module Base
    Friend Const SinServicio As String = "50 No hay conexión con el servicio de facturación electrónica"

    ''' <summary>The service's class of a document for a service or query code.</summary>
    Friend Function Clase(codigo As String) As String
        Select Case codigo
            Case "Fe0005_EXP", "Fe0004_Z" : Return "FE"
            Case "Fe0001", "Fe0006_Z" : Return "NC"
            Case "Fe0002", "Fe0003_L" : Return "ND"
            Case "Fe0009", "Fe0010" : Return "NE"
            Case "Ne0003", "Ne0011" : Return "NA"
            Case "Doc_Sop_1", "Doc_Sop_2" : Return "DS"
            Case "Radian_1" : Return "EV"
        End Select
        Throw New ArgumentException("código de servicio desconocido: " & codigo)
    End Function

    ''' <summary>
    ''' The prefix a document is known by at the service: its series, but NC or ND for the notes, whose
    ''' callers pass whatever series the form shows.
    ''' </summary>
    Friend Function Prefijo(clase As String, serie As String) As String
        Return If(clase = "NC" OrElse clase = "ND", clase, serie)
    End Function

    Friend Function Direccion() As String
        Dim d = Environment.GetEnvironmentVariable("CALVATO_SERVICIO_FE")
        If String.IsNullOrEmpty(d) Then d = ConfigurationManager.AppSettings("ServicioFE")
        If String.IsNullOrEmpty(d) Then d = "http://127.0.0.1:8093/"
        Return d.TrimEnd("/"c) & "/"
    End Function

    ''' <summary>GET (no body) or POST (a body) to the service; Nothing when it can't be reached.</summary>
    Friend Function Llamar(ruta As String, parametros As String(), Optional cuerpo As String = Nothing) As String
        ' The service tells its clients' installations apart by their database (catalog).
        Dim url As New StringBuilder(Direccion() & ruta & "?base=" & Uri.EscapeDataString(Campos()(1)) & "&")
        For i = 0 To parametros.Length - 1 Step 2
            url.Append(parametros(i) & "=" & Uri.EscapeDataString(If(parametros(i + 1), "")) & "&")
        Next
        Using cliente As New WebClient With {.Encoding = Encoding.UTF8, .Proxy = Nothing}
            Try
                If cuerpo Is Nothing Then Return cliente.DownloadString(url.ToString())
                Return cliente.UploadString(url.ToString(), cuerpo)
            Catch ex As WebException When ex.Response Is Nothing
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>Line 1 of C:\CalvaTo\CalvaTo.txt: server, catalog, user, password, server code.</summary>
    Private Function Campos() As String()
        Return File.ReadAllLines("C:\CalvaTo\CalvaTo.txt")(0).Split(";"c)
    End Function

    Friend Function Conexion() As SqlConnection
        Dim p = Campos()
        Dim cn As New SqlConnection("data source = " & p(0) & "; initial catalog = " & p(1) & "; user id = " & p(2) & "; password = " & p(3))
        cn.Open()
        Return cn
    End Function

    ''' <summary>The rows of a query, each a dictionary by column name; parameters go as name, value pairs.</summary>
    Friend Function Consulta(cn As SqlConnection, sql As String, ParamArray parametros As Object()) As List(Of Dictionary(Of String, Object))
        Dim lista As New List(Of Dictionary(Of String, Object))
        Using cmd = Comando(cn, sql, parametros), r = cmd.ExecuteReader()
            While r.Read()
                Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For j = 0 To r.FieldCount - 1
                    d(r.GetName(j)) = If(r.IsDBNull(j), Nothing, r.GetValue(j))
                Next
                lista.Add(d)
            End While
        End Using
        Return lista
    End Function

    Friend Function Primera(cn As SqlConnection, sql As String, ParamArray parametros As Object()) As Dictionary(Of String, Object)
        Return Consulta(cn, sql, parametros).FirstOrDefault()
    End Function

    Friend Sub Ejecutar(cn As SqlConnection, sql As String, ParamArray parametros As Object())
        Using cmd = Comando(cn, sql, parametros)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Comando(cn As SqlConnection, sql As String, parametros As Object()) As SqlCommand
        Dim cmd As New SqlCommand(sql, cn)
        For i = 0 To parametros.Length - 1 Step 2
            cmd.Parameters.AddWithValue(CStr(parametros(i)), If(parametros(i + 1), DBNull.Value))
        Next
        Return cmd
    End Function

    Friend Function Cad(d As Dictionary(Of String, Object), campo As String) As String
        If d Is Nothing OrElse Not d.ContainsKey(campo) OrElse d(campo) Is Nothing Then Return ""
        Return Convert.ToString(d(campo), Globalization.CultureInfo.InvariantCulture).Trim()
    End Function

    Friend Function Num(d As Dictionary(Of String, Object), campo As String) As Double
        If d Is Nothing OrElse Not d.ContainsKey(campo) OrElse d(campo) Is Nothing Then Return 0
        If TypeOf d(campo) IsNot String Then Return Convert.ToDouble(d(campo))
        Dim n As Double
        Return If(Double.TryParse(CStr(d(campo)), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n), n, 0)
    End Function

    Friend Function Fec(d As Dictionary(Of String, Object), campo As String) As Date
        Return If(d IsNot Nothing AndAlso d.ContainsKey(campo) AndAlso TypeOf d(campo) Is Date, CDate(d(campo)), Date.Now)
    End Function
End Module
