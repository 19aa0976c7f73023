Imports Xunit

Public Class RunningNoTests
    Private ReadOnly RunType As String = UniqueName("Invoice")

    Private Shared Function NewRunningNo() As RunningNo.RunningNo
        Return New RunningNo.RunningNo(DataSource, Catalog, UserId, Password)
    End Function

    Private Sub Store(currentNo As Integer, lastDateTime As Date)
        Dim db = NewDatabase()
        db.dbVariable.SQLString = "INSERT INTO aw_runningNo (RunNoUID, RunType, CurrentNo, LastDateTime) VALUES (@RunNoUID, @RunType, @CurrentNo, @LastDateTime)"
        db.AddParameter("RunNoUID", SqlDbType.UniqueIdentifier, Guid.NewGuid())
        db.AddParameter("RunType", SqlDbType.NVarChar, " " & RunType.ToLower() & " ")
        db.AddParameter("CurrentNo", SqlDbType.Int, currentNo)
        db.AddParameter("LastDateTime", SqlDbType.DateTime, lastDateTime)
        db.ExecuteQuery()
    End Sub

    Private Function Stored() As DataRowCollection
        Dim db = NewDatabase()
        Dim table As New DataTable
        db.dbVariable.SQLString = "SELECT CurrentNo, LastDateTime FROM aw_runningNo WHERE UPPER(RTRIM(LTRIM(RunType))) = @RunType"
        db.AddParameter("RunType", SqlDbType.NVarChar, RunType.ToUpper())
        db.FillData(table, "RunningNo", Database.Database.SQLCommandType.NormalString)
        Return table.Rows
    End Function

    <Fact>
    Public Sub GetNewRunningNo_AddsIncreaseBy_IgnoringCaseAndSpaces()
        Store(41, Now)
        Assert.Equal("46", NewRunningNo().GetNewRunningNo(RunType, 5))
        Assert.Equal(46, Stored()(0)("CurrentNo"))

        Dim db = NewDatabase()
        db.OpenConnection()
        Assert.Equal("47", NewRunningNo().GetNewRunningNo(db, "  " & RunType.ToLower(), 1))
        db.CloseConnection()
        Assert.Equal(47, Stored()(0)("CurrentNo"))
    End Sub

    <Fact>
    Public Sub GetNewRunningNo_ForAnUnknownRunType_ReturnsIncreaseByAndCreatesNoRow()
        Assert.Equal("3", NewRunningNo().GetNewRunningNo(RunType, 3))
        Assert.Equal(0, Stored().Count)
    End Sub

    <Fact>
    Public Sub GetNewRunningNumResetOnDate_CreatesItsRow_AddsTheSameDay()
        Assert.Equal(2, NewRunningNo().GetNewRunningNumResetOnDate(RunType, 2))
        Assert.Equal(2, Stored()(0)("CurrentNo"))
        Assert.Equal(Today, CDate(Stored()(0)("LastDateTime")).Date)
        Assert.Equal(5, NewRunningNo().GetNewRunningNumResetOnDate(RunType, 3))

        Dim db = NewDatabase()
        db.OpenConnection()
        Assert.Equal(6, New RunningNo.RunningNo().GetNewRunningNumResetOnDate(db, RunType))
        db.CloseConnection()
        Assert.Equal(1, Stored().Count)
        Assert.Equal(6, Stored()(0)("CurrentNo"))
    End Sub

    <Fact>
    Public Sub GetNewRunningNumResetOnDate_RestartsOnANewDay()
        Store(57, Now.AddDays(-1))
        Assert.Equal(4, NewRunningNo().GetNewRunningNumResetOnDate(RunType, 4))
        Assert.Equal(4, Stored()(0)("CurrentNo"))
        Assert.Equal(Today, CDate(Stored()(0)("LastDateTime")).Date)
    End Sub
End Class
