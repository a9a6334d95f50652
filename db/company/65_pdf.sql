-- The document as PDF and by e-mail (PEDIDO.Print_Pdf, enviar_Mail).

-- The PDF layouts find the document by its number joined to its series (savepdf_paginas compares
-- A7.DOC_COMP with number + series), so they read the invoice through this key.
CREATE VIEW cr_view7pdf AS
SELECT DOCUMENT, COMPANY, CAST(DOC_COMP AS VARCHAR(20)) + ISNULL(TIP_CONS, '') AS DOC_COMP
FROM cr_table7
GO

-- The invoice PDF: FACTURAPDF the fields of every page (savepdf_paginas: value, place 'left top
-- width height NOR|NEG size box', a last 'L' writes the amount in words; format; alignment),
-- FACTURAPDFDET one row per line (Print_Pdf, items_factura lines a page, placed as IMPDET lines).
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) VALUES
('CR001FACTURAPDF', 'CR001', 'PDF', 'FROM cr_view7pdf A7, cr_table7 F7, cr_table1 A1, cr_table30 A30, cr_table2 A2',
 'WHERE A7.COMPANY = ''CR001'' AND F7.DOCUMENT = A7.DOCUMENT AND A1.COMPANY = F7.COMPANY AND A30.COMPANY = F7.COMPANY AND A30.TIP_CONS = F7.TIP_CONS AND A2.DOCUMENT = F7.COMPANY + ''_'' + F7.CLIENTE', '', '', '', '', '', '', '', 0),
('CR001FACTURAPDFDET', 'CR001', 'PDF', 'FROM cr_view7pdf A7, cr_table7det B7, cr_table5 A5',
 'WHERE A7.COMPANY = ''CR001'' AND B7.DOCUMENT = A7.DOCUMENT AND A5.DOCUMENT = B7.PTO', ' ORDER BY ISNULL(B7.ORDENPTOS, 0)', '', '', '', '', '', '', 0)
GO

INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001FACTURAPDF', 'CR001', 1, 'A1.NAME, ''205 0030 440 030 NEG 16 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 2, 'A30.TITULO + '' No. '' + CAST(F7.DOC_COMP AS VARCHAR(20)), ''205 0060 440 025 NEG 12 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 3, 'ISNULL(A30.TEXTO1, ''''), ''205 0085 440 018 NOR 08 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 4, 'CASE WHEN F7.ANNUL = ''S'' THEN ''ANULADA'' ELSE '''' END, ''500 0105 290 018 NEG 11 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 5, '''CLIENTE:'', ''040 0125 090 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 6, 'A2.NAME, ''130 0125 400 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 7, '''NIT / CC:'', ''040 0143 090 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 8, 'A2.PASSW, ''130 0143 400 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 9, '''FECHA:'', ''560 0125 120 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 10, 'SUBSTRING(CONVERT(VARCHAR(8), ISNULL(F7.FECHA_FRA, F7.[NOW]), 112), 1, 4) + ''/'' + SUBSTRING(CONVERT(VARCHAR(8), ISNULL(F7.FECHA_FRA, F7.[NOW]), 112), 5, 2) + ''/'' + SUBSTRING(CONVERT(VARCHAR(8), ISNULL(F7.FECHA_FRA, F7.[NOW]), 112), 7, 2), ''680 0125 110 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 11, '''DÍAS CRÉDITO:'', ''560 0143 120 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 12, 'F7.FORMA_PAGO, ''680 0143 110 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 13, '''CÓDIGO'', ''040 0165 080 020 NEG 09 CC'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 14, '''DESCRIPCIÓN'', ''120 0165 340 020 NEG 09 CC'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 15, '''CANT.'', ''460 0165 080 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 16, '''PRECIO'', ''540 0165 120 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 17, '''TOTAL'', ''660 0165 130 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 18, '''SUBTOTAL'', ''460 0600 200 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 19, 'ISNULL((SELECT SUM(B.VALOR1 * B.VALOR7) FROM cr_table7det B WHERE B.DOCUMENT = F7.DOCUMENT), 0), ''660 0600 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 20, '''IVA'', ''460 0620 200 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 21, 'ISNULL((SELECT SUM(B.VALOR1 * B.VALOR7 * ISNULL(B.IVA_PTO, 0) / 100) FROM cr_table7det B WHERE B.DOCUMENT = F7.DOCUMENT), 0), ''660 0620 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 22, '''TOTAL A PAGAR'', ''460 0640 200 022 NEG 10 CC'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 23, 'F7.TOTAL_FACT, ''660 0640 130 022 NEG 10 CC'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 24, '''SON:'', ''040 0675 050 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 25, 'F7.TOTAL_FACT, ''090 0675 700 018 NOR 09 NN L'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDF', 'CR001', 26, 'ISNULL(A30.TEXTO3, ''''), ''040 0705 750 018 NOR 09 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001FACTURAPDFDET', 'CR001', 1, 'SUBSTRING(B7.PTO, 6, 20), ''040 188 080 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDFDET', 'CR001', 2, 'A5.DESCR, ''120 188 340 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001FACTURAPDFDET', 'CR001', 3, 'B7.VALOR7, ''460 188 080 018 NOR 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDFDET', 'CR001', 4, 'B7.VALOR1, ''540 188 120 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAPDFDET', 'CR001', 5, 'B7.VALOR1 * B7.VALOR7, ''660 188 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', '')
GO

-- Where the PDF draws the logo (D1, Logo.jpg) and the QR image (D2, LOGO2.png) of the company
-- folder; and FACTURA's box that sends the printed invoice by e-mail instead (imp).
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES
('CR001FACTURAPDFD1', 'CR001', 'LOGO', 80, 40, 20, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURAPDF'),
('CR001FACTURAPDFD2', 'CR001', 'QR', 90, 700, 15, 90, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURAPDF'),
('CR001FACTURArChB_1', 'CR001', 'ENVIAR POR CORREO', 22, 730, 73, 160, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA')
GO

-- The credit note's PDF (DIALOGO1's PDF / CORREO), laid out as the invoice's: the note is found by
-- its number joined to the series of the invoice it refers to (CB_39), as this view gives it.
CREATE VIEW cr_view9pdf AS
SELECT A9.DOCUMENT, A9.COMPANY, CAST(A9.DOC_COMP AS VARCHAR(20)) + ISNULL((SELECT TOP 1 B9.TIP_CONS FROM cr_table9det B9 WHERE B9.DOCUMENT = A9.DOCUMENT), '') AS DOC_COMP
FROM cr_table9 A9
GO

INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) VALUES
('CR001NCPDF', 'CR001', 'PDF', 'FROM cr_view9pdf A7, cr_table9 F7, cr_table1 A1, cr_table2 A2',
 'WHERE A7.COMPANY = ''CR001'' AND F7.DOCUMENT = A7.DOCUMENT AND A1.COMPANY = F7.COMPANY AND A2.DOCUMENT = F7.COMPANY + ''_'' + F7.CLIENTE', '', '', '', '', '', '', '', 0),
('CR001NCPDFDET', 'CR001', 'PDF', 'FROM cr_view9pdf A7, cr_table9det B7, cr_table5 A5',
 'WHERE A7.COMPANY = ''CR001'' AND B7.DOCUMENT = A7.DOCUMENT AND A5.DOCUMENT = B7.PTO', ' ORDER BY ISNULL(B7.ORDENPTOS, 0)', '', '', '', '', '', '', 0)
GO

INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001NCPDF', 'CR001', 1, 'A1.NAME, ''205 0030 440 030 NEG 16 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NCPDF', 'CR001', 2, '''NOTA CRÉDITO No. '' + CAST(F7.DOC_COMP AS VARCHAR(20)), ''205 0060 440 025 NEG 12 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NCPDF', 'CR001', 3, 'CASE WHEN F7.ANNUL = ''S'' THEN ''ANULADA'' ELSE '''' END, ''500 0105 290 018 NEG 11 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NCPDF', 'CR001', 4, '''CLIENTE:'', ''040 0125 090 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 5, 'A2.NAME, ''130 0125 400 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 6, '''NIT / CC:'', ''040 0143 090 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 7, 'A2.PASSW, ''130 0143 400 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 8, '''FECHA:'', ''560 0125 120 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 9, 'SUBSTRING(CONVERT(VARCHAR(8), F7.[NOW], 112), 1, 4) + ''/'' + SUBSTRING(CONVERT(VARCHAR(8), F7.[NOW], 112), 5, 2) + ''/'' + SUBSTRING(CONVERT(VARCHAR(8), F7.[NOW], 112), 7, 2), ''680 0125 110 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 10, '''FACTURA:'', ''560 0143 120 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 11, 'ISNULL((SELECT TOP 1 ISNULL(B.TIP_CONS, '''') + '' '' + B.FACTURA FROM cr_table9det B WHERE B.DOCUMENT = F7.DOCUMENT), ''''), ''680 0143 110 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 12, '''CÓDIGO'', ''040 0165 080 020 NEG 09 CC'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 13, '''DESCRIPCIÓN'', ''120 0165 340 020 NEG 09 CC'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 14, '''CANT.'', ''460 0165 080 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001NCPDF', 'CR001', 15, '''PRECIO'', ''540 0165 120 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001NCPDF', 'CR001', 16, '''TOTAL'', ''660 0165 130 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001NCPDF', 'CR001', 17, '''SUBTOTAL'', ''460 0600 200 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 18, 'ISNULL((SELECT SUM(B.VR_1 * B.VR_5) FROM cr_table9det B WHERE B.DOCUMENT = F7.DOCUMENT), 0), ''660 0600 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCPDF', 'CR001', 19, '''IVA'', ''460 0620 200 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 20, 'ISNULL((SELECT SUM(B.VR_1 * B.VR_5 * ISNULL(B.IVA_PTO, 0) / 100) FROM cr_table9det B WHERE B.DOCUMENT = F7.DOCUMENT), 0), ''660 0620 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCPDF', 'CR001', 21, '''TOTAL NOTA CRÉDITO'', ''460 0640 200 022 NEG 10 CC'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 22, 'F7.TOTAL_NC, ''660 0640 130 022 NEG 10 CC'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCPDF', 'CR001', 23, '''SON:'', ''040 0675 050 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDF', 'CR001', 24, 'F7.TOTAL_NC, ''090 0675 700 018 NOR 09 NN L'', '''', ''''', '', '', '', ''),
('CR001NCPDFDET', 'CR001', 1, 'SUBSTRING(B7.PTO, 6, 20), ''040 188 080 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDFDET', 'CR001', 2, 'A5.DESCR, ''120 188 340 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NCPDFDET', 'CR001', 3, 'B7.VR_5, ''460 188 080 018 NOR 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NCPDFDET', 'CR001', 4, 'B7.VR_1, ''540 188 120 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCPDFDET', 'CR001', 5, 'B7.VR_1 * B7.VR_5, ''660 188 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', '')
GO

-- The electronic debit note's PDF, laid out as the credit note's (its lines have no VAT of their
-- own: the VAT is the total less the lines).
CREATE VIEW cr_view34pdf AS
SELECT A34.DOCUMENT, A34.COMPANY, CAST(A34.DOC_COMP AS VARCHAR(20)) + ISNULL((SELECT TOP 1 B34.TIP_CONS FROM cr_table34det B34 WHERE B34.DOCUMENT = A34.DOCUMENT), '') AS DOC_COMP
FROM cr_table34 A34
GO

INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) VALUES
('CR001NDEPDF', 'CR001', 'PDF', 'FROM cr_view34pdf A7, cr_table34 F7, cr_table1 A1, cr_table2 A2',
 'WHERE A7.COMPANY = ''CR001'' AND F7.DOCUMENT = A7.DOCUMENT AND A1.COMPANY = F7.COMPANY AND A2.DOCUMENT = F7.COMPANY + ''_'' + F7.CLIENTE', '', '', '', '', '', '', '', 0),
('CR001NDEPDFDET', 'CR001', 'PDF', 'FROM cr_view34pdf A7, cr_table34det B7, cr_table5 A5',
 'WHERE A7.COMPANY = ''CR001'' AND B7.DOCUMENT = A7.DOCUMENT AND A5.DOCUMENT = B7.PTO', '', '', '', '', '', '', '', 0)
GO

INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001NDEPDF', 'CR001', 1, 'A1.NAME, ''205 0030 440 030 NEG 16 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 2, '''NOTA DÉBITO No. '' + CAST(F7.DOC_COMP AS VARCHAR(20)), ''205 0060 440 025 NEG 12 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 3, 'CASE WHEN F7.ANNUL = ''S'' THEN ''ANULADA'' ELSE '''' END, ''500 0105 290 018 NEG 11 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 4, '''CLIENTE:'', ''040 0125 090 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 5, 'A2.NAME, ''130 0125 400 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 6, '''NIT / CC:'', ''040 0143 090 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 7, 'A2.PASSW, ''130 0143 400 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 8, '''FECHA:'', ''560 0125 120 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 9, 'SUBSTRING(CONVERT(VARCHAR(8), F7.[NOW], 112), 1, 4) + ''/'' + SUBSTRING(CONVERT(VARCHAR(8), F7.[NOW], 112), 5, 2) + ''/'' + SUBSTRING(CONVERT(VARCHAR(8), F7.[NOW], 112), 7, 2), ''680 0125 110 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 10, '''FACTURA:'', ''560 0143 120 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 11, 'ISNULL((SELECT TOP 1 ISNULL(B.TIP_CONS, '''') + '' '' + B.FACTURA FROM cr_table34det B WHERE B.DOCUMENT = F7.DOCUMENT), ''''), ''680 0143 110 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 12, '''CÓDIGO'', ''040 0165 080 020 NEG 09 CC'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 13, '''DESCRIPCIÓN'', ''120 0165 340 020 NEG 09 CC'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 14, '''CANT.'', ''460 0165 080 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 15, '''PRECIO'', ''540 0165 120 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 16, '''TOTAL'', ''660 0165 130 020 NEG 09 CC'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 17, '''SUBTOTAL'', ''460 0600 200 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 18, 'ISNULL((SELECT SUM(B.VR_1 * B.VR_5) FROM cr_table34det B WHERE B.DOCUMENT = F7.DOCUMENT), 0), ''660 0600 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 19, '''IVA'', ''460 0620 200 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 20, 'F7.TOTAL_ND - ISNULL((SELECT SUM(B.VR_1 * B.VR_5) FROM cr_table34det B WHERE B.DOCUMENT = F7.DOCUMENT), 0), ''660 0620 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 21, '''TOTAL NOTA DÉBITO'', ''460 0640 200 022 NEG 10 CC'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 22, 'F7.TOTAL_ND, ''660 0640 130 022 NEG 10 CC'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 23, '''SON:'', ''040 0675 050 018 NEG 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDF', 'CR001', 24, 'F7.TOTAL_ND, ''090 0675 700 018 NOR 09 NN L'', '''', ''''', '', '', '', ''),
('CR001NDEPDFDET', 'CR001', 1, 'SUBSTRING(B7.PTO, 6, 20), ''040 188 080 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDFDET', 'CR001', 2, 'A5.DESCR, ''120 188 340 018 NOR 09 NN'', '''', ''''', '', '', '', ''),
('CR001NDEPDFDET', 'CR001', 3, 'B7.VR_5, ''460 188 080 018 NOR 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEPDFDET', 'CR001', 4, 'B7.VR_1, ''540 188 120 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEPDFDET', 'CR001', 5, 'B7.VR_1 * B7.VR_5, ''660 188 130 018 NOR 09 NN'', ''##,##0.00'', ''xlRight''', '', '', '', '')
GO
