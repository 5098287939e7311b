-- 004's database (MariaDB dialect): patients, the drug catalog, orders and their lines, bottles,
-- and GetOrders, which hands the reader line the next new order lines.
CREATE DATABASE IF NOT EXISTS POFE;
USE POFE;

CREATE TABLE IF NOT EXISTS PatientMaster (
  PatientId BIGINT PRIMARY KEY,
  Name VARCHAR(20) NOT NULL,
  InsuranceProvider VARCHAR(20) NULL,
  PhysicianName VARCHAR(20) NULL
);

CREATE TABLE IF NOT EXISTS DrugMaster (
  DrugId BIGINT AUTO_INCREMENT PRIMARY KEY,
  DrugName VARCHAR(20) NOT NULL,
  ChemicalName VARCHAR(20) NULL,
  Manufacturer VARCHAR(20) NULL,
  GTIN VARCHAR(14) NULL,
  NDC VARCHAR(10) NULL,
  LotNo VARCHAR(10) NULL,
  ExpDate DATETIME NULL,
  DosageForm VARCHAR(15) NULL,
  IntakeInstr VARCHAR(50) NULL,
  DrugStrength VARCHAR(25) NULL,
  MaxQtyPerBottle FLOAT NOT NULL,
  Dispenser CHAR(1) NOT NULL
);

-- OrderDate is filled by the database when an order is stored.
CREATE TABLE IF NOT EXISTS OrderMaster (
  OrderId BIGINT AUTO_INCREMENT PRIMARY KEY,
  PatientId BIGINT NOT NULL,
  OrderDate DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

-- Status: A new, Q queued, B written at station 1, C dispensed, V verified, E error. A drug
-- that has order lines cannot be deleted.
CREATE TABLE IF NOT EXISTS OrderDetail (
  DetailId BIGINT AUTO_INCREMENT PRIMARY KEY,
  OrderId BIGINT NOT NULL,
  DrugId BIGINT NOT NULL,
  Quantity FLOAT NOT NULL,
  Status CHAR(1) NOT NULL DEFAULT 'A',
  FOREIGN KEY (DrugId) REFERENCES DrugMaster (DrugId)
);

CREATE TABLE IF NOT EXISTS BottleMaster (
  BottleId BIGINT AUTO_INCREMENT PRIMARY KEY,
  DetailId BIGINT NOT NULL,
  QuantityinBottle FLOAT NOT NULL,
  TotalQuantity FLOAT NOT NULL
);

DELIMITER //
CREATE OR REPLACE PROCEDURE GetOrders(IN noOfOrders INT)
BEGIN
  SELECT OrderDetail.DetailId, OrderDetail.DrugId, DrugMaster.Dispenser, OrderDetail.Quantity,
         DrugMaster.MaxQtyPerBottle, OrderDetail.Status
  FROM OrderDetail INNER JOIN DrugMaster ON DrugMaster.DrugId = OrderDetail.DrugId
  WHERE OrderDetail.Status = 'A'
  ORDER BY OrderDetail.DetailId
  LIMIT noOfOrders;
END //
DELIMITER ;
