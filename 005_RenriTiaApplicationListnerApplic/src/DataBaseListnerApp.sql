-- 005's database (MariaDB dialect): one FilterEventData row per tag of a filter's events.
CREATE DATABASE IF NOT EXISTS RFIDListener;
CREATE TABLE IF NOT EXISTS RFIDListener.FilterEventData (
  FilterID VARCHAR(50),
  FilterName VARCHAR(100),
  ReaderID VARCHAR(50),
  ReaderName VARCHAR(100),
  AntennaID VARCHAR(50),
  AntennaName VARCHAR(100),
  Date VARCHAR(15),
  Time VARCHAR(15),
  Ticks BIGINT,
  TagSN VARCHAR(30),
  VendorName VARCHAR(30),
  TagName VARCHAR(30),
  Description VARCHAR(50),
  TagDataBytes VARBINARY(110),
  TagDataXml VARCHAR(1000),
  EPCTagURN VARCHAR(100)
);
