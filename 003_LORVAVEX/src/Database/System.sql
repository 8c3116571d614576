-- System database: books and templates catalogue, import configuration, reports, licence,
-- satellites and products. The per-book tables dbENC<n>/dbDET<n>/dbENCV<n>/dbDETV<n> are
-- created at run time by the code and are not in this script.
-- Reached through CONFIG.SystemConnectionString (CONN_STRING_BOOK).

CREATE TABLE dbCONF_BLOQ (
    CVE_BLOQ int IDENTITY(1,1) PRIMARY KEY,
    DES_BLOQ varchar(100) NULL,
    ESTATUS char(1) NULL DEFAULT 'A',
    FOL_INIT int NULL DEFAULT 1,
    FOL_ACT int NULL DEFAULT 0,
    INTERNO bit NULL DEFAULT 0,
    BOOKVIRTUAL bit NULL DEFAULT 0,
    AREATRABAJO bit NULL DEFAULT 0,
    CVE_DOC int NULL,
    EXCEL bit NULL DEFAULT 0
)
GO

-- templates and views; also behind CLS_PLANTILLA (insert returns CVE_DOC as ID_DOC, PLANTILLACOMUN = CommonTemplate) and CLS_EXCEL_IMPORT_LIST (ID_DOC, DESC_DOC)
CREATE TABLE dbCONF_DOC (
    CVE_DOC int IDENTITY(1,1) PRIMARY KEY,
    DESC_DOC varchar(100) NULL,
    PLANTILLAPADRE int NULL DEFAULT 0,
    ESTATUS char(1) NULL DEFAULT 'A',
    CVE_BLOQ int NULL,
    PLANTILLACOMUN int NULL DEFAULT 0
)
GO

-- template fields; also written by CLS_ControlBase.Insert and read by CLS_BLOQUE.GetAllTemplateFields/GetCamposPlantilla (nombre, columna, tipocampo, tiposec)
CREATE TABLE dbDOC_NUM03 (
    CVE_DOC int NULL,
    NOMBRE varchar(128) NULL,
    DESCRIPCION varchar(128) NULL,
    TIPOCAMPO varchar(10) NULL,
    TIPO_SEC char(1) NULL DEFAULT 'E',
    LETRA varchar(5) NULL,
    ORDENCALCULO int NULL,
    FORMULA varchar(4000) NULL,
    TOTALIZABLE int NULL DEFAULT 0,
    COORDX int NULL,
    COORDY int NULL,
    TABINDEX int NULL,
    WIDTH int NULL
)
GO

CREATE TABLE dbMAESTRA (
    CVE_BLOQ int NOT NULL PRIMARY KEY,
    ID_DOC int NOT NULL,
    TAB_ENC varchar(50) NOT NULL,
    TAB_DET varchar(50) NOT NULL
)
GO

CREATE TABLE dbCONF_TRANSFVIRTUAL (
    UCVE_BLOQ int NOT NULL,
    UKEYCOL varchar(128) NOT NULL,
    UUSE_FILE bit NOT NULL,
    UFILE_NAME varchar(250) NOT NULL,
    UWORK_SHEET varchar(100) NOT NULL
)
GO

CREATE TABLE dbEFCONF20 (
    ID int IDENTITY(1,1) PRIMARY KEY,
    NOMBRE20 varchar(100) NULL,
    FORREP20 char(1) NULL,
    ESTATUS char(1) NULL
)
GO

-- listed (TAB_ID, DESCRIP) by the F4 help picker xEBC140012; the whole row is read only by frmExcelImportTrad.DespliegaAyudaF4, which nothing calls
CREATE TABLE dbTAB_EST (
    TAB_ID int IDENTITY(1,1) PRIMARY KEY,
    DESCRIP varchar(100) NULL,
    TABNOM varchar(128) NULL,
    CAMPO1 varchar(128) NULL,
    CAMPO2 varchar(128) NULL,
    CAMPO3 varchar(128) NULL,
    HEADER1 varchar(50) NULL,
    HEADER2 varchar(50) NULL,
    HEADER3 varchar(50) NULL,
    SERVIDOR varchar(100) NULL,
    BASEDATOS varchar(128) NULL,
    USUARIO varchar(50) NULL,
    PASSWORD varchar(50) NULL,
    TIPOBD varchar(10) NULL
)
GO

-- read and written by CLS_EXCEL_IMPORT_CNF / CLS_FILE_VIRTUAL_CNF (New(bookCode, templateCode, bookName), saveConf): one row per book
CREATE TABLE dbCONF_IMPORT (
    BOOKCODE int NOT NULL PRIMARY KEY,
    TEMPLATECODE int NULL,
    BOOKNAME varchar(100) NULL,
    WORKSHEETNAME varchar(100) NULL,
    LASTFILEIMPORTED varchar(250) NULL,
    LASTIMPORTDATE datetime NULL
)
GO

