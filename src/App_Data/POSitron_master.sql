-- The test page's database, created by the SQL Server stand-in when POSitron_master.db is missing.
CREATE TABLE test (test NVARCHAR(50));
