-- ERP tables and columns used by drabeZo, made into each new catalog of the TdsServer stand-in.
-- Dates are stored as text 'yyyy-MM-dd HH:mm:ss[.fff]'.
create table J23 (              -- pick list headers
  J23_00 nvarchar(10), J23_00A nvarchar(10), J23_01 nvarchar(20), J23_01A nvarchar(20),
  J23_02 datetime, J23_03 nvarchar(20), J23_06 nvarchar(10), J23_07 nvarchar(100),
  J23_08 nvarchar(20), J23_09 datetime, J23_15 nvarchar(10), J23_16 nvarchar(2),
  J23_18 nvarchar(10), J23_24 nvarchar(20), J23_51 int default 0,
  primary key (J23_00, J23_01));
create table J24 (              -- pick list lines
  J24_00 nvarchar(10), J24_00A nvarchar(10), J24_01 nvarchar(20), J24_02 datetime,
  J24_04 nvarchar(2), J24_05 nvarchar(30), J24_07 nvarchar(10), J24_08 nvarchar(2),
  J24_18 nvarchar(10), J24_49 int, J24_50 int,
  J24_51 decimal(12,2), J24_52 decimal(12,2), J24_52A decimal(12,2),
  primary key (J24_00, J24_01, J24_50));
create table J02 (J02_00 nvarchar(10), J02_01 nvarchar(10), J02_25 nvarchar(100),
  primary key (J02_00, J02_01));
create table V34 (V34_01 nvarchar(20), V34_02 nvarchar(100), V34_03 nvarchar(50), V34_04 int,
  V34_41A nvarchar(100));
create table V32 (V32_01 nvarchar(10), V32_02 nvarchar(50), V32_03 nvarchar(10));
create view V_V32A as select V32_01, V32_02, V32_03 from V32;
create table V08 (V08_00 nvarchar(10), V08_01 nvarchar(10), V08_03 nvarchar(50),
  primary key (V08_00, V08_01));
create table I04 (I04_01 nvarchar(30) primary key, I04_02 nvarchar(100), I04_04 nvarchar(50),
  I04_08 nvarchar(20), I04_69 decimal(12,2));
create table I09 (I09_00 nvarchar(10), I09_01 nvarchar(30), I09_12 nvarchar(20), I09_51 nvarchar(10),
  I09_56 decimal(12,4));