-- read and written by CLS_EXCEL_IMPORT_CNF / CLS_FILE_VIRTUAL_CNF: one row per sheet column (ColumnCode = COLUMNINDEX of the rows with INCLUDECOLUMN 'I')
CREATE TABLE dbCONF_IMPORT_COL (
    BOOKCODE int NULL,
    COLUMNINDEX int NULL,
    COLUMNNAME varchar(128) NULL,
    ORIGINALNAME varchar(128) NULL,
    COLUMNTYPE char(1) NULL,
    INCLUDECOLUMN char(1) NULL,
    KEYCOLUMN varchar(2) NULL
)
GO

-- read by CLS_CONFIGIMPORTEXCEL.getConfigTable2(template id): prompts of a common template
CREATE TABLE dbCONF_PROMPT (
    CVE_DOC int NULL,
    NUM_DOC int NULL,
    PROMPT varchar(100) NULL
)
GO

-- written by CLS_FileAttach.Save (CLS_FileAttachInfo)
CREATE TABLE dbFILEATTACH (
    PROGRAMSEC varchar(50) NULL,
    IDSEC int NULL,
    FILENAME varchar(250) NULL,
    CONTENTTYPE varchar(20) NULL,
    ATTACHDATE datetime NULL,
    FILEDATA varbinary(max) NULL
)
GO

-- read by CLS_Reportes.getAllReports (ID, NOMBRE) and by EjecutaReportes CLS_Report.PerformReport (NOMBRE = report name,
-- CONSULTA = its query on this database, FILTRO01..FILTRO10 = the prompts of its filters). The query takes the answer
-- to filter n as parameter @FILTROnn (NULL when not given) and the document number as @NUM_DOC (NULL when not given),
-- e.g. WHERE (@FILTRO01 IS NULL OR CLIENTE = @FILTRO01) AND (@NUM_DOC IS NULL OR NUM_DOC = @NUM_DOC)
CREATE TABLE dbREPORTES (
    ID int IDENTITY(1,1) PRIMARY KEY,
    NOMBRE varchar(100) NULL,
    CONSULTA text NULL,
    FILTRO01 varchar(100) NULL,
    FILTRO02 varchar(100) NULL,
    FILTRO03 varchar(100) NULL,
    FILTRO04 varchar(100) NULL,
    FILTRO05 varchar(100) NULL,
    FILTRO06 varchar(100) NULL,
    FILTRO07 varchar(100) NULL,
    FILTRO08 varchar(100) NULL,
    FILTRO09 varchar(100) NULL,
    FILTRO10 varchar(100) NULL
)
GO

-- read by InternalBooks.CLS_PolicyBAL.GetSimpleHelpTable
CREATE TABLE dbPOLIZAS (
    ID int IDENTITY(1,1) PRIMARY KEY,
    NOMBRE varchar(100) NULL
)
GO

-- read by CLS_AlertasConfigBAL.VerifyNewAlerts (alerts due for a user; INICPW NULL = every user)
CREATE TABLE dbALERTAS_CONF (
    ID int IDENTITY(1,1) PRIMARY KEY,
    DESCRIPCION varchar(250) NULL,
    INICPW varchar(20) NULL,
    FECHA datetime NULL,
    ESTATUS char(1) NULL
)
GO

-- read by CLS_LIC_LOCAL.ReadLicInfo(LicenseObjectId)/ValidateLicInfo and CLS_LocalLicense.GetEntityObject; written by CLS_Project.SaveLicenseToLocalServer
CREATE TABLE dbLIC_LOCAL (
    LICENSEOBJECTID varchar(50) NULL,
    ISLIBRARY char(1) NULL,
    LASTUPDATE datetime NULL,
    ENABLED bit NULL
)
GO

-- read by CLS_SatelliteBAL.GetSatellites (CLS_SatelliteInfo)
CREATE TABLE dbSATELITES (
    PROGRAMCODE varchar(50) NULL,
    VERSION varchar(20) NULL,
    EXPIRATIONDATE datetime NULL,
    SERIALKEY varchar(100) NULL,
    LICENSEENABLED bit NULL
)
GO

-- read by InternalBooks.CLS_ProductoSatelliteBAL.GetProductos (CLS_ProductoSatelliteInfo)
CREATE TABLE dbPRODUCTOS (
    NAME varchar(50) NULL,
    EXEFILE varchar(250) NULL,
    VERSION varchar(20) NULL,
    ICON text NULL,
    URL varchar(250) NULL,
    TIPOINSTALACION int NULL,
    PRODUCTOSPORBLOQUEAR varchar(250) NULL,
    URLBOLETIN varchar(250) NULL
)
GO
