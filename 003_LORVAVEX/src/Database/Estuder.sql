-- Estuder database: menus, option files, permissions, task lists, session variables,
-- bitacora, client configuration, ribbon and shortcuts.
-- Reached through CONFIG.EstuderConnectionString (CONN_STRING_SIST in the main program).

CREATE TABLE dbNIVMEN00 (
    ID int IDENTITY(1,1) PRIMARY KEY,
    IDPADRE00 int NOT NULL,
    CLAVES00 varchar(50) NOT NULL,
    OPCION00 varchar(100) NOT NULL,
    DESCRI00 varchar(250) NOT NULL,
    ACTIVA00 bit NOT NULL,
    ACCESO00 bit NOT NULL,
    PERMIT00 int NOT NULL,
    SISTEM00 int NOT NULL,
    -- program code of the product that owns the option (CLS_MENU.GetMenuInfo -> CLS_MenuInfo.ProgramCode)
    PROGRAMA00 varchar(50) NULL
)
GO

CREATE TABLE dbDBEXEC02 (
    ID int IDENTITY(1,1) PRIMARY KEY,
    TIPO02 varchar(20) NOT NULL,
    RUTA02 varchar(250) NULL,
    ICON02 varbinary(max) NULL
)
GO

CREATE TABLE dbDBFILE01 (
    ID int IDENTITY(1,1) PRIMARY KEY,
    IDPADRE01 int NOT NULL,
    TIPO01 int NOT NULL,
    ARCHIVO01 varchar(250) NULL,
    DESCCT01 varchar(30) NULL,
    DESCLG01 varchar(250) NULL,
    PARAM01 varchar(250) NULL,
    ICONO01 varbinary(max) NULL,
    FHAALTA01 datetime NOT NULL,
    FHAMOD01 datetime NULL,
    USRALTA01 varchar(50) NULL,
    USRMOD01 varchar(50) NULL,
    FHAFILE01 datetime NULL,
    FILELEN01 int NULL,
    UrlDocumentation varchar(250) NULL,
    FILE01 varbinary(max) NULL
)
GO

CREATE TABLE dbPERMITMENU (
    ID int IDENTITY(1,1) PRIMARY KEY,
    INICPW varchar(20) NOT NULL,
    ID_ITEM int NOT NULL,
    PERMISO bit NOT NULL
)
GO

CREATE TABLE dbTASKLIST_HDR (
    TASKLIST_ID int IDENTITY(1,1) PRIMARY KEY,
    TASKLIST_NAME varchar(100) NOT NULL,
    ENABLED_STATUS int NULL,
    CREATE_DATE datetime NULL DEFAULT getdate(),
    CREATE_USER varchar(20) NOT NULL,
    CURRENT_STEP int NULL,
    SILENCE_MODE int NULL
)
GO

CREATE TABLE dbTASKLIST_DET (
    TASKLIST_ID int NOT NULL,
    ITEM_ID int NOT NULL,
    ITEM_DESC varchar(250) NOT NULL,
    ITEM_ORDER int NOT NULL,
    PRE_PROC varchar(8000) NOT NULL,
    POST_PROC varchar(8000) NULL,
    NEXT_ITEM_SUCC int NULL,
    NEXT_ITEM_FAIL int NULL,
    RUN_STATUS int NULL,
    LAST_RUN datetime NULL
)
GO

CREATE TABLE dbTASKLIST_LOG (
    TASKLIST_ID int NOT NULL,
    TASKLIST_NAME varchar(100) NOT NULL,
    ITEM_ID int NOT NULL,
    ITEM_DESC varchar(250) NOT NULL,
    ITEM_ORDER int NOT NULL,
    EVENT_TYPE int NOT NULL,
    EVENT_DATE datetime NOT NULL,
    EVENT_USER varchar(20) NOT NULL,
    EVENT_DESC varchar(500) NOT NULL,
    EVENT_RESULT int NOT NULL
)
GO

CREATE TABLE dbSESS_VARS_CAT (
    MODULE_NAME varchar(20) NULL,
    VAR_NAME varchar(50) NULL,
    VAR_MODE varchar(10) NULL
)
GO

-- read by CLS_SESS_VARS (getSessionId, getVar): VAR_NAME is the full name given to getVar, e.g. REPORTE.REPORT_ID
CREATE TABLE dbSESS_VARS (
    SESSION_ID int NOT NULL,
    VAR_NAME varchar(100) NOT NULL,
    VAR_VALUE varchar(8000) NULL
)
GO

