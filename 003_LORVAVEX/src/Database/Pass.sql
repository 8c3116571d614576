-- Pass database: users and their sessions, project permissions.
-- Reached through CONFIG.PassConnectionString (CONN_STRING_PASS).

-- read by CLS_USUARIO (ExistUsuario_, GetUsuarioByLogin_, GetUsuarioByActiveDirectoryGUID_, GetAllUsuario_), UserEnters/UserExits (SESIONESPW, INISESPW) and ABCP CLS_User.CreateAdminUser; BAJAPW = 1: disabled by the users administration (F8), ExistUsuario_ refuses its login
CREATE TABLE dbUSUARIOS (
    ID int IDENTITY(1,1) PRIMARY KEY,
    LOGINPW varchar(50) NOT NULL,
    PASSPW varchar(250) NULL,
    NOMBREPW varchar(100) NULL,
    NIVELPW int NULL,
    INICPW varchar(20) NOT NULL,
    CORREOPW varchar(100) NULL,
    PUESTOPW int NULL,
    GRUPOPW int NULL,
    GUIDPW varchar(50) NULL,
    SESIONESPW int NULL DEFAULT 0,
    INISESPW datetime NULL,
    BAJAPW bit NULL
)
GO

-- read by ABCP CLS_ProjectPermit.UserHasPermitionToProject(INICPW, project code)
CREATE TABLE dbPERMITPROY (
    INICPW varchar(20) NULL,
    ID_PROYECTO int NULL
)
GO

INSERT INTO dbUSUARIOS (LOGINPW, NOMBREPW, NIVELPW, INICPW) VALUES ('LORVAVEX', 'LORVAVEX', 1, 'LORVAVEX')
GO
