-- Seed of the SQL Server stand-in: the Alta ED blob database that Alta's paramdata (EdMsgBlob) names.
CREATE TABLE EDMsgsXML (EnvelopeID uniqueidentifier, Msg varbinary, zip int);

INSERT INTO EDMsgsXML VALUES ('0b9e1c2d-3e4f-4a5b-8c6d-7e8f90a1b2c3',
  CAST('<?xml version="1.0" encoding="utf-8"?><GTDOutCustomsMark><GTDID>10702020/100625/0001234</GTDID><Decision>10</Decision></GTDOutCustomsMark>' AS BLOB), 0);
INSERT INTO EDMsgsXML VALUES ('1c0f2d3e-4f5a-4b6c-9d7e-8f90a1b2c3d4',
  CAST('<?xml version="1.0" encoding="utf-8"?><GTDRegistration><GTDID>10702020/110625/0001235</GTDID></GTDRegistration>' AS BLOB), 0);
