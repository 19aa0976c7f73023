' Hands out sequential numbers per run type from the aw_runningNo table. Each call reads CurrentNo
' under an update lock inside a transaction, adds IncreaseBy and writes the sum back.
' GetNewRunningNo keeps counting upward. GetNewRunningNumResetOnDate restarts from zero when the
' row's LastDateTime is on a day other than today, and inserts a row for a run type it does not
' find. Each comes as one overload that opens its own Database from the constructor's connection
' details, and one that works on a caller's Database and joins its open transaction. Run types
' match after trimming and upper-casing on both sides.
Namespace RunningNo
Public Class RunningNo
    ''' <summary>
    ''' Connection details for the overloads that build their own Database; the parameterless
    ''' constructor leaves them unset, and the overloads taking a Database object do not read them.
    ''' </summary>
    Private strDataSource As String
    Private strInitialCatalog As String
    Private strUserId As String
    Private strPassword As String

    Public Sub New(ByVal DataSource As String, ByVal InitialCatalog As String, ByVal UserID As String, ByVal Password As String)
        strDataSource = DataSource
        strInitialCatalog = InitialCatalog
        strUserId = UserID
        strPassword = Password
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the new number as text. A missing row counts as 0; with CurrentNo 41, IncreaseBy 1
    ''' gives "42" and IncreaseBy 5 gives "46", and that value is written back.
    ''' </summary>
    Public Function GetNewRunningNo(ByVal RunType As String, Optional ByVal IncreaseBy As Integer = 1) As String
        Dim myTalmeTecDB As Database.Database = New Database.Database(strDataSource, strInitialCatalog, strUserId, strPassword, 0, False)
        Dim rData As New DataTable
        Dim intCurrentNo As Integer

        ' The connection opens before the Try, so if connecting fails the Finally block is never
        ' reached.
        myTalmeTecDB.OpenConnection()
        Try
            ' The transaction and the row's lock keep a concurrent call waiting from the read to the write.
            myTalmeTecDB.InitDbTrans()
            myTalmeTecDB.dbVariable.SQLString = "SELECT CurrentNo FROM aw_runningNo WITH (UPDLOCK, HOLDLOCK) WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
            myTalmeTecDB.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType).ToUpper)
            myTalmeTecDB.FillData(rData, "RunningNo", Database.Database.SQLCommandType.NormalString, Nothing)
            ' The value goes through its text before the conversion to Integer, so a non-numeric
            ' CurrentNo throws here, inside the transaction.
            intCurrentNo = If(rData.Rows.Count = 0, 0, CType(rData.Rows(0).Item(0).ToString, Integer))
            intCurrentNo += IncreaseBy

            myTalmeTecDB.dbVariable.SQLString = "UPDATE aw_runningNo SET CurrentNo = @CurrentNo WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
            ' The UPDATE's WHERE uses the same trimmed, upper-cased RunType as the SELECT, so it
            ' writes to the row that was just locked.
            myTalmeTecDB.AddParameter("CurrentNo", SqlDbType.Int, intCurrentNo)
            myTalmeTecDB.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType).ToUpper)
            myTalmeTecDB.ExecuteQuery(True, "")
            myTalmeTecDB.DbTransCommit()
        Finally
            ' Closing also rolls back a transaction that an error left open.
            myTalmeTecDB.CloseConnection()
        End Try
        Return intCurrentNo
    End Function

    ''' <summary>
    ''' Same as the overload above, but on the caller's Database object. This method leaves the
    ''' connection open or closed, as it found it.
    ''' </summary>
    Public Function GetNewRunningNo(ByVal DatabaseObject As Database.Database, ByVal RunType As String, Optional ByVal IncreaseBy As Integer = 1) As String
        Dim rData As New DataTable
        Dim intCurrentNo As Integer
        ' Without a transaction of the caller's, one of its own keeps a concurrent call waiting from
        ' the read to the write, and a connection that was closed is closed again.
        Dim blnOwnTrans As Boolean = DatabaseObject.dbVariable.objTrans Is Nothing
        Dim blnWasClosed As Boolean = DatabaseObject.dbVariable.objConn.State = ConnectionState.Closed
        If blnOwnTrans Then DatabaseObject.InitDbTrans()
        Try
            DatabaseObject.dbVariable.SQLString = "SELECT CurrentNo FROM aw_runningNo WITH (UPDLOCK, HOLDLOCK) WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
            DatabaseObject.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType).ToUpper)
            DatabaseObject.FillData(rData, "RunningNo", Database.Database.SQLCommandType.NormalString, Nothing)
            ' This is the same read, increment and write as the overload above; only the
            ' transaction and connection handling differ.
            intCurrentNo = If(rData.Rows.Count = 0, 0, CType(rData.Rows(0).Item(0).ToString, Integer))
            intCurrentNo += IncreaseBy

            DatabaseObject.dbVariable.SQLString = "UPDATE aw_runningNo SET CurrentNo = @CurrentNo WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
            DatabaseObject.AddParameter("CurrentNo", SqlDbType.Int, intCurrentNo)
            DatabaseObject.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType).ToUpper)
            DatabaseObject.ExecuteQuery(True, "")
            ' A caller's transaction is not committed here, so the new value becomes permanent,
            ' and the row lock is released, only when the caller ends that transaction.
            If blnOwnTrans Then DatabaseObject.DbTransCommit()
        Finally
            ' Rolls back only a transaction this method began that objTrans still shows as open,
            ' so an error before the commit undoes the increment without touching a caller's
            ' transaction.
            If blnOwnTrans AndAlso DatabaseObject.dbVariable.objTrans IsNot Nothing Then DatabaseObject.DbTransRollback()
            If blnWasClosed Then DatabaseObject.CloseConnection()
        End Try
        Return intCurrentNo
    End Function

    ''' <summary>
    ''' Returns an Integer that restarts each day. Style 101 in the SELECT formats LastDateTime as
    ''' MM/dd/yyyy, the same pattern used for Now below, so the two compare by calendar day only.
    ''' </summary>
    Public Function GetNewRunningNumResetOnDate(ByVal DatabaseObject As Database.Database, ByVal RunType As String, Optional ByVal IncreaseBy As Integer = 1) As Integer
        Dim rData As New DataTable
        Dim intCurrentNo As Integer
        intCurrentNo = 0

        Dim blnOwnTrans As Boolean = DatabaseObject.dbVariable.objTrans Is Nothing
        Dim blnWasClosed As Boolean = DatabaseObject.dbVariable.objConn.State = ConnectionState.Closed
        If blnOwnTrans Then DatabaseObject.InitDbTrans()
        Try
            DatabaseObject.dbVariable.SQLString = "SELECT CurrentNo,CONVERT(VARCHAR(10), LastDateTime, 101) AS LastDateTime FROM aw_runningNo WITH (UPDLOCK, HOLDLOCK) WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
            DatabaseObject.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType).ToUpper)
            DatabaseObject.FillData(rData, "RunningNo", Database.Database.SQLCommandType.NormalString, Nothing)

            ' With a stored CurrentNo of 7 and IncreaseBy 1, a call on the same day as
            ' LastDateTime returns 8 and any other day returns 1. With no row at all it also
            ' returns 1 and inserts the row.
            If rData.Rows.Count = 0 Then
                intCurrentNo += IncreaseBy
            ElseIf rData.Rows(0).Item("LastDateTime").ToString <> Now.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) Then
                intCurrentNo += IncreaseBy
            Else
                intCurrentNo = CInt(rData.Rows(0).Item("CurrentNo"))
                intCurrentNo += IncreaseBy
            End If

            If rData.Rows.Count = 0 Then
                ' A new row gets a fresh GUID key and stores RunType as passed, untrimmed; later
                ' lookups still find it because the WHERE trims and upper-cases both sides.
                DatabaseObject.dbVariable.SQLString = "INSERT INTO aw_runningNo (RunNoUID,RunType,CurrentNo,LastDateTime) VALUES (@RunNoUID,@RunType,@CurrentNo,@LastDateTime)"
                DatabaseObject.AddParameter("RunNoUID", SqlDbType.UniqueIdentifier, System.Guid.NewGuid)
                DatabaseObject.AddParameter("RunType", SqlDbType.NVarChar, RunType)
                DatabaseObject.AddParameter("CurrentNo", SqlDbType.Int, intCurrentNo)
                ' Both the insert and the update store Now as LastDateTime, so the next call
                ' compares against the day of this write.
                DatabaseObject.AddParameter("LastDateTime", SqlDbType.DateTime, Now)
            Else
                DatabaseObject.dbVariable.SQLString = "UPDATE aw_runningNo SET CurrentNo=@CurrentNo, LastDateTime=@LastDateTime WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
                DatabaseObject.AddParameter("CurrentNo", SqlDbType.Int, intCurrentNo)
                DatabaseObject.AddParameter("LastDateTime", SqlDbType.DateTime, Now)
                DatabaseObject.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType.ToUpper))
            End If

            DatabaseObject.ExecuteQuery(True, "")
            If blnOwnTrans Then DatabaseObject.DbTransCommit()
        Finally
            If blnOwnTrans AndAlso DatabaseObject.dbVariable.objTrans IsNot Nothing Then DatabaseObject.DbTransRollback()
            If blnWasClosed Then DatabaseObject.CloseConnection()
        End Try
        Return intCurrentNo
    End Function

    ''' <summary>
    ''' Same day-reset logic as the overload above, on a Database built from the constructor's
    ''' connection details and always in a transaction of its own.
    ''' </summary>
    Public Function GetNewRunningNumResetOnDate(ByVal RunType As String, Optional ByVal IncreaseBy As Integer = 1) As Integer
        Dim myTalmeTecDB As Database.Database = New Database.Database(strDataSource, strInitialCatalog, strUserId, strPassword, 0, False)
        Dim rData As New DataTable
        Dim intCurrentNo As Integer
        intCurrentNo = 0
        myTalmeTecDB.OpenConnection()
        Try
            myTalmeTecDB.InitDbTrans()
            myTalmeTecDB.dbVariable.SQLString = "SELECT CurrentNo,CONVERT(VARCHAR(10), LastDateTime, 101) AS LastDateTime FROM aw_runningNo WITH (UPDLOCK, HOLDLOCK) WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
            myTalmeTecDB.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType).ToUpper)
            myTalmeTecDB.FillData(rData, "RunningNo", Database.Database.SQLCommandType.NormalString, Nothing)

            If rData.Rows.Count = 0 Then
                intCurrentNo += IncreaseBy
            ElseIf rData.Rows(0).Item("LastDateTime").ToString <> Now.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) Then
                intCurrentNo += IncreaseBy
            Else
                intCurrentNo = CInt(rData.Rows(0).Item("CurrentNo"))
                intCurrentNo += IncreaseBy
            End If

            If rData.Rows.Count = 0 Then
                myTalmeTecDB.dbVariable.SQLString = "INSERT INTO aw_runningNo (RunNoUID,RunType,CurrentNo,LastDateTime) VALUES (@RunNoUID,@RunType,@CurrentNo,@LastDateTime)"
                myTalmeTecDB.AddParameter("RunNoUID", SqlDbType.UniqueIdentifier, System.Guid.NewGuid)
                myTalmeTecDB.AddParameter("RunType", SqlDbType.NVarChar, RunType)
                myTalmeTecDB.AddParameter("CurrentNo", SqlDbType.Int, intCurrentNo)
                myTalmeTecDB.AddParameter("LastDateTime", SqlDbType.DateTime, Now)
            Else
                myTalmeTecDB.dbVariable.SQLString = "UPDATE aw_runningNo SET CurrentNo=@CurrentNo, LastDateTime=@LastDateTime WHERE UPPER(RTRIM(LTRIM(RunType)))=@RunType"
                myTalmeTecDB.AddParameter("CurrentNo", SqlDbType.Int, intCurrentNo)
                myTalmeTecDB.AddParameter("LastDateTime", SqlDbType.DateTime, Now)
                myTalmeTecDB.AddParameter("RunType", SqlDbType.NVarChar, Trim(RunType.ToUpper))
            End If

            myTalmeTecDB.ExecuteQuery(True, "")
            ' Committing ends the transaction and releases the update lock taken by the SELECT,
            ' letting a waiting call read the new value.
            myTalmeTecDB.DbTransCommit()
        Finally
            ' Closing also rolls back a transaction that an error left open.
            myTalmeTecDB.CloseConnection()
        End Try
        Return intCurrentNo
    End Function
End Class
End Namespace
