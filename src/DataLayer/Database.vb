Imports System.Configuration
Imports System.Web
Imports Mono.Data.Sqlite

Namespace Passwordstate

    ''' <summary>
    ''' Runs parameterised SQL against the SQLite database named by the "Database" connection string in web.config.
    ''' Values are bound in order as @p0, @p1, ...
    ''' Between BeginTransaction and CommitTransaction or RollbackTransaction, every call of the request runs on one connection
    ''' inside one transaction.
    ''' </summary>
    Friend NotInheritable Class Database

        ''' <summary>
        ''' Outside a request there is no HttpContext, so no transaction is found and every call
        ''' opens its own connection. Inside a request, this is the transaction BeginTransaction
        ''' stored in the request's Items.
        ''' </summary>
        Private Shared Function CurrentTransaction() As SqliteTransaction
            Return If(HttpContext.Current Is Nothing, Nothing, CType(HttpContext.Current.Items("Database.Transaction"), SqliteTransaction))
        End Function

        Private Shared Function OpenConnection() As SqliteConnection
            Dim myConnection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString)
            myConnection.Open()
            Return myConnection
        End Function

        Private Shared Function CreateCommand(ByVal SQL As String, ByVal Values() As Object) As SqliteCommand
            Dim myTransaction As SqliteTransaction = CurrentTransaction()
            ' With an open transaction, the command joins it on that transaction's shared
            ' connection. Otherwise it gets a newly opened connection, which Query and Execute
            ' dispose.
            Dim myCommand As New SqliteCommand(SQL, If(myTransaction Is Nothing, OpenConnection(), myTransaction.Connection), myTransaction)
            For i As Integer = 0 To Values.Length - 1
                ' Parameters are named by position, so Values(0) binds @p0; Nothing is bound as
                ' DBNull, which gives SQL NULL.
                myCommand.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
            Next
            Return myCommand
        End Function

        Public Shared Function Query(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
            Dim dt As New DataTable
            ' The connection is disposed here only when it was opened for this command. Inside a
            ' transaction the second variable is Nothing, so the shared connection stays open
            ' until EndTransaction.
            Using myCommand As SqliteCommand = CreateCommand(SQL, Values), myConnection As SqliteConnection = If(myCommand.Transaction Is Nothing, myCommand.Connection, Nothing)
                Using myReader As SqliteDataReader = myCommand.ExecuteReader()
                    ' Load reads every row before the reader and connection close, so the returned
                    ' table needs neither of them.
                    dt.Load(myReader)
                End Using
            End Using
            Return dt
        End Function

        Public Shared Function Execute(ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
            Using myCommand As SqliteCommand = CreateCommand(SQL, Values), myConnection As SqliteConnection = If(myCommand.Transaction Is Nothing, myCommand.Connection, Nothing)
                ' Returns the number of rows changed; GrantListAccess treats 1 as success.
                Return myCommand.ExecuteNonQuery()
            End Using
        End Function

        Public Shared Sub BeginTransaction()
            ' The OnCommit list is stored before the transaction, so whenever CurrentTransaction
            ' finds a transaction, OnCommit and EndTransaction also find the list.
            HttpContext.Current.Items("Database.OnCommit") = New List(Of Action)
            HttpContext.Current.Items("Database.Transaction") = OpenConnection().BeginTransaction()
        End Sub

        ''' <summary>Runs Action at once, or when the open transaction commits; a rollback drops it.</summary>
        Public Shared Sub OnCommit(ByVal Action As Action)
            If CurrentTransaction() Is Nothing Then
                Action()
            Else
                CType(HttpContext.Current.Items("Database.OnCommit"), List(Of Action)).Add(Action)
            End If
        End Sub

        Public Shared Sub CommitTransaction()
            EndTransaction(True)
        End Sub

        ''' <summary>Undoes every change since BeginTransaction; does nothing when no transaction is open.</summary>
        Public Shared Sub RollbackTransaction()
            EndTransaction(False)
        End Sub

        Private Shared Sub EndTransaction(ByVal Commit As Boolean)
            Dim myTransaction As SqliteTransaction = CurrentTransaction()
            If myTransaction Is Nothing Then Exit Sub
            ' This is removed before the actions run, so their own Database calls, and any later
            ' calls in the request, open separate connections outside this transaction.
            HttpContext.Current.Items.Remove("Database.Transaction")
            Using myConnection As SqliteConnection = myTransaction.Connection
                If Commit Then
                    ' Actions run before Commit. If one throws, Commit is skipped and the
                    ' transaction ends uncommitted when its connection is closed.
                    CType(HttpContext.Current.Items("Database.OnCommit"), List(Of Action)).ForEach(Sub(myAction) myAction())
                    myTransaction.Commit()
                Else
                    myTransaction.Rollback()
                End If
            End Using
        End Sub

        ''' <summary>"@p{first}, @p{first+1}, ..." for an IN (...) list of Count values.</summary>
        Public Shared Function InList(ByVal First As Integer, ByVal Count As Integer) As String
            Dim names As New List(Of String)
            ' For example, InList(2, 3) gives "@p2, @p3, @p4". Callers pass First 0 so the names
            ' line up with the values they bind.
            For i As Integer = First To First + Count - 1
                names.Add("@p" & i)
            Next
            Return String.Join(", ", names)
        End Function

    End Class

End Namespace
