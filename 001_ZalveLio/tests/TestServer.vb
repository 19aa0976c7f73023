Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Where the tests reach the SQL Server stand-in and the example site that ./test.sh starts.</summary>
Friend Module TestServer
    ''' <summary>
    ''' These four values feed NewDatabase and the RunningNo constructors; all tests share this
    ''' database and site, and the assembly attribute runs them one at a time.
    ''' </summary>
    Public Const DataSource As String = "127.0.0.1,1433"
    Public Const Catalog As String = "teldavel"
    Public Const UserId As String = "sa"
    Public Const Password As String = "Teldavel#Test1"

    ''' <summary>
    ''' One shared client; relative paths such as "image.aspx" resolve against its base address.
    ''' </summary>
    Public ReadOnly Site As New Net.Http.HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}

    Public Function NewDatabase() As Database.Database
        Return New Database.Database(DataSource, Catalog, UserId, Password)
    End Function

    ''' <summary>
    ''' Each call uses a new Database and returns the rows in a table named Result.
    ''' </summary>
    Public Function Query(sql As String) As DataTable
        Dim db = NewDatabase()
        Dim table As New DataTable
        db.dbVariable.SQLString = sql
        db.FillData(table, "Result", Database.Database.SQLCommandType.NormalString)
        Return table
    End Function

    Public Function UniqueName(prefix As String) As String
        ' Appends the first 12 hex digits of a GUID's "N" form, so "Items" gets 12 characters from
        ' 0-9 and a-f, usable in SQL identifiers and different on every call.
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function
End Module
