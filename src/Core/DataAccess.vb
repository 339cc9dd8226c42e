Imports System.Configuration
Imports System.Data
Imports System.Data.Common

Namespace Cylaza.Mediware.CAS.Core

    ' Opens connections to the database that web.config names ("Hospital") through its ADO.NET provider.
    Friend Class DataAccess

        ''' <summary>
        ''' Builds the connection through the provider factory named by the entry's ProviderName and
        ''' returns it already open, so the caller owns it and must dispose it, as GetTable and
        ''' IndentBLL do with Using.
        ''' </summary>
        Public Shared Function Open() As DbConnection
            Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("Hospital")
            Dim connection As DbConnection = DbProviderFactories.GetFactory(setting.ProviderName).CreateConnection()
            connection.ConnectionString = setting.ConnectionString
            connection.Open()
            Return connection
        End Function

        Public Shared Function Command(ByVal connection As DbConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DbCommand
            Dim cmd As DbCommand = connection.CreateCommand()
            cmd.CommandText = sql
            For i As Integer = 0 To values.Length - 1 Step 2
                Dim parameter As DbParameter = cmd.CreateParameter()
                parameter.ParameterName = CStr(values(i))
                ' A Nothing value becomes DBNull so that the provider sends SQL NULL.
                parameter.Value = If(values(i + 1), DBNull.Value)
                cmd.Parameters.Add(parameter)
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Opens a connection just for this query and disposes it once the rows are loaded; the
        ''' DataTable keeps the rows after the connection closes.
        ''' </summary>
        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using connection As DbConnection = Open()
                Return GetTable(connection, sql, values)
            End Using
        End Function

        ''' <summary>
        ''' Leaves the caller's connection open so several queries can share it, as
        ''' GetReAgentConspData does; only the reader is disposed here.
        ''' </summary>
        Public Shared Function GetTable(ByVal connection As DbConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            Using reader As DbDataReader = Command(connection, sql, values).ExecuteReader()
                table.Load(reader)
            End Using
            Return table
        End Function

    End Class

End Namespace
