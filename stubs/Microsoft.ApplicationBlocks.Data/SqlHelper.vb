' Stand-in for Microsoft.ApplicationBlocks.Data.SqlHelper (the data application block).
' Runs a stored procedure on MariaDB through MySqlConnector: "CALL name(?, ...)" with the
' values bound by position, as the block binds them to the procedure's parameters.
Imports System.Data
Imports MySqlConnector

Namespace Microsoft.ApplicationBlocks.Data

    Public NotInheritable Class SqlHelper

        ''' <summary>The reader closes its connection when it is closed.</summary>
        Public Shared Function ExecuteReader(ByVal connectionString As String, ByVal spName As String, ByVal ParamArray parameterValues() As Object) As IDataReader
            Dim connection As New MySqlConnection(connectionString)
            Try
                connection.Open()
                Return CreateCommand(connection, spName, parameterValues).ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Dispose()
                Throw
            End Try
        End Function

        Public Shared Function ExecuteNonQuery(ByVal connectionString As String, ByVal spName As String, ByVal ParamArray parameterValues() As Object) As Integer
            Using connection As New MySqlConnection(connectionString)
                connection.Open()
                Return CreateCommand(connection, spName, parameterValues).ExecuteNonQuery()
            End Using
        End Function

        Private Shared Function CreateCommand(ByVal connection As MySqlConnection, ByVal spName As String, ByVal parameterValues() As Object) As MySqlCommand
            Dim marks(parameterValues.Length - 1) As String
            Dim command As New MySqlCommand()
            command.Connection = connection
            For i As Integer = 0 To parameterValues.Length - 1
                marks(i) = "?"
                command.Parameters.Add(New MySqlParameter() With {.Value = If(parameterValues(i), DBNull.Value)})
            Next
            command.CommandText = "CALL " & spName & "(" & String.Join(", ", marks) & ")"
            Return command
        End Function

    End Class

End Namespace
