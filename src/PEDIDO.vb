Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Interaction
Imports ThoughtWorks.QRCode
Imports System.Net.Mail
Imports iTextSharp
Imports iTextSharp.text.pdf
Imports System.Text.Json
Imports generaxml_data
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PEDIDO
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

  'Requerido por el Diseñador de Windows Forms
  Private components As System.ComponentModel.IContainer

#End Region

  ''' <summary>
  ''' These fields are Public, so code holding the form can read or change them at any time. String
  ''' fields start as Nothing. The = operator treats Nothing as equal to "", but calling a member
  ''' such as Trim or Length on one that was never set throws.
  ''' </summary>
  Public nameform As String
  Public titulo As String
  Public consec As String
  Public consec_id As String 'identifica el ID del Consecutivo enviado desde la factura Ejemplo "Oper/ 7"
  Public mynum As String
  Public fromcontrl As String 'contiene el control desde donde se abre pedido para pasarlo a nómina 
  Public codeProd As String
  Public tipo_consulta As String
  Public moneda_exp As String 'GUARDA EL VALOR DE LA TASA DE CAMBIO EN pedido_agricola para generar archivo XLS DE EXPORTADORES
  ''' <summary>
  ''' Numeric fields start at 0 and keep their last value between uses. Amounts accumulated here
  ''' must be reset before a new document, or the previous amounts carry over.
  ''' </summary>
  Public numero1 As Double
  Public numero4_IVA As Double 'variable para calcular % del iva en puntos compra
  Public total_IVA As Double 'variable para acumular % del iva en puntos compra
  Public last_cost_comp As Double
  Public iva_pto_compra As Double
  Public filaini As Integer
  Public ORDEN As Integer
  Public consultaini As String
  Public campos As String
  Public orderbyfin As String '//agosto/20/2018
  Public consulta As String '//agosto/20/2018
  Public indexlistv As String '//agosto/20/2018
  Public tip_consec As String
  Public impr_cheq As String
  Public pend_ant As String 'guarda valor del campo codigo_consecutivo de tabla pedido_d
  Public hpm2 As String 'VARIABLE Q GUARDA LA HORA SEGUNDA DE LA PM
  Public modificando As String 'se utiliza para saber a cual archivo anexo_fact_proc debe llamar  para anexar el pdf de la factura de compras
  Public duplicado As String
  Public identico As String
  Public tip_tributo_exportador As String
  Public custo_ID As String
  Public camp_Final_w As String 'W
  Public val1 As Double
  Public val2 As Double
  Public val3 As Double
  Public val4 As Double
  Public val5 As Double
  Public val6 As Double
  Public val7 As Double
  Public dcto_ccial As Double
  Public rte_fte As Double
  Public rte_iva As Double
  Public rte_ica As Double
  Public val8 As Double
  Public val9 As Double
  Public val10_dcto As Double 'para guardar val9_dcto
  Public value_bank2 As Double 'guarda valor cobro por uso de banco para DLL
  Public precio_funt As Double
  Public invent_funt As Double
  Public valor_rte_iva As Double
  Public valor_rte_ica As Double
  Public supplier_funct As String 'variable de uso temporal se utiliza para decidir si en pedido_proceso se toma de la Empresa o del Proveedor
  Public c1 As String 'DATOS DE LA IMPRESORA POS1
  Public c2 As String 'DATOS DE LA IMPRESORA POS2
  Public c3 As String 'DATOS DE LA IMPRESORA POS3
  Public c4 As String 'DATOS DE LA IMPRESORA POS4
  ''' <summary>
  ''' One As clause covers all three names, so pFont, pFont2 and pFont0 are all Font and all Nothing
  ''' until assigned. Drawing text with one that is still unset throws.
  ''' </summary>
  Public pFont, pFont2, pFont0 As System.Drawing.Font 'VARIABLES DE TIPO FUENTE PARA IMPRIMIR EL DOCUMENTO
  Public R As Rectangle 'propiedades para seleccionar parte de uan imagen para imprimirla
  Public PictWidth As Integer 'para almacenar ancho de imagen del cliente
  Public PictHeight As Integer 'para almacenar alto de imagen del cliente
  Public izq As Integer 'para almacenar margen izq para imprimir
  Public arr As Integer 'para almacenar margen arr para imprimir
  Public ancho As Integer 'para almacenar ancho de letra para imprimir
  Public alto As Integer 'para almacenar alto de letra para imprimir
  Public arr2 As Integer 'para almacenar top arriba para escribir los dos renglones del Valor de la factura anterior
  Public angulo As Integer 'para almacenar el angulo de impresión
  Public let1 As Integer 'para almacemar el tamaño de letra que se va a imprimir
  Public tipoletra As String 'para almacenar el tipo de letra que se va a imprimir
  Public conCuadro As String 'para valorar si saca con o sin cuadros la impresión
  Public ImpTotal As String  'para indicar si imprime el total que se está paginando o el definitivo
  Public TotalPaginado As String 'para almcenar el total que se está paginado 
  Public TextWidht As Integer 'propiedad para saber el ancho del texto a imprimir
  Public TextHeight As Integer 'propiedad para saber el alto del texto a imprimir
  Public dctotoprint As Integer 'para indicar si los Descuentos se imprimen por afuera(0) de iva, por adentro(1) o no se imprimen(2)
  Public text_pie_fact As Integer 'para indicar si se imprime el texto ConfigFac en pie (0) de fact de Lado (1)
  Public anchopapel As Integer 'para almacenar el ancho del papel
  Public altopapel As Integer 'para almacenar el alto del papel
  Public tipo_cliente As String 'variable para saber si el cliente es Natural o Juridica
  Public malo_m As String 'PARA SABER Q PEDIDO Y ABONOS TIENE MALO EL MENESAJE
  Public genera_fact_electr As String 'almacena si la empresa usa facturacion electrónica facturación electrónica
  Public vend_pedido As String 'almacena el vendedor asignado al pedido
  Public tip_doc As String 'almacena si el documen es FVENTA o REMISION o PEDIDO
  Public pagtotal As Double
  Public cupo_asig As Double
  Public deuda_pend As Double
  ''' <summary>
  ''' Being a field, it keeps the value from the previous row. It must be set for each row before
  ''' choosing between update and add, or the earlier answer is reused.
  ''' </summary>
  Public exists As Boolean 'usada para saber si la fila del Lbx está en la Base de datos para actualizarla o para agregarla
  Public TAAB As Boolean
  Public LineaLeida As String
  Public control_name As String
  Public from_agenda As String
  Public hora As String 'agregada 15-06-2015 Actualizada
  Public code_Empleado As String
  Public code_client As String
  Public SubDetalle As String
  ''' <summary>
  ''' The array is Nothing until a ReDim or an assignment such as the result of Split gives it
  ''' elements. UBound or indexing on it before then throws.
  ''' </summary>
  Public miArray() As String
  Public letras_text As Integer
  Public from_detalles As Integer
  Public valtotal As Double


  ''' <summary>
  ''' Date fields start at 01/01/0001, which equals Nothing for a Date, so comparing against Nothing
  ''' tells an unset date from a chosen one.
  ''' </summary>
  Public fecha_pago As Date
  Public fecha_sel As Date
  Public fecha_ini_nom As Date
  Public fecha_fin_nom As Date
  Public top_arrfin As Integer
  Public contadorItems As Integer
  Public ant_select As String
  Public formulario_B As String  'captura 9-nov-2009
  Public NumBanco As String  'captura 11-nov-2009
  Public Tipo_C_G As String  'captura 11-nov-2009
  Public CampFinal As String  'captura 2-may-2011
  Public NumForma_pago As String 'captura 2-may-2011
  Public CodCliente As String  'captura 3-may-2011
  Public ImeiDup As String  'captura 9 mar-2013
  Public vr_anticipo As Double
  Public cant_inv_actual As Double 'captura 9-enero-2016
  Public flete_valor As Double
  Public trm_valor As Double

  ''' <summary>
  ''' Both flags start False and are shared by every method of the form, so a True left from one
  ''' action stays in effect for the next until it is cleared.
  ''' </summary>
  Public bandera As Boolean
  Public cargados As Boolean

  Public NitPV As String 'codigo NIT del proveedor
  Public FraPV As String 'numero de factura del proveedor
  Public DiasPagoPV As String 'numero de días en que el proveedor se propone pagarnos
  Public tip_cons_llamado As String 'tipo de llamado para saber si se llama desde codigo o desde nombres en usuarios, etc.
  Public item_duplicado As String
  Public nit_fe As String
  Public InvoiceNumber_fe As String
  Public IsueDate_fe As String
  Public username_fe As String
  Public password_fe As String
  Public tipodoc_fe As String
  Public cufe_string As String
  Public certif_fe As String
  Public pasword_cert_fe As String
  Public name_of_xml As String
  Public name_of_xml_zip As String
  Public hab_Pos_m_fe As String
  Public tipo_ambiente As String
  Public ruta_fe As String
  Public estado_fact_cysario As String ' estado de la tablet ACTIVA(puede enviar fact electr), ACTIVA-PLAZOVENCIDO(no puede enviar - genera en local), INACTIVA(no puede enviar - no genera en local), SIN-PERMISO(CysaRio NO está instalado, no puede generar facturas electrónicas)
  Public ruta_ftp As String
  Public user_serv_ftp As String
  Public pass_ftp As String

  Public facts_mes As Integer 'almacena cantidad de facturas del mes actual que se han enviado a la DIAN con éxito
  Public consec_dialo1 As Integer

  Public rpta_serv_DIAN As String
  Public tip_trib_cliente As String


  'variables para la nota crédito
  Public response_code_nc As String
  Public banco_seleccionado As String

  ''' <summary>
  ''' A PdfContentByte belongs to the writer it was taken from, so drawing through this field
  ''' affects only that writer's document. A new PDF needs it taken again from the new writer.
  ''' </summary>
  Public cb As iTextSharp.text.pdf.PdfContentByte
  Public correo_pdf As String
  Public passw_pdf As String
  Public correos_cliente_pdf As String
  Public namefra_mail As String
  Public titulo_mail As String
  Public moneda_fe As String
  Public pais_cliente_fe As String
  Public pais_empresa_fe As String
  Public smtp_mail_1 As String
  Public puerto_mail_1 As String

End Class
