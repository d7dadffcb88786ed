Imports System.Configuration
Imports Mono.Data.Sqlite

Namespace Passwordstate

    ''' <summary>
    ''' Runs parameterised SQL against the SQLite database named by the "Database" connection string in web.config.
    ''' Values are bound in order as @p0, @p1, ...
    ''' </summary>
    Friend NotInheritable Class Database

        Private Shared Function CreateCommand(ByVal SQL As String, ByVal Values() As Object) As SqliteCommand
            Dim myConnection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString)
            myConnection.Open()
            Dim myCommand As New SqliteCommand(SQL, myConnection)
            For i As Integer = 0 To Values.Length - 1
                myCommand.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
            Next
            Return myCommand
        End Function

        Public Shared Function Query(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
            Dim dt As New DataTable
            Using myCommand As SqliteCommand = CreateCommand(SQL, Values), myConnection As SqliteConnection = myCommand.Connection
                Using myReader As SqliteDataReader = myCommand.ExecuteReader()
                    dt.Load(myReader)
                End Using
            End Using
            Return dt
        End Function

        Public Shared Function Execute(ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
            Using myCommand As SqliteCommand = CreateCommand(SQL, Values), myConnection As SqliteConnection = myCommand.Connection
                Return myCommand.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>"@p{first}, @p{first+1}, ..." for an IN (...) list of Count values.</summary>
        Public Shared Function InList(ByVal First As Integer, ByVal Count As Integer) As String
            Dim names As New List(Of String)
            For i As Integer = First To First + Count - 1
                names.Add("@p" & i)
            Next
            Return String.Join(", ", names)
        End Function

    End Class

End Namespace
