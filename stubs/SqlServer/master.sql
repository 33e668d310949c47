-- Stands in for SQL Server's master database: the two system views that the program's SQL reads
-- (sysdatabases, sysprocesses), over MariaDB's own lists. A database's dbid is the CRC32 of its name.
CREATE DATABASE IF NOT EXISTS master;
CREATE OR REPLACE SQL SECURITY DEFINER VIEW master.sysdatabases AS
  SELECT SCHEMA_NAME AS name, CRC32(LOWER(SCHEMA_NAME)) AS dbid FROM information_schema.SCHEMATA;
CREATE OR REPLACE SQL SECURITY DEFINER VIEW master.sysprocesses AS
  SELECT ID AS spid, CRC32(LOWER(DB)) AS dbid, USER AS loginame, HOST AS hostname, COMMAND AS cmd
  FROM information_schema.PROCESSLIST;
