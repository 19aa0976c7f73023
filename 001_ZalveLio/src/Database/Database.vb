' Wraps one SQL Server connection and the command, adapter and transaction objects around it, so
' callers can run text or stored-procedure statements and fill a DataSet or DataTable. All state
' lives in dbVariable. A caller sets SQLString, may add parameters with AddParameter, which
' creates the command lazily, then calls FillData or ExecuteQuery; these reuse that pending
' command and attach the connection and any transaction before executing. FillData always disposes
' and clears the command afterwards, and ExecuteQuery does so when WithDispose is True, so
' parameters must be added again before each call. A transaction begun by InitDbTrans is picked up
' by later calls until DbTransCommit or DbTransRollback clears it.
Imports System.Data.SqlClient

Namespace Database
    Public Class Database
        ''' <summary>
        ''' Shared state for every method: ObjCmd carries added parameters from AddParameter into
        ''' the next FillData or ExecuteQuery, and objTrans decides whether those calls join a
        ''' transaction.
        ''' </summary>
        Public dbVariable As dbVar

        ''' <summary>
        ''' The Object-typed members hold SqlClient objects and are called late bound, so the file
        ''' compiles only with Option Strict Off.
        ''' </summary>
        Public Structure dbVar
            Public SQLString As String
            Public objDataTable As DataTable
            Public objDataSet As DataSet
            Public objConn As Object
            Public ObjCmd As Object
            Public ObjDataAdapter As Object
            Public ObjDataReader As Object
            Public objTrans As Object
        End Structure

        ''' <summary>
        ''' Only StoredProcedure changes the command; NormalString leaves the default
        ''' CommandType.Text.
        ''' </summary>
        Public Enum SQLCommandType As Integer
            NormalString = 1
            StoredProcedure = 2
        End Enum

        ''' <summary>
        ''' Builds the connection string by concatenation and only creates the connection without
        ''' opening it. For example ("srv", "db", "u", "p", 30, True) yields "Data
        ''' Source=srv;Initial Catalog=db;User Id=u;Password=p;Pooling=true;Connect Timeout=30;". A
        ''' TimeOutValue of zero or less omits Connect Timeout, and WithPooling False omits the
        ''' Pooling key, so the provider defaults apply.
        ''' </summary>
        Public Sub New(ByVal DataSource As String, ByVal InitialCatalog As String, ByVal UserID As String, ByVal Password As String, Optional ByVal TimeOutValue As Integer = 0, Optional ByVal WithPooling As Boolean = False)
            If WithPooling Then
                If TimeOutValue > 0 Then
                    dbVariable.objConn = New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User Id=" & UserID & ";Password=" & Password & ";Pooling=true;Connect Timeout=" & TimeOutValue & ";")
                Else
                    dbVariable.objConn = New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User Id=" & UserID & ";Password=" & Password & ";Pooling=true;")
                End If

            Else
                If TimeOutValue > 0 Then
                    dbVariable.objConn = New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User Id=" & UserID & ";Password=" & Password & ";Connect Timeout=" & TimeOutValue & ";")
                Else
                    dbVariable.objConn = New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User Id=" & UserID & ";Password=" & Password & ";")
                End If


            End If

        End Sub

        ''' <summary>
        ''' A connection opened here stays open across calls: ExecuteQuery then neither opens nor
        ''' closes it and uses any pending transaction, until CloseConnection is called.
        ''' </summary>
        Public Sub OpenConnection()
            Try
                dbVariable.objConn.Open()
            Catch ex As Exception
                Throw ex

            End Try

        End Sub

        ''' <summary>
        ''' Closing a connection with a pending transaction rolls that transaction back, so commit
        ''' first.
        ''' </summary>
        Public Sub CloseConnection()
            dbVariable.objConn.Close()
        End Sub

        ''' <summary>
        ''' The command created here has no text or connection yet; FillData and ExecuteQuery supply
        ''' both. Parameters accumulate until the command is disposed or ClearParameter runs.
        ''' </summary>
        Public Sub AddParameter(ByVal Name As String, ByVal Type As SqlDbType, ByVal Value As Object)
            Try
                If dbVariable.ObjCmd Is Nothing Then dbVariable.ObjCmd = New SqlCommand
                ' Parameters.Add returns the new SqlParameter, whose Value is set in the same
                ' statement.
                dbVariable.ObjCmd.Parameters.Add(Name, Type).Value = Value
            Catch ex As SqlException
                Throw New Exception(ex.Message, ex)

            End Try

        End Sub

        ''' <summary>
        ''' Leaves ObjCmd non-null even when no command existed, so a following execute call reuses
        ''' this empty command.
        ''' </summary>
        Public Sub ClearParameter()
            If dbVariable.ObjCmd Is Nothing Then dbVariable.ObjCmd = New SqlCommand
            dbVariable.ObjCmd.Parameters.Clear()
        End Sub

        ''' <summary>
        ''' The transaction is chosen in order of precedence: the objTrans argument, then
        ''' dbVariable.objTrans, then none.
        ''' </summary>
        Public Sub FillData(ByRef oDataSet As DataSet, ByVal TableName As String, ByVal Type As SQLCommandType, Optional objTrans As Object = Nothing)
            Try
                If objTrans Is Nothing Then
                    If dbVariable.objTrans Is Nothing Then
                        If dbVariable.ObjCmd Is Nothing Then
                            dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn)
                        Else
                            dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                            dbVariable.ObjCmd.Connection = dbVariable.objConn
                        End If
                    Else
                        If dbVariable.ObjCmd Is Nothing Then
                            dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn, dbVariable.objTrans)
                        Else
                            dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                            dbVariable.ObjCmd.Connection = dbVariable.objConn
                            dbVariable.ObjCmd.Transaction = dbVariable.objTrans
                        End If

                    End If
                Else
                    If dbVariable.ObjCmd Is Nothing Then
                        dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn, objTrans)
                    Else
                        dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                        dbVariable.ObjCmd.Connection = dbVariable.objConn
                        dbVariable.ObjCmd.Transaction = objTrans
                    End If
                End If

                ' A command created by AddParameter or here is new, so without this step it runs
                ' as Text.
                If Type = Database.SQLCommandType.StoredProcedure Then
                    dbVariable.ObjCmd.CommandType = CommandType.StoredProcedure
                End If
                ' The adapter wraps the prepared command; Fill opens a closed connection itself
                ' and closes it again afterwards, and leaves an open one open.
                dbVariable.ObjDataAdapter = New SqlDataAdapter(dbVariable.ObjCmd)
                ' Rows go into the table named TableName inside the DataSet, which is created
                ' there if missing.
                dbVariable.ObjDataAdapter.Fill(oDataSet, TableName)
            Catch ex As SqlException
                Throw New Exception(ex.Message, ex)
            Finally
                ' Disposing and clearing the command here drops all added parameters, even after a
                ' successful fill.
                dbVariable.ObjCmd.Dispose()
                dbVariable.ObjCmd = Nothing
                dbVariable.ObjDataAdapter.Dispose()
                dbVariable.ObjDataAdapter = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Same command setup as the DataSet overload, but the rows load into the given table,
        ''' which is renamed to TableName afterwards.
        ''' </summary>
        Public Sub FillData(ByRef oDataTable As DataTable, ByVal TableName As String, ByVal Type As SQLCommandType, Optional objTrans As Object = Nothing)
            Try
                If objTrans Is Nothing Then
                    If dbVariable.objTrans Is Nothing Then
                        If dbVariable.ObjCmd Is Nothing Then
                            dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn)
                        Else
                            dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                            dbVariable.ObjCmd.Connection = dbVariable.objConn
                        End If
                    Else
                        If dbVariable.ObjCmd Is Nothing Then
                            dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn, dbVariable.objTrans)
                        Else
                            dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                            dbVariable.ObjCmd.Connection = dbVariable.objConn
                            dbVariable.ObjCmd.Transaction = dbVariable.objTrans
                        End If

                    End If
                Else
                    If dbVariable.ObjCmd Is Nothing Then
                        dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn, objTrans)
                    Else
                        dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                        dbVariable.ObjCmd.Connection = dbVariable.objConn
                        dbVariable.ObjCmd.Transaction = objTrans
                    End If
                End If

                If Type = Database.SQLCommandType.StoredProcedure Then
                    dbVariable.ObjCmd.CommandType = CommandType.StoredProcedure
                End If
                dbVariable.ObjDataAdapter = New SqlDataAdapter(dbVariable.ObjCmd)
                dbVariable.ObjDataAdapter.Fill(oDataTable)
                oDataTable.TableName = TableName
            Catch ex As SqlException
                Throw New Exception(ex.Message, ex)
            Finally
                dbVariable.ObjCmd.Dispose()
                dbVariable.ObjCmd = Nothing
                dbVariable.ObjDataAdapter.Dispose()
                dbVariable.ObjDataAdapter = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Runs a non-query and returns ExecuteNonQuery's count of affected rows, which is -1 for
        ''' statements that change no rows. A non-empty StrSQL overrides SQLString, so ("" ) runs
        ''' SQLString and ("DELETE FROM T") runs that text instead.
        ''' </summary>
        Public Function ExecuteQuery(Optional ByVal WithDispose As Boolean = True, Optional ByVal StrSQL As String = "") As Integer
            Dim blnOpenedHere As Boolean = False
            Try
                ' On a closed connection the call opens it, runs without any transaction and
                ' closes it again, in Finally, so also when the statement fails. On an open
                ' connection it stays open and uses dbVariable.objTrans if one is set.
                If dbVariable.objConn.State = ConnectionState.Closed Then
                    dbVariable.objConn.Open()
                    blnOpenedHere = True
                    ' StrSQL replaces the command text but keeps any parameters already added to
                    ' ObjCmd.
                    If Not StrSQL = "" Then
                        If dbVariable.ObjCmd Is Nothing Then
                            dbVariable.ObjCmd = New SqlCommand(StrSQL, dbVariable.objConn)
                        Else
                            dbVariable.ObjCmd.CommandText = StrSQL
                            dbVariable.ObjCmd.Connection = dbVariable.objConn
                        End If
                    Else
                        If dbVariable.ObjCmd Is Nothing Then
                            dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn)
                        Else
                            dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                            dbVariable.ObjCmd.Connection = dbVariable.objConn
                        End If

                    End If
                    ' Returning here still runs Finally, which closes the connection opened just
                    ' above.
                    Return dbVariable.ObjCmd.ExecuteNonQuery()
                Else
                    ' With the connection already open, a pending dbVariable.objTrans is attached
                    ' so the statement runs inside that transaction.
                    If dbVariable.objTrans Is Nothing Then
                        If Not StrSQL = "" Then
                            If dbVariable.ObjCmd Is Nothing Then
                                dbVariable.ObjCmd = New SqlCommand(StrSQL, dbVariable.objConn)
                            Else
                                dbVariable.ObjCmd.CommandText = StrSQL
                                dbVariable.ObjCmd.Connection = dbVariable.objConn
                            End If
                        Else
                            If dbVariable.ObjCmd Is Nothing Then
                                dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn)
                            Else
                                dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                                dbVariable.ObjCmd.Connection = dbVariable.objConn
                            End If

                        End If

                    Else
                        If Not StrSQL = "" Then
                            If dbVariable.ObjCmd Is Nothing Then
                                dbVariable.ObjCmd = New SqlCommand(StrSQL, dbVariable.objConn, dbVariable.objTrans)
                            Else
                                dbVariable.ObjCmd.CommandText = StrSQL
                                dbVariable.ObjCmd.Connection = dbVariable.objConn
                                dbVariable.ObjCmd.Transaction = dbVariable.objTrans
                            End If
                        Else
                            If dbVariable.ObjCmd Is Nothing Then
                                dbVariable.ObjCmd = New SqlCommand(dbVariable.SQLString, dbVariable.objConn, dbVariable.objTrans)
                            Else
                                dbVariable.ObjCmd.CommandText = dbVariable.SQLString
                                dbVariable.ObjCmd.Connection = dbVariable.objConn
                                dbVariable.ObjCmd.Transaction = dbVariable.objTrans
                            End If
                        End If
                    End If
                    Return dbVariable.ObjCmd.ExecuteNonQuery()
                End If

            Catch ex As Exception
                Throw ex
            Finally
                ' No command exists when opening the connection failed before any parameter was added.
                If WithDispose AndAlso dbVariable.ObjCmd IsNot Nothing Then
                    dbVariable.ObjCmd.Dispose()
                    dbVariable.ObjCmd = Nothing
                End If
                ' Only a connection opened by this call is closed, so a caller's open connection
                ' and its transaction survive.
                If blnOpenedHere Then dbVariable.objConn.Close()
            End Try

        End Function

        ''' <summary>
        ''' Opens the connection if needed so later ExecuteQuery calls take the open-connection
        ''' branch and join this ReadCommitted transaction. Calling it again while a transaction is
        ''' pending makes BeginTransaction throw.
        ''' </summary>
        Public Sub InitDbTrans()
            If dbVariable.objConn.State = ConnectionState.Closed Then
                dbVariable.objConn.Open()
            End If
            dbVariable.objTrans = dbVariable.objConn.BeginTransaction(IsolationLevel.ReadCommitted)
        End Sub

        ''' <summary>
        ''' After commit the transaction is disposed and cleared, so later calls run without one
        ''' while the connection stays open.
        ''' </summary>
        Public Sub DbTransCommit()
            Try
                dbVariable.objTrans.Commit()
                dbVariable.objTrans.Dispose()
                dbVariable.objTrans = Nothing
            Catch ex As SqlException
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors DbTransCommit: undoes the work, then clears objTrans so no later call attaches
        ''' the finished transaction.
        ''' </summary>
        Public Sub DbTransRollback()
            Try
                dbVariable.objTrans.Rollback()
                dbVariable.objTrans.Dispose()
                dbVariable.objTrans = Nothing
            Catch ex As SqlException
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub
    End Class
End Namespace
