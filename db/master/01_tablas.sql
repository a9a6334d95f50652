-- Local contingency catalog (master on the local server): the tables the program copies from the
-- company database (inicio sincronizar), the invoices made offline, and the local licence row.
-- The program carries this script and runs it on the user's local server to create the tables
-- that are missing (CLIENTE.actualizaciones_bases_de_datos), so each table is created only when
-- it does not exist.

-- Invoices made while working only against the local server (PEDIDO.GuardarFacturaLocal), sent up later
-- (PEDIDO.Load). Its own spellings: Company, CAUSE_ANNUL, NOW_ANNUL, USER_ANNUL, P_VERS_ANU.
-- CadenaFra holds the packed invoice lines.
IF OBJECT_ID('cr_table7') IS NULL
CREATE TABLE cr_table7 (
    DOCUMENT INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    DOC_COMP INT,
    [NOW] DATETIME DEFAULT GETDATE(),
    Company VARCHAR(10),
    CAUSE_ANNUL VARCHAR(200),
    ANNUL VARCHAR(1),
    NOW_ANNUL DATETIME,
    USER_ANNUL VARCHAR(100),
    P_VERS_ANU VARCHAR(20),
    TIP_CONS VARCHAR(20),
    CLIENTE VARCHAR(20),
    VENDEDOR VARCHAR(10),
    FECHA_FRA DATETIME,
    FORMA_PAGO VARCHAR(20),
    CAMPO1 VARCHAR(30),
    CAMPO2 VARCHAR(100),
    TOTAL_FACT FLOAT,
    DCTO FLOAT,
    VALT1 FLOAT,
    VALT2 FLOAT,
    VALT3 FLOAT,
    VALT4 FLOAT,
    VALT5 FLOAT,
    RTE_ICA FLOAT,
    IMP VARCHAR(1),
    OBSERV VARCHAR(500),
    CadenaFra VARCHAR(MAX),
    P_VERS VARCHAR(20),
    NOW_MODIFI DATETIME,
    USER_MODIFIC VARCHAR(100),
    P_VERS_MODIF VARCHAR(20)
)
GO

-- Banks and cash boxes of the company (DOCUMENT = COMPANY + code).
IF OBJECT_ID('Banco') IS NULL
CREATE TABLE Banco (
    Company VARCHAR(10),
    DOCUMENT VARCHAR(30)
)
GO

-- Bar codes of products (PTO the product code without company).
IF OBJECT_ID('Barras') IS NULL
CREATE TABLE Barras (
    DOC_COMP INT,
    Company VARCHAR(10),
    PTO VARCHAR(30),
    CODE1 VARCHAR(100)
)
GO

-- Clients (from cr_table2; PASSW is the client's identification number).
IF OBJECT_ID('Cliente') IS NULL
CREATE TABLE Cliente (
    Company VARCHAR(10),
    APTO VARCHAR(20),
    PASSW VARCHAR(100),
    [NAME] VARCHAR(150),
    TIPO VARCHAR(2),
    PHONE1 VARCHAR(30),
    PHONE2 VARCHAR(30),
    ADRESS2 VARCHAR(200),
    MAIL VARCHAR(100),
    DCTO FLOAT,
    DAYS INT,
    rte_fte FLOAT,
    rte_iva FLOAT,
    rte_ica FLOAT,
    TIP_TRIB VARCHAR(2)
)
GO

-- Local licence row: Mail and ActualUltFecha are encrypted (Simple3Des) user and expiry date.
IF OBJECT_ID('Company') IS NULL
CREATE TABLE Company (
    Company VARCHAR(10),
    Mail VARCHAR(200),
    ActualUltFecha VARCHAR(200)
)
GO

-- Numbering series (from cr_table30) with the local counter consLocal.
IF OBJECT_ID('Consecutivos') IS NULL
CREATE TABLE Consecutivos (
    T_C VARCHAR(20),
    Company VARCHAR(10),
    num_ini BIGINT,
    num_fin BIGINT,
    res VARCHAR(50),
    copias INT,
    IVA FLOAT,
    sel VARCHAR(1),
    VIGENCIA DATETIME,
    texto1 VARCHAR(500),
    texto2 VARCHAR(500),
    texto3 VARCHAR(500),
    titulo VARCHAR(100),
    Neifra VARCHAR(20),
    consLocal INT,
    HAB_CysaRio VARCHAR(1)
)
GO

-- Products (from cr_table5; DOCUMENT = COMPANY + code).
IF OBJECT_ID('Novd') IS NULL
CREATE TABLE Novd (
    Company VARCHAR(10),
    DOCUMENT VARCHAR(30),
    DESCR VARCHAR(200),
    PRICE1 FLOAT,
    PRICE2 FLOAT,
    GRUPO1 VARCHAR(50),
    GRUPO2 VARCHAR(50),
    GRUPO3 VARCHAR(50),
    OBSERV VARCHAR(500),
    BODEGA VARCHAR(30),
    UND_MED VARCHAR(20),
    invMax FLOAT,
    invMin FLOAT,
    tiempoRep FLOAT,
    Iva FLOAT,
    Promedio_mens FLOAT,
    REFERENCIA VARCHAR(50)
)
GO

-- Local copies of the invoice print layout (cr_parametro rows of form FACTURAIMP_L).
IF OBJECT_ID('parametro') IS NULL
CREATE TABLE parametro (
    CONTROL VARCHAR(100),
    COMPANY VARCHAR(10),
    NOMBRE VARCHAR(200),
    [HEIGHT] INT,
    [LEFT] INT,
    [TOP] INT,
    [WIDTH] INT,
    CARACT INT,
    TAMLETRA FLOAT,
    TIPFONT VARCHAR(50),
    ALIGNMENT VARCHAR(20),
    TEXTCOLOR VARCHAR(30),
    BackColor VARCHAR(30),
    TIPDATO VARCHAR(20),
    INDEX_C INT,
    TEXTOHELP VARCHAR(1000),
    FORMULARIO VARCHAR(50)
)
GO

-- Local copies of the invoice print definitions (cr_parametrorep).
IF OBJECT_ID('parametrorep') IS NULL
CREATE TABLE parametrorep (
    [NAME] VARCHAR(150),
    COMPANY VARCHAR(10),
    CLASS VARCHAR(100),
    TABLESREPORT VARCHAR(MAX),
    CRITERIAREPORT VARCHAR(MAX),
    ORDERBYREPORT VARCHAR(MAX),
    FILTER1 VARCHAR(500),
    FILTER2 VARCHAR(500),
    TITTLE VARCHAR(200),
    DBTITTLE VARCHAR(200),
    FILTERDATE VARCHAR(100),
    SUBDETALLE VARCHAR(200),
    ORDEN INT
)
GO

-- Local copies of the invoice print fields (cr_parametrorepdet).
IF OBJECT_ID('parametrorepdet') IS NULL
CREATE TABLE parametrorepdet (
    [NAME] VARCHAR(150),
    COMPANY VARCHAR(10),
    ORDER_REPORT INT,
    FIELD_REPORT VARCHAR(MAX),
    ALIAS_REPORT VARCHAR(100),
    WIDTH_REPORT VARCHAR(20),
    FORMAT_REPORT VARCHAR(50),
    ALIGNMENT_REPORT VARCHAR(20)
)
GO
