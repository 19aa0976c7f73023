Imports Xunit

Public Class RunningNoTests
    ''' <summary>
    ''' A fresh run type per test keeps each test's counter row separate.
    ''' </summary>
    Private ReadOnly RunType As String = UniqueName("Invoice")

    Private Shared Function NewRunningNo() As RunningNo.RunningNo
        Return New RunningNo.RunningNo(DataSource, Catalog, UserId, Password)
    End Function

    ''' <summary>
    ''' The run type is stored lower-cased and padded with a space on each side, so the lookups
    ''' under test must ignore case and surrounding spaces to find it.
    ''' </summary>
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
        ' Trims and upper-cases the stored value and compares it with the upper-cased run type, so
        ' it finds the row Store wrote.
        db.dbVariable.SQLString = "SELECT CurrentNo, LastDateTime FROM aw_runningNo WHERE UPPER(RTRIM(LTRIM(RunType))) = @RunType"
        db.AddParameter("RunType", SqlDbType.NVarChar, RunType.ToUpper())
        db.FillData(table, "RunningNo", Database.Database.SQLCommandType.NormalString)
        Return table.Rows
    End Function

    <Fact>
    Public Sub GetNewRunningNo_AddsIncreaseBy_IgnoringCaseAndSpaces()
        Store(41, Now)
        ' 41 plus the increase of 5 gives "46", returned as a string and written back.
        Assert.Equal("46", NewRunningNo().GetNewRunningNo(RunType, 5))
        Assert.Equal(46, Stored()(0)("CurrentNo"))

        Dim db = NewDatabase()
        ' This overload takes the caller's open connection; the leading spaces and lower case
        ' still find the row, and 46 + 1 gives 47.
        db.OpenConnection()
        Assert.Equal("47", NewRunningNo().GetNewRunningNo(db, "  " & RunType.ToLower(), 1))
        db.CloseConnection()
        Assert.Equal(47, Stored()(0)("CurrentNo"))
    End Sub

    <Fact>
    Public Sub GetNewRunningNo_ForAnUnknownRunType_ReturnsIncreaseByAndCreatesNoRow()
        ' For an unknown run type the increase itself comes back and nothing is written.
        Assert.Equal("3", NewRunningNo().GetNewRunningNo(RunType, 3))
        Assert.Equal(0, Stored().Count)
    End Sub

    <Fact>
    Public Sub GetNewRunningNumResetOnDate_CreatesItsRow_AddsTheSameDay_WhateverTheDateSeparator()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' German culture writes dates with dots, so the daily counter must not depend on the
        ' current date format; Finally restores the culture for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' The first call creates the row at 2 with today's date; the second adds 3 for 5.
            Assert.Equal(2, NewRunningNo().GetNewRunningNumResetOnDate(RunType, 2))
            Assert.Equal(2, Stored()(0)("CurrentNo"))
            Assert.Equal(Today, CDate(Stored()(0)("LastDateTime")).Date)
            Assert.Equal(5, NewRunningNo().GetNewRunningNumResetOnDate(RunType, 3))

            Dim db = NewDatabase()
            db.OpenConnection()
            ' With no increase given, 1 is added: 5 becomes 6, still in the one row.
            Assert.Equal(6, New RunningNo.RunningNo().GetNewRunningNumResetOnDate(db, RunType))
            db.CloseConnection()
            Assert.Equal(1, Stored().Count)
            Assert.Equal(6, Stored()(0)("CurrentNo"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub ConcurrentCalls_HandOutEachNumberOnce()
        ' Sixteen tasks run at once, even ones through the overloads that connect on their own and
        ' odd ones through a Database each opens itself; from 0, both counters must hand out 1 to
        ' 16 exactly once.
        Store(0, Now)
        ' The daily type has no row yet, so concurrent first calls must still end with a single
        ' row, checked by the last query.
        Dim daily = UniqueName("Daily")
        Dim calls = Enumerable.Range(0, 16).Select(Function(i) Task.Run(
            Function()
                If i Mod 2 = 0 Then Return (CInt(NewRunningNo().GetNewRunningNo(RunType)), NewRunningNo().GetNewRunningNumResetOnDate(daily))
                Dim db = NewDatabase()
                db.OpenConnection()
                Try
                    Return (CInt(NewRunningNo().GetNewRunningNo(db, RunType)), NewRunningNo().GetNewRunningNumResetOnDate(db, daily))
                Finally
                    db.CloseConnection()
                End Try
            End Function)).ToArray()
        Task.WaitAll(calls)
        Assert.Equal(Enumerable.Range(1, 16), calls.Select(Function(c) c.Result.Item1).OrderBy(Function(n) n))
        Assert.Equal(Enumerable.Range(1, 16), calls.Select(Function(c) c.Result.Item2).OrderBy(Function(n) n))
        Assert.Equal(16, Stored()(0)("CurrentNo"))
        Assert.Equal(1, Query("SELECT CurrentNo FROM aw_runningNo WHERE RunType = '" & daily & "'").Rows.Count)
    End Sub

    <Fact>
    Public Sub GetNewRunningNumResetOnDate_RestartsOnANewDay()
        ' Stored with yesterday's time, the count of 57 is dropped: the result is just the
        ' increase of 4, saved with today's date.
        Store(57, Now.AddDays(-1))
        Assert.Equal(4, NewRunningNo().GetNewRunningNumResetOnDate(RunType, 4))
        Assert.Equal(4, Stored()(0)("CurrentNo"))
        Assert.Equal(Today, CDate(Stored()(0)("LastDateTime")).Date)
    End Sub
End Class
