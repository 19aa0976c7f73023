Imports System.Data.SqlClient
Imports Xunit

Public Class DatabaseTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own table name and starts
    ''' from the three rows the constructor inserts, never from another test's changes.
    ''' </summary>
    Private ReadOnly ItemsTable As String = UniqueName("Items")

    ''' <summary>
    ''' Seeds rows with Qty 1, 5 and 9; every expected count and value in the tests below is traced
    ''' from these three rows.
    ''' </summary>
    Public Sub New()
        Dim db = NewDatabase()
        ' The first argument is the dispose switch: the row-count test shows that with False the
        ' parameters added before a call are still there for the next one.
        db.ExecuteQuery(True, "CREATE TABLE " & ItemsTable & " (ItemId uniqueidentifier, Qty int, Stamp datetime, Name nvarchar(50))")
        For Each qty In {1, 5, 9}
            db.dbVariable.SQLString = "INSERT INTO " & ItemsTable & " (ItemId, Qty, Stamp, Name) VALUES (@ItemId, @Qty, @Stamp, @Name)"
            db.AddParameter("ItemId", SqlDbType.UniqueIdentifier, Guid.NewGuid())
            db.AddParameter("Qty", SqlDbType.Int, qty)
            ' The Stamp's day equals qty, so the Qty 9 row carries the Stamp the first test
            ' expects at rows(1).
            db.AddParameter("Stamp", SqlDbType.DateTime, New Date(2026, 3, qty, 10, 30, 0))
            db.AddParameter("Name", SqlDbType.NVarChar, "Item " & qty)
            db.ExecuteQuery()
        Next
    End Sub

    ''' <summary>
    ''' Reads through Query, which builds its own Database and so its own connection, so the count
    ''' shows what is visible outside db's transaction.
    ''' </summary>
    Private Function Count() As Integer
        Return Query("SELECT COUNT(*) AS Total FROM " & ItemsTable).Rows(0)("Total")
    End Function

    <Fact>
    Public Sub FillData_FromTextWithAParameter_FillsTypedRows()
        Dim db = NewDatabase()
        Dim data As New DataSet
        ' Min is 2, so only Qty 5 and 9 match; ORDER BY puts 5 at rows(0) and 9 at rows(1).
        db.dbVariable.SQLString = "SELECT ItemId, Qty, Stamp, Name FROM " & ItemsTable & " WHERE Qty > @Min ORDER BY Qty"
        db.AddParameter("Min", SqlDbType.Int, 2)
        ' Filling a DataSet creates the table under the given name, which is how the next line
        ' finds it by "Items".
        db.FillData(data, "Items", Database.Database.SQLCommandType.NormalString)
        Dim rows = data.Tables("Items").Rows
        Assert.Equal(2, rows.Count)
        ' The uniqueidentifier column comes back as a Guid rather than a string, so the rows are
        ' typed by the server's column types.
        Assert.IsType(Of Guid)(rows(0)("ItemId"))
        Assert.Equal(5, rows(0)("Qty"))
        Assert.Equal(New Date(2026, 3, 9, 10, 30, 0), rows(1)("Stamp"))

        Dim table As New DataTable
        ' Max is 6, so Qty 1 and 5 match, giving "Item 1" and "Item 5".
        db.dbVariable.SQLString = "SELECT Name FROM " & ItemsTable & " WHERE Qty < @Max ORDER BY Qty"
        db.AddParameter("Max", SqlDbType.Int, 6)
        ' Filling a DataTable renames it to the given name, checked right after.
        db.FillData(table, "Names", Database.Database.SQLCommandType.NormalString)
        Assert.Equal("Names", table.TableName)
        Assert.Equal({"Item 1", "Item 5"}, table.Rows.Cast(Of DataRow).Select(Function(r) r("Name")))
    End Sub

    <Fact>
    Public Sub FillData_FromAStoredProcedure()
        Dim db = NewDatabase()
        Dim procedure = UniqueName("GetItems")
        db.ExecuteQuery(True, "CREATE PROCEDURE " & procedure & " @Min int AS SELECT Qty FROM " & ItemsTable & " WHERE Qty >= @Min ORDER BY Qty")
        Dim table As New DataTable
        ' For StoredProcedure, SQLString holds only the procedure name; Min 5 with >= keeps Qty 5
        ' and 9.
        db.dbVariable.SQLString = procedure
        db.AddParameter("Min", SqlDbType.Int, 5)
        db.FillData(table, "Items", Database.Database.SQLCommandType.StoredProcedure)
        Assert.Equal({5, 9}, table.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Qty"))))
    End Sub

    <Fact>
    Public Sub ExecuteQuery_ReturnsTheRowCount_AndWithoutDisposeKeepsTheParameters()
        Dim db = NewDatabase()
        ' Qty 5 and 9 are above 2, so the returned count of affected rows is 2.
        db.dbVariable.SQLString = "UPDATE " & ItemsTable & " SET Name = 'Big' WHERE Qty > 2"
        Assert.Equal(2, db.ExecuteQuery())
        db.AddParameter("Qty", SqlDbType.Int, 1)
        ' Trace: the delete removes the Qty 1 row; because False kept @Qty, the following update
        ' sets both remaining rows to 1, and the next query finds two rows with Qty 1 and Name
        ' 'Big'.
        Assert.Equal(1, db.ExecuteQuery(False, "DELETE FROM " & ItemsTable & " WHERE Qty = @Qty"))
        Assert.Equal(2, db.ExecuteQuery(True, "UPDATE " & ItemsTable & " SET Qty = @Qty"))
        Assert.Equal(2, Query("SELECT Qty FROM " & ItemsTable & " WHERE Qty = 1 AND Name = 'Big'").Rows.Count)
        ' The unknown column makes SQL Server reject the insert, and the SqlException reaches the
        ' caller.
        Assert.Throws(Of SqlException)(Sub() db.ExecuteQuery(True, "INSERT INTO " & ItemsTable & " (Qty, Missing) VALUES (1, 2)"))
        ' Even after that failure the connection is left closed.
        Assert.Equal(ConnectionState.Closed, db.dbVariable.objConn.State)
    End Sub

    <Fact>
    Public Sub Transaction_RollbackLeavesTheTable_CommitKeepsTheRows()
        Dim db = NewDatabase()
        ' Between InitDbTrans and DbTransRollback both statements run in one transaction, so the
        ' rollback restores all three rows, deleted and updated alike.
        db.InitDbTrans()
        db.ExecuteQuery(True, "DELETE FROM " & ItemsTable & " WHERE Qty = 1")
        db.ExecuteQuery(True, "UPDATE " & ItemsTable & " SET Qty = 0")
        db.DbTransRollback()
        Assert.Equal(3, Count())

        db.InitDbTrans()
        ' Deleting Qty 1 and 5 and committing leaves only the Qty 9 row, counted once the
        ' connection is closed.
        db.ExecuteQuery(True, "DELETE FROM " & ItemsTable & " WHERE Qty = 1")
        db.ExecuteQuery(True, "DELETE FROM " & ItemsTable & " WHERE Qty = 5")
        db.DbTransCommit()
        db.CloseConnection()
        Assert.Equal(1, Count())
    End Sub

    <Fact>
    Public Sub OpenConnectionOrExecuteQuery_WithAWrongPassword_ThrowsSqlException()
        ' The login failure surfaces as SqlException both from an explicit OpenConnection and from
        ' ExecuteQuery, which has to open the connection itself.
        Dim db As New Database.Database(DataSource, Catalog, UserId, "wrong")
        Assert.Throws(Of SqlException)(Sub() db.OpenConnection())
        Assert.Throws(Of SqlException)(Function() db.ExecuteQuery(True, "SELECT 1"))
    End Sub
End Class
