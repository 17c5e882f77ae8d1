-- Seed of the SQL Server stand-in: an Alta declarations database (only the columns this project's SQL names).
CREATE TABLE Docs (GID uniqueidentifier, REGNUM nvarchar(50), DOCKEY int, DOCTYP nvarchar(10));
CREATE TABLE EDMsgs (EnvelopeID uniqueidentifier, DocGuid uniqueidentifier, NameDS nvarchar(100), MessageType nvarchar(20),
  Result nvarchar(100), PreparationDateTime datetime, InOutDateTime datetime);
CREATE TABLE BossLog (GUID uniqueidentifier, NICK nvarchar(50), IP nvarchar(50), HOST nvarchar(50), НОМЕР int,
  ДОКУМЕНТ nvarchar(10), ДАТА datetime, ВРЕМЯ nvarchar(8));
CREATE TABLE paramdata (section nvarchar(50), value nvarchar(255));
CREATE TABLE CustomsBrokerCertificateList (Organization_OrganizationName nvarchar(255));

INSERT INTO paramdata VALUES ('EdMsgBlob', 'AltaBlob');
INSERT INTO CustomsBrokerCertificateList VALUES ('ООО "Таможенный брокер"');
INSERT INTO Docs VALUES ('6f1c1d4e-0d7b-4f7e-9a51-1b2c3d4e5f60', '10702020/100625/0001234', 1, 'GTD');
INSERT INTO Docs VALUES ('8a2d3e4f-1e8c-4a8f-8b62-2c3d4e5f6071', '10702020/110625/0001235', 2, 'GTD');
INSERT INTO EDMsgs VALUES ('0b9e1c2d-3e4f-4a5b-8c6d-7e8f90a1b2c3', '6f1c1d4e-0d7b-4f7e-9a51-1b2c3d4e5f60', 'Декларация на товары',
  'CMN.11043', 'Выпуск разрешен', '2025-06-10 09:00:00', '2025-06-10 09:30:00');
INSERT INTO EDMsgs VALUES ('1c0f2d3e-4f5a-4b6c-9d7e-8f90a1b2c3d4', '8a2d3e4f-1e8c-4a8f-8b62-2c3d4e5f6071', 'Декларация на товары',
  'CMN.11010', 'Регистрация ДТ', '2025-06-11 10:00:00', '2025-06-11 10:05:00');
INSERT INTO BossLog VALUES ('2d1a3e4f-5a6b-4c7d-8e9f-a0b1c2d3e4f5', 'ivanov', '10.0.0.5', 'WS-05', 1, 'GTD', '2025-06-10 00:00:00', '09:00:00');
