-- Stand-in database for the SQL Server stand-in (server-side data, not the project's code).
-- Run into a fresh in-memory SQLite database when the stand-in starts; GO separates batches.
CREATE TABLE aw_runningNo (RunNoUID uniqueidentifier PRIMARY KEY, RunType nvarchar(50), CurrentNo int, LastDateTime datetime)
GO
