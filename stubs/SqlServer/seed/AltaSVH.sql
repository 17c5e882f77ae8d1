-- Seed of the SQL Server stand-in: an Alta SVH warehouse database (only the columns this project's SQL names).
CREATE TABLE CONTACT (contact int, type int, inn nvarchar(12), name nvarchar(255), notes nvarchar(255), email nvarchar(100),
  country nvarchar(3), address1 nvarchar(255), man nvarchar(100), ndog nvarchar(50), postdate datetime);
CREATE TABLE PROP_ENT (id int, nid int, dateen datetime, timeen nvarchar(5), ncar nvarchar(20), truck nvarchar(50), trailer nvarchar(50),
  ntir nvarchar(50), dtir datetime, goods nvarchar(255), new1 nvarchar(255), drv_man nvarchar(100), contact int, rec nvarchar(255),
  aim nvarchar(50), area_id nvarchar(10), pplace nvarchar(10), area_id_n nvarchar(10), pplace_n nvarchar(10), f_tent nvarchar(1),
  f_plomb nvarchar(1), f_radio nvarchar(1), posted bit, postdate datetime);
CREATE TABLE PROP_ENT1_SUB (main_id int, sub_id nvarchar(50), sub_tp nvarchar(10), trec int, tname nvarchar(255), sub_date datetime);
CREATE TABLE PROP_EXT (id int, dateex datetime, timeex nvarchar(5), id_ent int, postdate datetime);
CREATE TABLE REG_MAIN (id int, pnid int, nid int, propusk nvarchar(20), date datetime, uved_time nvarchar(5), rdate datetime, rtime nvarchar(5),
  ncar nvarchar(20), car_type nvarchar(10), new1 nvarchar(255), drv_man nvarchar(100), drv_man_post nvarchar(100), iarea_id nvarchar(10),
  iplace nvarchar(10), tcmr_tp nvarchar(10), tcmr nvarchar(50), tcmr_date datetime, uved_type nvarchar(10), nlic nvarchar(50),
  tr_end_date datetime, tr_end_time nvarchar(5), f_into nvarchar(1), posted bit, postdate datetime);
CREATE TABLE REG_SUB (main_id int, sub_id nvarchar(50), sub_tp nvarchar(10), receiver int, rname nvarchar(255), cmr_tp nvarchar(10),
  cmr nvarchar(50), cmr_date datetime, key_id nvarchar(50), ids nvarchar(50), guid_sub nvarchar(50), tnved nvarchar(10), goods nvarchar(255),
  price float, curr nvarchar(3), weight float, packs int, price_f float, weight_f float, packs_f int, nkont nvarchar(20), sub_date datetime);
CREATE TABLE REG_SUB1 (main_id int, key_id nvarchar(50), ids nvarchar(50), type_doc nvarchar(10), invtnved nvarchar(10), igoods nvarchar(255),
  invprice float, invcurr nvarchar(3), invweight float, invpacks int);
CREATE TABLE REG_AKT1 (guid uniqueidentifier, ids nvarchar(50), ndo1 nvarchar(50), ntir nvarchar(50), date_v datetime, timedo1 nvarchar(5),
  area_id nvarchar(10), place nvarchar(10), into_svh nvarchar(1), date_wh datetime, time_wh nvarchar(5), postdate datetime);
CREATE TABLE REG_KOMAKT (id int, kakt nvarchar(20), key_id nvarchar(50), ddate datetime, atime nvarchar(5), ndo1 nvarchar(50), postdate datetime);
CREATE TABLE REG_OST1 (key_id nvarchar(50), date_v datetime, timeout nvarchar(5), ndo1 nvarchar(50), postdate datetime);
CREATE TABLE JR_SVH (key_id nvarchar(50), g35ost float, g35out float);
CREATE TABLE ED2Msgs (EnvelopeID uniqueidentifier, DocGuid uniqueidentifier, NameDS nvarchar(100), MessageType nvarchar(20), Result nvarchar(100),
  PreparationDateTime datetime, InOutDateTime datetime, treg_num nvarchar(50), msg varbinary, zip int);

INSERT INTO CONTACT VALUES (111111, 1, '7701234567', 'ООО "Ромашка"', '', 'info@romashka.example', '643', 'РОССИЯ', '', 'Д-17', '2025-06-01 08:00:00');
INSERT INTO CONTACT VALUES (111112, 1, '770123456789', 'ИП Иванов И.И.', '', 'ivanov@mail.example', '643', 'РОССИЯ', '', 'Д-18', '2025-06-02 08:00:00');
INSERT INTO PROP_ENT (id, nid, dateen, timeen, ncar, ntir, new1, contact, rec, aim, posted, postdate)
  VALUES (111111, 1, '2025-06-10 00:00:00', '09:15', 'А123ВС77', 'TIR-0001', 'ООО "Перевозчик"', 111111, 'ООО "Ромашка"', 'доставка груза', 1, '2025-06-10 09:20:00');
INSERT INTO PROP_ENT1_SUB VALUES (111111, 'CMR-0001', '02015', 111112, 'ИП Иванов И.И.', '2025-06-09 00:00:00');
INSERT INTO ED2Msgs VALUES ('3e2b4f5a-6b7c-4d8e-9fa0-b1c2d3e4f5a6', '4f3c5a6b-7c8d-4e9f-a0b1-c2d3e4f5a6b7', 'Уведомление о выпуске', 'CMN.13014',
  'Выпуск разрешен', '2025-06-12 11:00:00', '2025-06-12 11:05:00', '10702020/120625/0001240',
  CAST('<?xml version="1.0" encoding="utf-8"?><WHGoodOut><ProduceDocuments><PrDocumentNumber>10702020/120625/0001240</PrDocumentNumber></ProduceDocuments><SendDate>2025-06-12</SendDate><SendTime>11:00:00</SendTime><ReleaseDate>2025-06-12</ReleaseDate><Comments></Comments><DeliveryGoods><Consignee><OrganizationName>ООО "Ромашка"</OrganizationName><RFOrganizationFeatures><INN>7701234567</INN><KPP>770101001</KPP></RFOrganizationFeatures></Consignee><GoodInfo><GoodsTNVEDCode>8471300000</GoodsTNVEDCode><InvoiceCost>1500.00</InvoiceCost><CurrencyCode>840</CurrencyCode><BruttoVolQuant><GoodsQuantity>120.5</GoodsQuantity><MeasureUnitQualifierCode>166</MeasureUnitQualifierCode></BruttoVolQuant><TransportDoc><PrDocumentName>CMR</PrDocumentName><PrDocumentNumber>CMR-0001</PrDocumentNumber><PrDocumentDate>2025-06-09</PrDocumentDate></TransportDoc></GoodInfo></DeliveryGoods></WHGoodOut>' AS BLOB), 0);
