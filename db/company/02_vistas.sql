-- Views the program reads.

-- Stock movements per product (PEDIDO.Auxiliares: last purchase price and supplier, and the stock as
-- SUM(CANT)). PTO is COMPANY + product code; purchases add, invoiced quantities subtract, stock
-- adjustments add their signed quantity, returns to the supplier (debit notes) subtract.
CREATE VIEW cr_view1 AS
SELECT A16.COMPANY, A16.COMPANY + B16.PTO AS PTO, A16.DOC_COMP, 'COMPRA' AS MVTO,
       B16.CANT, B16.PRECIO, A16.[NOW]
FROM cr_table16 A16, cr_table16det B16
WHERE A16.DOCUMENT = B16.DOCUMENT AND A16.TIPO = 'C'
  AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')
UNION ALL
SELECT A7.COMPANY, B7.PTO, A7.DOC_COMP, 'VENTA' AS MVTO,
       0 - B7.VALOR7, B7.VALOR1, A7.[NOW]
FROM cr_table7 A7, cr_table7det B7
WHERE A7.DOCUMENT = B7.DOCUMENT
  AND (A7.ANNUL IS NULL OR A7.ANNUL <> 'S')
UNION ALL
SELECT A18.COMPANY, A18.COMPANY + A18.PTO, A18.DOC_COMP, 'AJUSTE', A18.CANT, A18.PRECIO, A18.[NOW]
FROM cr_table18 A18
WHERE (A18.ANNUL IS NULL OR A18.ANNUL <> 'S')
UNION ALL
SELECT A17.COMPANY, B17.PTO, A17.DOC_COMP, 'DEVOLUCION', 0 - B17.CANT, B17.PRECIO, A17.[NOW]
FROM cr_table17 A17, cr_table17det B17
WHERE A17.DOCUMENT = B17.DOCUMENT
  AND (A17.ANNUL IS NULL OR A17.ANNUL <> 'S')
GO

-- Invoiced amount per invoice and client (PEDIDO.GuardarGestion: a client's balance is what was invoiced on
-- credit, FORMA_PAGO > 0, less collections and credit notes). APTO is the client's APTO.
CREATE VIEW cr_view3 AS
SELECT A7.COMPANY, A7.CLIENTE AS APTO, A7.DOC_COMP, A7.FORMA_PAGO, A7.TOTAL_FACT AS FACTURADO
FROM cr_table7 A7
WHERE (A7.ANNUL IS NULL OR A7.ANNUL <> 'S')
GO
