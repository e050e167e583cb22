-- Seed of the database behind the stand-in for Microsoft SQL Server (SQLite SQL, put through the T-SQL rewrite).
-- The tables of the ERP with a few rows, and the EDI tables at catalogue version 2, declared as
-- cl_DataBaseUpdate.CriarTabelas declares them once the stand-in has rewritten the T-SQL:
-- nvarchar(max) becomes nvarchar(2147483647), and text compares case-insensitively (COLLATE NOCASE).
-- Dates are text in the form yyyy-MM-dd HH:mm:ss. Comments here hold no quote, which the rewrite would take as a literal.

CREATE TABLE Fornec (Codigo nvarchar(15) NOT NULL PRIMARY KEY, Nome nvarchar(100), INACTIVO int NOT NULL DEFAULT 0);
INSERT INTO Fornec VALUES
 ('F001', 'Ferragens do Norte, Lda', 0),
 ('F002', 'Madeiras Silva & Filhos, SA', 0),
 ('F003', 'Tintas Lusitanas, Lda', 0),
 ('F004', 'Parafusos Rápidos, Lda', -1),
 ('F005', 'Cimentos do Centro, SA', 0),
 ('F006', 'Vidraria Antiga, Lda', -1);

CREATE TABLE Artigos (Codigo nvarchar(20) NOT NULL PRIMARY KEY, Nome nvarchar(100), ArtouDes int NOT NULL DEFAULT 0);
INSERT INTO Artigos VALUES
 ('A001', 'Parafuso sextavado M8', 0),
 ('A002', 'Tábua de pinho 2m', 0),
 ('A003', 'Tinta branca 5L', 0),
 ('A004', 'Cimento 25kg', 0),
 ('A005', 'Vidro simples 4mm', -1);

CREATE TABLE DocGcCab (TpDoc nvarchar(10) NOT NULL, Serie nvarchar(15) NOT NULL, NNumDoc int NOT NULL, Data datetime,
 Terceiro nvarchar(15), tpterc int, nvias int, [Convert] int, TotDoc float, Base1 float, Base2 float, Base3 float, Base4 float);
INSERT INTO DocGcCab VALUES
 ('ENF', 'A', 1, '2025-03-10 00:00:00', 'F001', 1, 0, 0, 1230.00, 1000.00, 0, 0, 0),
 ('ENF', 'A', 2, '2025-06-21 00:00:00', 'F002', 1, 0, 0, 615.00, 300.00, 200.00, 0, 0),
 ('ENF', 'A', 3, '2025-11-05 00:00:00', 'F003', 1, 0, 0, 246.00, 200.00, 0, 0, 0),
 ('ENF', 'A', 1, '2026-01-15 00:00:00', 'F001', 1, 0, 0, 369.00, 300.00, 0, 0, 0),
 ('ENF', 'A', 2, '2026-02-10 00:00:00', 'F005', 1, 0, 0, 1845.00, 1500.00, 0, 0, 0),
 ('ENF', 'A', 3, '2026-03-02 00:00:00', 'F002', 1, 0, 0, 492.00, 400.00, 0, 0, NULL),
 ('ENF', 'B', 1, '2026-02-20 00:00:00', 'F001', 1, 0, -1, 123.00, 100.00, 0, 0, 0),
 ('FNC', 'A', 1, '2026-01-20 00:00:00', 'F001', 1, 0, 0, 369.00, 300.00, 0, 0, 0),
 ('FFO', 'A', 4, '2026-02-11 00:00:00', 'F002', 1, 0, 0, 61.50, 50.00, 0, 0, 0);

CREATE TABLE isi_Sistema (Numero int NOT NULL PRIMARY KEY, VersaoCatalogo int);
INSERT INTO isi_Sistema VALUES (82, 2);

CREATE TABLE isi_EDIF_Utilizadores( [CodUtil] nvarchar(9) Not NULL, [Nome] nvarchar(50) NULL, [Password] nvarchar(8) NULL, [Nivel] [Int] NULL,
 [Forn_Autoriz] nvarchar(100) NULL, Constraint [PK_isi_EDIF_Utilizadores] PRIMARY KEY ([CodUtil] Asc));
-- Password: Geral.Base.Encripta("admin"), each character moved up by 3 + (position Mod 5).
INSERT INTO isi_EDIF_Utilizadores VALUES ('ADMIN', 'Administrador', 'dhrou', 2, NULL);

CREATE TABLE isi_EDIF_Forn( [CodFornec] nvarchar(15) Not NULL, [EDI_ENF_Ativo] Bit Not NULL,
 Constraint [PK_isi_EDIF_Forn] PRIMARY KEY ([CodFornec] Asc));
INSERT INTO isi_EDIF_Forn VALUES ('F001', 1), ('F002', 1), ('F003', 0), ('F006', 1);

CREATE TABLE isi_EDIF_Config( [Numero] [smallint] Not NULL, [FTP_Host] nvarchar(2147483647) NULL, [FTP_Protocolo] nvarchar(10) NULL,
 [FTP_Port] nvarchar(50) NULL, [FTP_User] nvarchar(2147483647) NULL, [FTP_Pass] nvarchar(2147483647) NULL,
 [FTP_RemoteDir_ENF] nvarchar(2147483647) NULL, [FTP_RemoteDir_CENF] nvarchar(2147483647) NULL,
 [FTP_LocalDir_ENF] nvarchar(2147483647) NULL, [FTP_LocalDir_CENF] nvarchar(2147483647) NULL,
 Constraint [PK_isi_EDIF_Config] PRIMARY KEY ([Numero] Asc));
