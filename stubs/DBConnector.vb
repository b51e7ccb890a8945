' Stand-in for the maker's DBConnector library and the SQL Server behind it: the same interface,
' implemented on one SQLite database file through Mono.Data.Sqlite.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace DBConnector

    Public Enum TrueFalseErrorType
        TRUE_TYPE
        FALSE_TYPE
        ERROR_TYPE
    End Enum

    Public Interface iDatabaseInterface
        Function GetDataSet(ByVal sSQL As String) As DataSet
        Function DatasetIsEmpty(ByVal dtsDataset As DataSet) As TrueFalseErrorType
        Function GetErrorException() As Exception
        Function ExecTransaction(ByVal sSQL As String) As Boolean
        Function Str2SQL(ByVal sValue As String) As String
        Function Identity() As Long
        Function BeginTransaction() As Boolean
        Function CommitTransaction() As Boolean
        Sub RollbackTransaction()
    End Interface

    ''' <summary>
    ''' One open connection to a SQLite file. The T-SQL forms that the callers write and SQLite lacks
    ''' (SELECT TOP n, getdate(), DELETE without FROM) are turned into SQLite's own, outside quoted literals.
    ''' </summary>
    Public Class clsSQLiteDatabase
        Implements iDatabaseInterface

        Private _conConnection As SqliteConnection
        Private _txnTransaction As SqliteTransaction
        Private _exError As Exception

        Public Sub New(ByVal sDatabaseFile As String)
            _conConnection = New SqliteConnection("Data Source=" & sDatabaseFile)
            _conConnection.Open()
        End Sub

        Public Function GetDataSet(ByVal sSQL As String) As DataSet Implements iDatabaseInterface.GetDataSet
            Return GetDataSet(sSQL, New Object() {})
        End Function

        ''' <summary>
        ''' Runs a query whose values are passed as parameters @p0, @p1, ... in the order given.
        ''' </summary>
        Public Function GetDataSet(ByVal sSQL As String, ByVal ParamArray aValues() As Object) As DataSet
            Try
                Dim dtsDataset As New DataSet
                Using adpAdapter As New SqliteDataAdapter(NewCommand(sSQL, aValues))
                    adpAdapter.Fill(dtsDataset)
                End Using
                Return dtsDataset
            Catch ex As Exception
                _exError = ex
                Return Nothing
            End Try
        End Function

        Public Function DatasetIsEmpty(ByVal dtsDataset As DataSet) As TrueFalseErrorType Implements iDatabaseInterface.DatasetIsEmpty
            If dtsDataset Is Nothing OrElse dtsDataset.Tables.Count = 0 Then Return TrueFalseErrorType.ERROR_TYPE
            If dtsDataset.Tables(0).Rows.Count = 0 Then Return TrueFalseErrorType.TRUE_TYPE
            Return TrueFalseErrorType.FALSE_TYPE
        End Function

        Public Function GetErrorException() As Exception Implements iDatabaseInterface.GetErrorException
            Return _exError
        End Function

        ''' <summary>
        ''' Runs the whole batch in one transaction, or inside the one that BeginTransaction opened,
        ''' which is then left to its owner to commit or roll back.
        ''' </summary>
        Public Function ExecTransaction(ByVal sSQL As String) As Boolean Implements iDatabaseInterface.ExecTransaction
            Dim txnOwn As SqliteTransaction = Nothing
            Try
                If _txnTransaction Is Nothing Then txnOwn = _conConnection.BeginTransaction()
                Using cmdCommand As SqliteCommand = NewCommand(sSQL, New Object() {}, txnOwn)
                    cmdCommand.ExecuteNonQuery()
                End Using
                If txnOwn IsNot Nothing Then txnOwn.Commit()
                Return True
            Catch ex As Exception
                _exError = ex
                If txnOwn IsNot Nothing Then txnOwn.Rollback()
                Return False
            End Try
        End Function

        Public Function Str2SQL(ByVal sValue As String) As String Implements iDatabaseInterface.Str2SQL
            Return "'" & Replace(sValue & "", "'", "''") & "'"
        End Function

        Public Function Identity() As Long Implements iDatabaseInterface.Identity
            Using cmdCommand As SqliteCommand = NewCommand("SELECT last_insert_rowid()", New Object() {})
                Return CLng(cmdCommand.ExecuteScalar())
            End Using
        End Function

        Public Function BeginTransaction() As Boolean Implements iDatabaseInterface.BeginTransaction
            Try
                _txnTransaction = _conConnection.BeginTransaction()
                Return True
            Catch ex As Exception
                _exError = ex
                Return False
            End Try
        End Function

        Public Function CommitTransaction() As Boolean Implements iDatabaseInterface.CommitTransaction
            Try
                _txnTransaction.Commit()
                Return True
            Catch ex As Exception
                _exError = ex
                Return False
            Finally
                _txnTransaction = Nothing
            End Try
        End Function

        Public Sub RollbackTransaction() Implements iDatabaseInterface.RollbackTransaction
            If _txnTransaction Is Nothing Then Exit Sub
            _txnTransaction.Rollback()
            _txnTransaction = Nothing
        End Sub

        Private Function NewCommand(ByVal sSQL As String, ByVal aValues() As Object, Optional ByVal txnOwn As SqliteTransaction = Nothing) As SqliteCommand
            Dim cmdCommand As SqliteCommand = _conConnection.CreateCommand()
            cmdCommand.CommandText = ToSQLite(sSQL)
            cmdCommand.Transaction = If(txnOwn, _txnTransaction)
            For iIndex As Integer = 0 To aValues.Length - 1
                cmdCommand.Parameters.AddWithValue("@p" & iIndex, aValues(iIndex))
            Next
            Return cmdCommand
        End Function

        Private Shared Function ToSQLite(ByVal sSQL As String) As String
            ' Even parts lie outside quoted literals, odd parts are the literals themselves.
            Dim aParts() As String = Regex.Split(sSQL, "('(?:[^']|'')*')")
            Dim sLimit As String = ""
            For iIndex As Integer = 0 To aParts.Length - 1 Step 2
                ' T-SQL's getdate() returns a datetime value taken from the database server's
                ' clock. Here it becomes SQLite text in the form YYYY-MM-DD HH:MM:SS, taken from
                ' the local clock of the machine that runs this program.
                aParts(iIndex) = Regex.Replace(aParts(iIndex), "\bgetdate\(\)", "datetime('now', 'localtime')", RegexOptions.IgnoreCase)
                aParts(iIndex) = Regex.Replace(aParts(iIndex), "\bDELETE\s+(?!FROM\b)", "DELETE FROM ", RegexOptions.IgnoreCase)
            Next
            ' T-SQL also accepts TOP (n) in parentheses, TOP after DISTINCT, and TOP in a subquery
            ' or a later statement of the batch. This stub rewrites only a bare TOP n that opens
            ' the batch and is followed by whitespace. Any other TOP goes to SQLite unchanged, and
            ' SQLite has no TOP.
            Dim mTop As Match = Regex.Match(aParts(0), "^\s*SELECT\s+TOP\s+(\d+)\s", RegexOptions.IgnoreCase)
            If mTop.Success Then
                aParts(0) = "SELECT " & aParts(0).Substring(mTop.Length)
                sLimit = " LIMIT " & mTop.Groups(1).Value
            End If
            Return String.Concat(aParts) & sLimit
        End Function

    End Class

End Namespace
