-- The login that the parts' configurations use on the SQL Server stand-in (user rfid, password rfid).
CREATE USER IF NOT EXISTS 'rfid'@'localhost' IDENTIFIED BY 'rfid';
CREATE USER IF NOT EXISTS 'rfid'@'%' IDENTIFIED BY 'rfid';
GRANT ALL PRIVILEGES ON *.* TO 'rfid'@'localhost';
GRANT ALL PRIVILEGES ON *.* TO 'rfid'@'%';
