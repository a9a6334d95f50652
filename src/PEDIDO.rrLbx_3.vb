' Double-clicking the pop-up list rrLbx_3 copies the chosen row into the field that opened it,
' then hides the list and moves the cursor on. The pair nameform plus fromcontrl picks both what
' is copied and where focus goes next, and Option Compare Text makes every such string comparison
' ignore case. Some selections also load related data through call_* routines. call_dcto_ccial and
' call_cliente1 share the form-level Sql command, recSet reader and datConnection opened by
' conexionppal, and addParam attaches each value to that same shared command.
Option Compare Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports ClosedXML.Excel
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The handler is wired to three lists, yet it always reads the selection of rrLbx_3. In each
    ''' branch, column 0 of the first selected row is the code and column 1 is the text shown. The
    ''' branches are tested in order and the first matching pair wins, so COMPRA with TB_14 is
    ''' served by the combined COMPRA/O_COMPRA branch before any later test.
    ''' </summary>
    Private Sub rrLbx_3_DoubleClick(sender As Object, e As EventArgs) Handles rrLbx_3.DoubleClick, rrLbx_4.DoubleClick, rrLbx_5.DoubleClick
        ' With nothing selected nothing is copied and salirlistview3 is not reached, so the list
        ' stays visible.
        If rrLbx_3.SelectedItems.Count > 0 Then

            If nameform = "ASIGNNOV" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "ASIGNNOV" And fromcontrl = "TB_14" Then
                Lb_12.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                ' call_asigNov runs only after Lb_12 and TB_14 already hold the picked row.
                call_asigNov()
            ElseIf nameform = "GASTO" And fromcontrl = "TB_14" Then
                Lb_12.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "PAGO2" And fromcontrl = "TB_14" Then
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "PAGOPRESTAMO" And fromcontrl = "TB_14" Then
                ' Both result lists are emptied first so rows from an earlier selection do not
                ' remain beside whatever call_PrestamoXpagar loads.
                rLbx_1.Items.Clear()
                rLbx_2.Items.Clear()
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                call_PrestamoXpagar()
            ElseIf nameform = "PAGO2" And fromcontrl = "TB_16" Then
                Lb_12.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf (nameform = "COMPRA" Or nameform = "O_COMPRA") And fromcontrl = "TB_14" Then
                Lb_12.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "FACTURA" And fromcontrl = "TB_52" Then
                vend_pedido = rrLbx_3.SelectedItems.Item(0).Text
                TB_52.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "PRESTAMO" And fromcontrl = "TB_14" Then
                Lb_12.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf (nameform = "FACTURA" Or nameform = "PEDIDO") And fromcontrl = "TB_14" Then
                Lb_12.Text = rrLbx_3.SelectedItems.Item(0).Text
                code_client = Lb_12.Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                tipo_cliente = rrLbx_3.SelectedItems.Item(0).SubItems(2).Text
                ' For FACTURA the row must have at least nine columns. Because And evaluates both
                ' sides, each column is read even when its box is hidden. A value is copied only
                ' when it is numeric and its box is visible, and FormatNumber shows two decimals,
                ' so "1500" displays as 1,500.00 under comma grouping.
                If nameform = "FACTURA" Then
                    Lb_46.Text = rrLbx_3.SelectedItems.Item(0).SubItems(3).Text
                    If IsNumeric(rrLbx_3.SelectedItems.Item(0).SubItems(4).Text) And TB_42.Visible = True Then
                        val10_dcto = rrLbx_3.SelectedItems.Item(0).SubItems(4).Text
                        TB_42.Text = FormatNumber(val10_dcto, 2)
                    End If
                    If IsNumeric(rrLbx_3.SelectedItems.Item(0).SubItems(5).Text) And CB_31.Visible = True Then
                        CB_31.Text = rrLbx_3.SelectedItems.Item(0).SubItems(5).Text
                    End If
                    If IsNumeric(rrLbx_3.SelectedItems.Item(0).SubItems(6).Text) And TB_36.Visible = True Then
                        rte_fte = rrLbx_3.SelectedItems.Item(0).SubItems(6).Text
                        TB_36.Text = FormatNumber(rte_fte, 2)
                    End If
                    If IsNumeric(rrLbx_3.SelectedItems.Item(0).SubItems(7).Text) And TB_37.Visible = True Then
                        rte_iva = rrLbx_3.SelectedItems.Item(0).SubItems(7).Text
                        TB_37.Text = FormatNumber(rte_iva, 2)
                    End If
                    If IsNumeric(rrLbx_3.SelectedItems.Item(0).SubItems(8).Text) And TB_38.Visible = True Then
                        rte_ica = rrLbx_3.SelectedItems.Item(0).SubItems(8).Text
                        TB_38.Text = FormatNumber(rte_ica, 2)
                    End If
                    call_ant_pte_x_cruzar()
                End If
                ' When TB_17 is shown, TB_7 is reset to "0"; CB_31 is reset too unless rrLbx_4 is
                ' visible.
                If TB_17.Visible = True Then
                    If rrLbx_4.Visible = False Then CB_31.Text = "0"
                    TB_7.Text = "0"
                End If
                ' The extra per-client loads run only when rLbx_2 has more than eight columns.
                If rLbx_2.Columns.Count > 8 Then
                    If nameform = "PEDIDO" Then call_dcto_ccial()
                    If nameform = "FACTURA" Then call_PedPend_x_cliente()
                End If
            ElseIf nameform = "COBRO" And fromcontrl = "TB_14" Then
                rLbx_1.Items.Clear()
                rLbx_2.Items.Clear()
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                call_cartera()
            ElseIf nameform = "CRUCE_CL" And fromcontrl = "TB_14" Then
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                call_ant_pen()
            ElseIf nameform = "CRUCE_PV" And fromcontrl = "TB_14" Then
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                call_ant_pen_pv()
            ElseIf nameform = "ANTICIPO_CL" And fromcontrl = "TB_14" Then
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                call_cartera()
            ElseIf nameform = "ANTICIPO_PV" And fromcontrl = "TB_14" Then
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                call_cuentxpag()
            ElseIf nameform = "PAGO" And fromcontrl = "TB_14" Then
                rLbx_1.Items.Clear()
                rLbx_2.Items.Clear()
                Lb_15.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                call_cuentxpag()
            ElseIf nameform = "COMPRA" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                cant_inv_actual = rrLbx_3.SelectedItems.Item(0).SubItems(2).Text
                iva_pto_compra = rrLbx_3.SelectedItems.Item(0).SubItems(3).Text
                last_cost_comp = rrLbx_3.SelectedItems.Item(0).SubItems(4).Text
            ElseIf nameform = "O_COMPRA" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "FACTURA" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                cant_inv_actual = rrLbx_3.SelectedItems.Item(0).SubItems(4).Text
                numero4_IVA = rrLbx_3.SelectedItems.Item(0).SubItems(5).Text
                If tipo_cliente = "X" Then
                    TB_9.Text = rrLbx_3.SelectedItems.Item(0).SubItems(3).Text
                    val5 = rrLbx_3.SelectedItems.Item(0).SubItems(3).Text
                Else
                    ' With tipo_ico "A", a column-2 value of 8 goes only to val4 and TB_9 keeps
                    ' its old text, while 25 goes to TB_9 and val5. And compares column 2 with 10
                    ' as a number even when tipo_ico is not "A".
                    If tipo_ico = "A" And rrLbx_3.SelectedItems.Item(0).SubItems(2).Text <= 10 Then
                        val4 = rrLbx_3.SelectedItems.Item(0).SubItems(2).Text
                    Else
                        TB_9.Text = rrLbx_3.SelectedItems.Item(0).SubItems(2).Text
                        val5 = rrLbx_3.SelectedItems.Item(0).SubItems(2).Text
                    End If
                End If
            ElseIf nameform = "PEDIDO" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                TB_9.Text = rrLbx_3.SelectedItems.Item(0).SubItems(2).Text
                val5 = rrLbx_3.SelectedItems.Item(0).SubItems(2).Text
                cant_inv_actual = rrLbx_3.SelectedItems.Item(0).SubItems(4).Text
                numero4_IVA = rrLbx_3.SelectedItems.Item(0).SubItems(5).Text
                ' A blank, visible CB_31 defaults to "0". If no client has been chosen yet,
                ' call_cliente1 fills in the default one.
                If CB_31.Text = "" And CB_31.Visible = True Then CB_31.Text = "0"
                If Lb_12.Text = "" And Lb_12.Visible = True Then
                    call_cliente1()
                End If
            ElseIf nameform = "TRASLADO" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf (nameform = "NC" Or nameform = "NDE") And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "ND" And fromcontrl = "TB_14" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                Lb_12.Text = codeProd
            ElseIf nameform = "ND" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_14" Then
                Lb_12.Text = rrLbx_3.SelectedItems.Item(0).Text
                TB_14.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            ElseIf nameform = "AJUSTE" And fromcontrl = "TB_16" Then
                codeProd = rrLbx_3.SelectedItems.Item(0).Text
                TB_16.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
            End If

            ' Runs for every selection, including a nameform/fromcontrl pair that matched no
            ' branch, so the list is always hidden once a row is picked.
            salirlistview3()
        End If
    End Sub
    ''' <summary>
    ''' The lookup key joins codempresa and Lb_12.Text with an underscore, so "01" and "900" give
    ''' "01_900". Parameters are cleared before each query because addParam appends to the shared
    ''' command. A leftover parameter would otherwise bind to the next placeholder, and binding is
    ''' positional under OleDb.
    ''' </summary>
    Private Sub call_dcto_ccial()
        On Error GoTo MANEJADOR_DE_ERRORES
        'ESTA SUB ES USADA EN PEDIDO 
        conexionppal()
        Sql.Parameters.Clear()
        ' IsNull turns missing values into 0, so dcto_ccial and CB_31 never receive a database
        ' null.
        Sql.CommandText = "Select IsNull(DCTO_CCIAL,0), IsNull(DAYS_PAYMENT,0) from [cr_table2] WHERE DOCUMENT = " & addParam("document", codempresa & "_" & Lb_12.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            recSet.Read()
            dcto_ccial = recSet.Item(0)
            CB_31.Text = recSet.Item(1)
        Else
            ' With no matching row dcto_ccial becomes 0 and CB_31 keeps whatever it held.
            dcto_ccial = 0
        End If
        recSet.Close()
        Sql.Parameters.Clear()
        Sql.CommandText = "Select ADRESS from [cr_table2pd] WHERE DOCUMENT = " & addParam("document", codempresa & "_" & Lb_12.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            Dim i As Integer = 0
            CB_32.Items.Clear()
            ' Every address is added to the list. The text shows the first one only when exactly
            ' one row comes back, because each later row blanks it: one row shows that address,
            ' and two or more leave the text empty. With no rows, CB_32 keeps its earlier items
            ' and text.
            Do While recSet.Read()
                If i = 0 Then
                    CB_32.Text = recSet.Item(0)
                Else
                    CB_32.Text = ""
                End If
                CB_32.Items.Add(recSet.Item(0))
                i = i + 1
            Loop

        End If
        recSet.Close()
        Sql.Parameters.Clear()

        datConnection.Close()
        ' Exit Sub keeps the normal path from falling into the error block below.
        Exit Sub
' The cleanup closes whatever is still open and clears parameters, so the shared command and
' connection are ready for the next routine before the message appears.
MANEJADOR_DE_ERRORES:
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        Sql.Parameters.Clear()
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Takes the first company row flagged APTO = '1'. Lb_12 is set to the literal "1", not to a
    ''' value from the row. With no such row both fields stay as they were.
    ''' </summary>
    Private Sub call_cliente1()
        On Error GoTo MANEJADOR_DE_ERRORES

        conexionppal()
        Sql.Parameters.Clear()
        Sql.CommandText = "Select NAME from [cr_table2] WHERE APTO = '1' AND COMPANY = " & addParam("company", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            recSet.Read()
            Lb_12.Text = "1"
            TB_14.Text = recSet.Item(0)
        End If
        recSet.Close()
        Sql.Parameters.Clear()
        datConnection.Close()
        Exit Sub
MANEJADOR_DE_ERRORES:
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        Sql.Parameters.Clear()
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    Private Function addParam(name As String, value As Object) As String
        Dim p As System.Data.IDbDataParameter = Sql.CreateParameter()
        p.ParameterName = "@" & name
        p.Value = value
        Sql.Parameters.Add(p)
        If TypeOf CObj(Sql) Is OleDbCommand Then Return "?"
        Return p.ParameterName
    End Function

    ''' <summary>
    ''' Hides rrLbx_3 and resets filaini to 0, then moves focus according to the same
    ''' nameform/fromcontrl pair that chose what was copied. A pair with no branch leaves focus
    ''' unchanged.
    ''' </summary>
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        filaini = 0
        If nameform = "ASIGNNOV" And fromcontrl = "TB_14" Then
            TB_16.Focus()
        ElseIf nameform = "ASIGNNOV" And fromcontrl = "TB_16" Then
            TB_9.Focus()
        ElseIf nameform = "PAGO2" And fromcontrl = "TB_16" Then
            TB_6.Focus()
        ElseIf nameform = "PAGO2" And fromcontrl = "TB_14" Then
            TB_16.Focus()
        ElseIf nameform = "GASTO" Then
            TB_2.Focus()
        ElseIf nameform = "COMPRA" And fromcontrl = "TB_14" Then
            ' The code "0" resets every visible payment field to its default, with CB_30 set to
            ' "Caja.Gral", and jumps straight to the product field TB_16.
            If Lb_12.Text = "0" Then
                If TB_40.Visible = True Then TB_40.Text = "0"
                If TB_1.Visible = True Then TB_1.Text = "0"
                If CB_30.Visible = True Then CB_30.Text = "Caja.Gral"
                If CB_31.Visible = True Then CB_31.Text = "0"
                TB_16.Focus()
            Else
                If TB_40.Visible = True Then
                    TB_40.Focus()
                Else
                    TB_1.Focus()
                End If
            End If
        ElseIf nameform = "FACTURA" And fromcontrl = "TB_14" Then
            If CB_30.Visible = True Then
                CB_30.Focus()
            Else
                If TB_17.Visible = True Then
                    TB_17.Focus()
                Else
                    TB_16.Focus()
                End If
            End If

        ElseIf nameform = "PEDIDO" And fromcontrl = "TB_14" Then
            If CB_30.Visible = True Then
                CB_30.Focus()
            Else
                If CB_31.Visible = True Then
                    CB_31.Focus()
                Else
                    TB_16.Focus()
                End If
            End If

        ElseIf nameform = "COBRO" And fromcontrl = "TB_14" Then
            TB_4.Focus()
        ElseIf (nameform = "PRESTAMO" Or nameform = "PAGOPRESTAMO") And fromcontrl = "TB_14" Then
            CB_30.Focus()
        ElseIf nameform = "COMPRA" And fromcontrl = "TB_16" Then
            TB_8.Focus()
        ElseIf nameform = "O_COMPRA" And fromcontrl = "TB_16" Then
            TB_8.Focus()
        ElseIf nameform = "FACTURA" And fromcontrl = "TB_16" Then
            ' When the quantity box TB_8 is disabled, focus skips to TB_9.
            If TB_8.Enabled = False Then
                TB_9.Focus()
            Else
                TB_8.Focus()
            End If
        ElseIf nameform = "PEDIDO" And fromcontrl = "TB_16" And rLbx_2.Columns.Count > 8 Then
            TB_4.Focus()
        ElseIf nameform = "PEDIDO" And fromcontrl = "TB_16" Then
            TB_8.Focus()
        ElseIf nameform = "TRASLADO" And fromcontrl = "TB_16" Then
            TB_9.Focus()
        ElseIf nameform = "NC" And fromcontrl = "TB_16" Then
            TB_8.Focus()
        ElseIf nameform = "NDE" And fromcontrl = "TB_16" Then
            TB_8.Focus()
        ElseIf nameform = "ND" And fromcontrl = "TB_16" Then
            TB_8.Focus()
        ElseIf nameform = "ND" And fromcontrl = "TB_14" Then
            TB_1.Focus()
        ElseIf nameform = "AJUSTE" And fromcontrl = "TB_16" Then
            TB_9.Focus()
        ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_16" And hab_Pos_m_fe = "E" Then
            TB_5.Focus()
        ElseIf nameform = "AJUSTE_ANE" And fromcontrl = "TB_16" And hab_Pos_m_fe = "E" Then
            TB_5.Focus()
        ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_16" And (CB_39.Text = "" Or hab_Pos_m_fe = "D") Then
            TB_9.Focus()
        ElseIf nameform = "NUEVO_GASTO" And fromcontrl = "TB_14" Then
            TB_40.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Leaving any of the three lists only hides rrLbx_3; unlike salirlistview3 it neither resets
    ''' filaini nor moves focus.
    ''' </summary>
    Private Sub rrLbx_3_Leave(sender As Object, e As EventArgs) Handles rrLbx_3.Leave, rrLbx_4.Leave, rrLbx_5.Leave
        rrLbx_3.Visible = False
    End Sub
End Class
