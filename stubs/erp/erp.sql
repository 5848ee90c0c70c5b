-- Replaces the company database (ERP) that the add-in queries: Util.GetThen reads the rules
-- tables, HasSN, HasErpNum and HasExistingFileNum read the material table. stubs/erp/start loads
-- this file into the database erp on 127.0.0.1; loading it again resets the rows.

CREATE DATABASE IF NOT EXISTS erp CHARACTER SET utf8mb4;
USE erp;

-- Lap-joint holes by bar width (mm), read by GetThen("搭接孔", {"Width": ...}).
DROP TABLE IF EXISTS 搭接孔;
CREATE TABLE 搭接孔 (
    Width INT PRIMARY KEY,
    孔径 INT NOT NULL,
    孔长 INT NOT NULL,
    初始孔长度方向位置 INT NOT NULL,
    初始孔宽度方向位置 INT NOT NULL,
    孔数 INT NOT NULL,
    孔距 INT NOT NULL
);
INSERT INTO 搭接孔 VALUES
    (40, 13, 13, 20, 20, 1, 0),
    (60, 13, 13, 15, 15, 2, 30),
    (80, 13, 20, 20, 20, 4, 40),
    (100, 17, 17, 25, 25, 4, 50);

-- Material numbers, matched on the part's Description (Design Tracking Properties). A number
-- in this table is taken.
DROP TABLE IF EXISTS 物料;
CREATE TABLE 物料 (
    物料号 VARCHAR(64) PRIMARY KEY,
    描述 VARCHAR(255) NOT NULL
);
INSERT INTO 物料 VALUES
    ('A12.345.6001', '铜排 TMY-10x60 L=300'),
    ('A12.345.6007', '铜排 TMY-10x100 L=800'),
    ('B20.100.1001', '铜排 TMY-8x80 L=500');