-- read by CLS_MenuPermitions.GetAllUserPermitionsV2 (Permiso2, by the user's PositionCode)
CREATE TABLE dbPERMITPUESTO (
    PUESTOPW int NULL,
    ID_ITEM int NULL,
    PERMISO bit NULL
)
GO

-- read by CLS_MenuPermitions.GetAllUserPermitionsV2 (Permiso3, by the user's GroupCode)
CREATE TABLE dbPERMITGRUPO (
    GRUPOPW int NULL,
    ID_ITEM int NULL,
    PERMISO bit NULL
)
GO

-- read by CLS_RibbonConfiguration.GetSimpleTable (written by the ribbon configuration form)
CREATE TABLE dbRIBBONCONF (
    ID int IDENTITY(1,1) PRIMARY KEY,
    PARENTID int NULL,
    [ORDER] int NULL,
    DESCRIPTION varchar(100) NULL,
    MENUOPTIONID int NULL
)
GO

-- read by CLS_AccesoDirecto (GetAllAccesosDirectosbyUser, delete_, obten_Imagen)
CREATE TABLE dbACCESODIRECTO (
    ID int IDENTITY(1,1) PRIMARY KEY,
    NOMBRE varchar(100) NULL,
    DESCRIPCION varchar(250) NULL,
    ARCHIVO varchar(250) NULL,
    FILENAME varchar(250) NULL,
    PARAMETROS varchar(250) NULL,
    IDFILE int NULL,
    COORDX int NULL,
    COORDY int NULL,
    USUARIO varchar(50) NULL,
    ICONO varbinary(max) NULL
)
GO

-- written by CLS_Bitacora.PushBitacora, read by the bitacora viewer xESC100014
CREATE TABLE dbBITACORA (
    IDUSUARIO int NULL,
    TIPO int NULL,
    DESCRIPCION varchar(250) NULL,
    FECHA datetime NULL DEFAULT getdate()
)
GO

-- read by DataLayer.CLS_CONFIG99.GetConfig and CLS_ClientConfiguration (GetConfig, GetOptionType, UpdateTrainingProject); USERNAME NULL = general row
CREATE TABLE dbCONFIG99 (
    USERNAME varchar(50) NULL,
    CULTUREFORMAT varchar(20) NULL,
    THEME varchar(50) NULL,
    CLIENTNAME varchar(100) NULL,
    ISTRAINING bit NULL,
    LASTPRODUCTIONPROJECTID int NULL,
    OPTIONTYPE int NULL
)
GO

-- read by Estuder.BusinessLayer.CLS_ProductInfo.GetEntityObject
CREATE TABLE dbPRODUCTINFO (
    ESTUDERVERSION varchar(20) NULL
)
GO

INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('WORD')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('EXCEL')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('EXE')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('BOOK')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('ERPT')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('REPORTE')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('VISTA')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('TABLERO')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('WEB')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('ARCHIVO')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('IMPORTAR')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('TABLA')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('LISTA')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('REF_WS')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('TAB_EX')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('CALCS')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('MOD_WS')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('DELREC')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('ACT_BV')
GO
INSERT INTO dbDBEXEC02 (TIPO02) VALUES ('SUBSET')
GO

INSERT INTO dbCONFIG99 (USERNAME, CULTUREFORMAT, THEME, CLIENTNAME, ISTRAINING, LASTPRODUCTIONPROJECTID, OPTIONTYPE) VALUES (NULL, NULL, NULL, NULL, 0, 0, 0)
GO

INSERT INTO dbPRODUCTINFO (ESTUDERVERSION) VALUES ('5.2.7.5')
GO

-- one row per session of variables written by CLS_SESS_VARS.newSession (its id is dbSESS_VARS.SESSION_ID)
CREATE TABLE dbSESSIONS (
    SESSION_ID int IDENTITY(1,1) PRIMARY KEY,
    CREATE_USER varchar(20) NULL,
    CREATE_DATE datetime NULL DEFAULT getdate()
)
GO

-- written and read by the schedule (Alt+A, MINETRA.WinForms.Estuder.Forms.xSchedule): the entries of each user (USUARIO = login)
CREATE TABLE dbAGENDA (
    ID int IDENTITY(1,1) PRIMARY KEY,
    USUARIO varchar(50) NOT NULL,
    FECHA datetime NOT NULL,
    ASUNTO varchar(250) NOT NULL
)
GO
