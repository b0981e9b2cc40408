-- Schema and sample rows of the core-banking stand-in (database kaplink) and the provisions
-- stand-in (database rmg). Amounts are in minor units (the program divides by 100), dates are
-- 7-digit CYYMMDD numbers (1261130 is 30 November 2026), codes are text.
DROP DATABASE IF EXISTS kaplink;
DROP DATABASE IF EXISTS rmg;
DROP USER IF EXISTS 'efass'@'localhost', 'efass'@'127.0.0.1';
CREATE DATABASE kaplink;
CREATE DATABASE rmg;
-- The objects browser (EfassObjects) sends the password in single quotes, which the bank's driver
-- took off; this user takes it either way.
CREATE USER 'efass'@'localhost' IDENTIFIED VIA mysql_native_password USING PASSWORD('efass')
  OR mysql_native_password USING PASSWORD('''efass''');
CREATE USER 'efass'@'127.0.0.1' IDENTIFIED VIA mysql_native_password USING PASSWORD('efass')
  OR mysql_native_password USING PASSWORD('''efass''');
GRANT ALL ON kaplink.* TO 'efass'@'localhost';
GRANT ALL ON rmg.* TO 'efass'@'localhost';
GRANT ALL ON kaplink.* TO 'efass'@'127.0.0.1';
GRANT ALL ON rmg.* TO 'efass'@'127.0.0.1';
USE kaplink;

-- Customers
CREATE TABLE gfpf (gfcpnc VARCHAR(6), gfcun VARCHAR(35));
-- Current and savings accounts: branch scab, basic number scan, suffix scas
CREATE TABLE scpf (scab VARCHAR(4), scan VARCHAR(6), scas VARCHAR(3), scshn VARCHAR(15),
  scact VARCHAR(2), scctp VARCHAR(2), scsac VARCHAR(2), scccy VARCHAR(3), scp4r VARCHAR(3),
  scacd INT, scai01 VARCHAR(1), scai VARCHAR(1), scbal BIGINT, scsuma BIGINT, scodl BIGINT,
  scled INT);
-- Account transaction history
CREATE TABLE sapf (saab VARCHAR(4), saan VARCHAR(6), saas VARCHAR(3), sapod INT, satcd VARCHAR(3),
  saama BIGINT);
-- Deals (v5tdt: D deposit, L loan)
CREATE TABLE v5pf (v5abd VARCHAR(4), v5and VARCHAR(6), v5asd VARCHAR(3), v5brnm VARCHAR(4),
  v5dlp VARCHAR(3), v5dlr VARCHAR(13), v5brr VARCHAR(2), v5drr VARCHAR(2), v5rat DECIMAL(11,7),
  v5mdt INT, v5tdt VARCHAR(1), v5arc VARCHAR(1));
CREATE TABLE otpf (otbrnm VARCHAR(4), otdlp VARCHAR(3), otdlr VARCHAR(13), otdla BIGINT,
  otdla2 BIGINT, otmdt INT, otsdte INT);
CREATE TABLE ospf (osbrnm VARCHAR(4), osdlp VARCHAR(3), osdlr VARCHAR(13), oscanr VARCHAR(1));
-- Branches
CREATE TABLE capf (cabbn VARCHAR(4), cabrn VARCHAR(35));
-- Account codes
CREATE TABLE c6pf (c6acd INT, c6ann VARCHAR(35));
-- Loan repayment schedules
CREATE TABLE s5pf (s5ab VARCHAR(4), s5an VARCHAR(6), s5as VARCHAR(3), s5ratd INT, s5brrd VARCHAR(2), s5drrd VARCHAR(2));
CREATE TABLE obpf (obactb VARCHAR(2), obdpd VARCHAR(35));
-- Base and differential rates
CREATE TABLE d4pf (d4brr VARCHAR(2), d4brar DECIMAL(11,7));
CREATE TABLE d5pf (d5drr VARCHAR(2), d5drar DECIMAL(11,7));

INSERT INTO gfpf VALUES ('000101', 'ADEBAYO STORES LTD'), ('000102', 'BELLO OKAFOR'),
  ('000201', 'CHIDI FARMS PLC'), ('000202', 'DANJUMA ABUBAKAR');
INSERT INTO capf VALUES ('0001', 'HEAD OFFICE BRANCH'), ('0002', 'MARINA BRANCH');
INSERT INTO c6pf VALUES (1, 'CURRENT ACCOUNTS'), (2, 'SAVINGS ACCOUNTS'), (3, 'DOMICILIARY ACCOUNTS');
INSERT INTO scpf VALUES
  ('0001', '000101', '001', 'ADEBAYO STORES', 'CA', 'CO', '01', 'NGN', '100', 1, 'N', 'N', 150000000, 0, 0, 1261130),
  ('0001', '000102', '001', 'BELLO OKAFOR',   'SA', 'IN', '02', 'NGN', '100', 2, 'N', 'N', 25000000, 500000, 0, 1261128),
  ('0001', '000101', '002', 'ADEBAYO STORES', 'DA', 'CO', '03', 'USD', '100', 3, 'Y', 'N', 1000000, 0, 0, 1261115),
  ('0002', '000201', '001', 'CHIDI FARMS',    'CA', 'CO', '01', 'NGN', '200', 1, 'N', 'N', -40000000, 0, -50000000, 1261120),
  ('0002', '000202', '001', 'DANJUMA A',      'SA', 'IN', '02', 'NGN', '200', 2, 'N', 'N', 12000000, 0, 0, 1261125),
  ('0002', '000201', '002', 'CHIDI FARMS',    'DA', 'CO', '03', 'USD', '200', 3, 'Y', 'N', 500000, 0, 0, 1261101);
INSERT INTO sapf VALUES ('0002', '000201', '001', 1261120, '510', 10000000),
  ('0001', '000101', '001', 1261130, '510', 20000000);
INSERT INTO v5pf VALUES
  ('0001', '000101', '001', '0001', 'FDN', '0001FDN000001', 'B1', 'D1', 12.5, 1270215, 'D', ' '),
  ('0002', '000202', '001', '0002', 'FDN', '0002FDN000001', 'B1', 'D1', 11.0, 1270601, 'D', ' ');
INSERT INTO otpf VALUES ('0001', 'FDN', '0001FDN000001', 30000000, 30000000, 1270215, 1261101),
  ('0002', 'FDN', '0002FDN000001', 8000000, 8000000, 1270601, 1261001);
INSERT INTO ospf VALUES ('0001', 'FDN', '0001FDN000001', ' '), ('0002', 'FDN', '0002FDN000001', ' ');
INSERT INTO s5pf VALUES ('0002', '000201', '001', 1270131, 'B1', 'D1');
INSERT INTO obpf VALUES ('CA', 'CURRENT ACCOUNT OVERDRAFT');
INSERT INTO d4pf VALUES ('B1', 10.0);
INSERT INTO d5pf VALUES ('D1', 2.5);

USE rmg;
CREATE TABLE tblMonthlyProvisions (branch VARCHAR(4), scab VARCHAR(4), scan VARCHAR(6), scas VARCHAR(3),
  accountName VARCHAR(35), cbnsector VARCHAR(10), rundate VARCHAR(10), classification VARCHAR(1),
  balance DECIMAL(18,2), provision DECIMAL(18,2), LastCreditDate DATETIME);
INSERT INTO tblMonthlyProvisions VALUES ('0002', '0002', '000201', '001', 'CHIDI FARMS PLC', 'AGRIC', '30/11/2026', 'S',
  400000.00, 40000.00, '2026-11-20');
