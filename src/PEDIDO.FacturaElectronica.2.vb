' Sends electronic support documents and payroll documents through a shared XML generator,
' captures a payroll period as two dates, and builds a line list from the entered fields. Both
' senders read the document type from CB_39 and the consecutive from consec, and pass them with
' codempresa to consultar_POS_MOBILE, showing the returned text. The date boxes fill fecha_ini_nom
' and fecha_fin_nom, and leaving the end date adds or edits a ten-column row in rrLbx_5. Option
' Compare Text makes every string comparison here ignore case, so nameform "factura" matches
' "FACTURA".
Option Compare Text

Imports System.Data.OleDb
Imports System.Drawing.Brushes
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports ClosedXML
Imports ClosedXML.Excel


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Passes "G" as the fourth argument and "Doc_Sop_1" as the document identifier, and shows
    ''' whatever string the generator returns.
    ''' </summary>
    Private Sub doc_sop_elect()
        On Error GoTo errores
        Me.Text = "POS Mobile Documento Soporte Electrónico Generando xml..."

        Dim generator_xml As New generaxml_data.facturaDIAN.GeneraXmlData


        Dim id_doc As String
        Dim conse As String

        Dim url_soft As String
        Dim uri As String

        id_doc = CB_39.Text
        conse = consec

        url_soft = "http://203.0.113.10/webService_21/WebService3_NE_22.asmx"

        MsgBox(generator_xml.consultar_POS_MOBILE(codempresa, id_doc, conse, "G", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Doc_Sop_1", url_soft, "tomaURLdelSW", "http://203.0.113.10/webService_21/"))
        Exit Sub
' Sql, recSet and datConnection are shared by the form, so a failure anywhere above must not leave
' parameters queued or the reader and connection open for the next query.
errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)


    End Sub

    ''' <summary>
    ''' Identical to doc_sop_elect except that the fourth argument is "nada" and the identifier is
    ''' "Fe0009".
    ''' </summary>
    Private Sub nomina_elect()
        On Error GoTo errores
        Me.Text = "POS Mobile Nómina Electrónica Generando xml..."

        Dim generator_xml As New generaxml_data.facturaDIAN.GeneraXmlData


        Dim id_doc As String
        Dim conse As String

        Dim url_soft As String
        Dim uri As String

        id_doc = CB_39.Text
        conse = consec

        url_soft = "http://203.0.113.10/webService_21/WebService3_NE_22.asmx"

        MsgBox(generator_xml.consultar_POS_MOBILE(codempresa, id_doc, conse, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Fe0009", url_soft, "tomaURLdelSW", "http://203.0.113.10/webService_21/"))
        Exit Sub
errores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)


    End Sub

    Private Sub TB_56_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TB_56.MouseDoubleClick
        ' fecha_fin_nom keeps the full Now value, but the text is cut to minutes; a later Leave
        ' re-parses the text and drops the seconds.
        fecha_fin_nom = Now
        TB_56.Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
    End Sub


    Private Sub TB_6_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TB_6.MouseDoubleClick
        fecha_ini_nom = Now
        TB_6.Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
    End Sub


    Private Sub TB_56_Leave(sender As Object, e As EventArgs) Handles TB_56.Leave

        If TB_56.Text <> "" Then

            ' IsDate and CDate follow the current culture, and rewriting the text in yyyy-MM-dd
            ' HH:mm keeps the display uniform whatever form was typed.
            If IsDate(TB_56.Text) = True Then
                fecha_fin_nom = CDate(TB_56.Text)
                TB_56.Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")

                ' A row is built only on the two listed forms and only when a product code, a
                ' nonzero val1 and a document type are all present; otherwise the date is stored
                ' and nothing else happens.
                If (nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE") And codeProd <> "" And val1 <> 0 And CB_39.Text <> "" Then


                    ' An empty indexlistv means add mode; any other value means the selected row
                    ' is edited in place.
                    If indexlistv = "" Then

                        ' The first column is the 1-based row number, so with 3 rows the new one
                        ' is "4". The nine subitems fill indexes 1 to 9, matching the edit branch;
                        ' val5 is written to both 6 and 7.
                        Dim item As New ListViewItem(CStr(rrLbx_5.Items.Count + 1))
                        item.SubItems.Add(codeProd)
                        item.SubItems.Add(TB_16.Text)
                        item.SubItems.Add(Trim(TB_10.Text))
                        item.SubItems.Add(FormatNumber(val1, 2))
                        item.SubItems.Add(FormatNumber(val4, 2))
                        item.SubItems.Add(FormatNumber(val5, 2))
                        item.SubItems.Add(FormatNumber(val5, 2))
                        item.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                        item.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))

                        rrLbx_5.Items.Add(item)
                        rrLbx_5.Items(rrLbx_5.Items.Count - 1).EnsureVisible()


                        ' Clearing codeProd makes the condition above fail, so leaving the box
                        ' again cannot add the same row twice.
                        codeProd = ""
                        TB_16.Text = ""
                        TB_10.Text = ""
                        TB_5.Text = ""
                        TB_6.Text = ""
                        TB_8.Text = ""
                        TB_9.Text = ""
                        TB_56.Text = ""


                        ' Only the add branch calls recalcular_base_sp; edits rely on calcpaque
                        ' below.
                        recalcular_base_sp()

                    Else
                        ' With nothing selected, the edit is dropped silently, but indexlistv is
                        ' still reset below, returning to add mode.
                        If rrLbx_5.SelectedItems.Count > 0 Then
                            rrLbx_5.SelectedItems(0).SubItems(1).Text = codeProd
                            rrLbx_5.SelectedItems(0).SubItems(2).Text = TB_16.Text
                            rrLbx_5.SelectedItems(0).SubItems(3).Text = Trim(TB_10.Text)
                            rrLbx_5.SelectedItems(0).SubItems(4).Text = FormatNumber(val1, 2)
                            rrLbx_5.SelectedItems(0).SubItems(5).Text = FormatNumber(val4, 2)
                            rrLbx_5.SelectedItems(0).SubItems(6).Text = FormatNumber(val5, 2)
                            rrLbx_5.SelectedItems(0).SubItems(7).Text = FormatNumber(val5, 2)
                            rrLbx_5.SelectedItems(0).SubItems(8).Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
                            rrLbx_5.SelectedItems(0).SubItems(9).Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")

                            codeProd = ""
                            TB_16.Text = ""
                            TB_10.Text = ""
                            TB_5.Text = ""
                            TB_6.Text = ""
                            TB_8.Text = ""
                            TB_9.Text = ""
                            TB_56.Text = ""
                        End If
                    End If


                    indexlistv = ""

                    calcpaque()
                    TB_10.Focus()

                End If
            Else
                ' On an unreadable date, fecha_fin_nom keeps its previous value and only the text
                ' is cleared.
                MessageBox.Show(av_111)
                TB_56.Text = ""
            End If

        End If

    End Sub

    Private Sub CB_31_Leave(sender As Object, e As EventArgs) Handles CB_31.Leave

        ' Shows the extra fields only for a FACTURA form when CB_31 holds exactly "0".
        If nameform = "FACTURA" And CB_31.Text = "0" Then

            ' The controls form a two-column grid starting 30 px below Lb_15. If Lb_15.Top is 100
            ' and Height 20, rows start at 150, and each next row sits under the previous
            ' right-hand control.
            rLb_58.Top = Lb_15.Top + Lb_15.Height + 30

            rLb_58.Left = rLb_15.Left
            rLb_58.Text = av_451
            rLb_58.Width = rLb_15.Width + 60

            Lb_58.Top = Lb_15.Top + Lb_15.Height + 30
            Lb_58.Left = rLb_58.Left + rLb_58.Width
            Lb_58.Width = Lb_15.Width - 40

            rLb_59.Top = rLb_58.Top + Lb_58.Height
            rLb_59.Left = rLb_58.Left
            rLb_59.Text = av_449
            rLb_59.Width = rLb_58.Width

            CB_59.Top = Lb_58.Top + Lb_58.Height
            CB_59.Left = Lb_58.Left
            CB_59.Width = Lb_58.Width


            rLb_60.Width = rLb_59.Width
            rLb_60.Top = CB_59.Top + CB_59.Height
            rLb_60.Left = rLb_59.Left
            rLb_60.Text = av_450

            TB_60.Top = CB_59.Top + CB_59.Height
            TB_60.Left = CB_59.Left
            TB_60.Width = CB_59.Width

            Label1.Left = rLb_60.Left
            Label1.Top = TB_60.Top + TB_60.Height + 30
            ' Label1 spans both columns, sitting 30 px below the last row.
            Label1.Width = rLb_60.Width + TB_60.Width
            Label1.Text = av_452
            Label1.Visible = True


            rLb_58.Visible = True
            rLb_59.Visible = True
            rLb_60.Visible = True
            CB_59.Visible = True
            Lb_58.Visible = True
            TB_60.Visible = True


        Else
            ' value_bank2 is reset each time the fields are hidden, including on forms other than
            ' FACTURA, so no stale amount remains behind hidden controls.
            value_bank2 = 0.0
            rLb_58.Visible = False
            rLb_59.Visible = False
            rLb_60.Visible = False
            CB_59.Visible = False
            Lb_58.Visible = False
            TB_60.Visible = False
            Label1.Visible = False


        End If
    End Sub


End Class
