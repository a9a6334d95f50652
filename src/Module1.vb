Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

''' <summary>
''' The program's globals: the session, company and mode settings that AB sets at the start, the
''' shared database objects, the message-box state and layout variables the forms pass between
''' routines, and the helpers every form calls. The message texts are in Module1.Textos.vb.
''' </summary>
Module Module1
    ' Main server: AB reads it from line 1 of C:\CalvaTo\CalvaTo.txt.
    Public ruta As String
    Public basedat As String
    Public user As String
    Public passw As String

    ' Session and company (AB, from the user's row of cr_table2 and the company's cr_table1).
    Public codempresa As String
    Public empresa As String
    Public usuario As String
    Public nombreuser As String
    Public ultingreso As String
    Public permisos As String
    Public tipo_vend As String
    Public Swb As String
    Public T_e As String
    Public tipoemp As String
    Public tipo_ico As String
    Public tip_inv As String
    Public t_cxp As String
    Public ParametrosAndroid As String = "00000000"
    Public porc_iva As Double
    Public porc_propina As Double
    Public items_factura As Integer = 10
    Public copias As Integer = 1
    Public pregunta_imp As String
    Public nit_puertocom As String
    Public coment_fra As String
    Public rutahelp As String
    Public mod7 As String
    Public actuali_W As String
    Public Ver_Eq As String
    Public idiomaselect As String
    Public LoadHelp As Boolean
    Public diasvigencia As Long
    Public bloquedo_x_fecha As String
    Public dia_1 As String, dia_2 As String, dia_3 As String, dia_4 As String, dia_5 As String, dia_6 As String, dia_7 As String

    ' Words that user input and imported files may not hold (validacionSQL and SubMenu_5).
    Public delete As String = "DELETE "
    Public insert As String = "INSERT "
    Public update_1 As String = "UPDATE "
    Public select_1 As String = "SELECT "
    Public drop_1 As String = "DROP "
    Public back As String = "BACKUP "
    Public truncate_1 As String = "TRUNCATE "
    Public replace_1 As String = "REPLACE("

    ' Local contingency server and the sync flags of the company.
    Public ing_solo_local As String = "N"
    Public hab_server_local As String = "N"
    Public server_conting As String = "N"
    Public ruta_local As String = "N"
    Public user_local As String = "N"
    Public passw_ser_local As String = "N"
    Public sinc_server As String = "0000000"

    ' One parsed line of C:\CalvaTo\Parametros<company>.txt: the forms give these text and use
    ' them as numbers, sizes, alignments and colour names.
    Public etiqueta, arriba, izquierda, ancho, alto, max_caract, tam_letra, align_c
    Public tip_font As String
    Public color_text, color_back, index_c, texthelp

    ' State shared between routines.
    Public Mensaje As String
    Public Estilo As MsgBoxStyle
    Public Título As String
    Public Respuesta As MsgBoxResult
    Public mensajefin As String
    Public modific As String
    Public tabla As String
    Public newClient As String
    Public form_help As String
    Public msg_help As String
    Public PasarExcel As Boolean
    Public vr_recibido As Double
    Public tletra1 As Single
    Public format_livt_v As String
    Public bandTipoConse As Boolean
    Public True_conection As Boolean

    ' Database objects: one reader open per connection at a time.
    Public datConnection As New SqlConnection
    Public datConnection2 As New SqlConnection
    Public datConnection3 As New SqlConnection
    Public datConnection4 As New SqlConnection
    Public Sql As New SqlCommand
    Public Sql2 As New SqlCommand
    Public Sql3 As New SqlCommand
    Public Sql4 As New SqlCommand
    Public recSet, recSet2, recSet3, recSet4
    Public ds As New DataSet

    Private Function cadenappal() As String
        Return "data source = " & ruta & "; initial catalog = " & basedat & "; user id = " & user & "; password = " & passw
    End Function

    ''' <summary>Opens datConnection on the main server; the caller closes it.</summary>
    Public Sub conexionppal()
        If datConnection.State = ConnectionState.Open Then Exit Sub
        datConnection.ConnectionString = cadenappal()
        datConnection.Open()
    End Sub

    ''' <summary>Opens datConnection2 on the main server; the caller closes it.</summary>
    Public Sub conexionppal2()
        If datConnection2.State = ConnectionState.Open Then Exit Sub
        datConnection2.ConnectionString = cadenappal()
        datConnection2.Open()
    End Sub

    ''' <summary>Frees what closed forms left behind.</summary>
    Public Sub ClearMemory()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    Private ReadOnly unidades() As String = {"", "UN", "DOS", "TRES", "CUATRO", "CINCO", "SEIS", "SIETE", "OCHO", "NUEVE", "DIEZ",
        "ONCE", "DOCE", "TRECE", "CATORCE", "QUINCE", "DIECISEIS", "DIECISIETE", "DIECIOCHO", "DIECINUEVE", "VEINTE",
        "VEINTIUN", "VEINTIDOS", "VEINTITRES", "VEINTICUATRO", "VEINTICINCO", "VEINTISEIS", "VEINTISIETE", "VEINTIOCHO", "VEINTINUEVE"}
    Private ReadOnly decenas() As String = {"", "", "", "TREINTA", "CUARENTA", "CINCUENTA", "SESENTA", "SETENTA", "OCHENTA", "NOVENTA"}
    Private ReadOnly centenas() As String = {"", "CIENTO", "DOSCIENTOS", "TRESCIENTOS", "CUATROCIENTOS", "QUINIENTOS", "SEISCIENTOS", "SETECIENTOS", "OCHOCIENTOS", "NOVECIENTOS"}

    Private Function menosDeMil(n As Integer) As String
        If n = 100 Then Return "CIEN"
        Dim texto As String = centenas(n \ 100)
        Dim resto As Integer = n Mod 100
        If resto = 0 Then Return texto
        If texto <> "" Then texto &= " "
        If resto < 30 Then Return texto & unidades(resto)
        texto &= decenas(resto \ 10)
        If resto Mod 10 > 0 Then texto &= " Y " & unidades(resto Mod 10)
        Return texto
    End Function

    ''' <summary>The whole part of an amount in Spanish words, as the printed documents show it.</summary>
    Public Function Letras(valor As Double) As String
        Dim n As Long = CLng(Math.Floor(Math.Abs(valor)))
        If n = 0 Then Return "CERO"
        Dim millones As Long = n \ 1000000
        Dim miles As Integer = CInt((n \ 1000) Mod 1000)
        Dim resto As Integer = CInt(n Mod 1000)
        Dim partes As New List(Of String)
        If millones = 1 Then
            partes.Add("UN MILLON")
        ElseIf millones > 1 Then
            partes.Add(Letras(millones) & " MILLONES")
        End If
        If miles = 1 Then
            partes.Add("MIL")
        ElseIf miles > 1 Then
            partes.Add(menosDeMil(miles) & " MIL")
        End If
        If resto > 0 Then partes.Add(menosDeMil(resto))
        Dim texto As String = String.Join(" ", partes)
        If resto = 0 AndAlso miles = 0 Then texto &= " DE"
        Return If(valor < 0, "MENOS ", "") & texto
    End Function
End Module

''' <summary>Rounded corners for the borderless sub-menus.</summary>
Module RoundShapeMod
    Public Sub RoundShape(frm As Form, radio As Single)
        Dim d As Single = radio * 2
        Dim path As New GraphicsPath()
        path.AddArc(0, 0, d, d, 180, 90)
        path.AddArc(frm.Width - d, 0, d, d, 270, 90)
        path.AddArc(frm.Width - d, frm.Height - d, d, d, 0, 90)
        path.AddArc(0, frm.Height - d, d, d, 90, 90)
        path.CloseFigure()
        frm.Region = New Region(path)
    End Sub
End Module
