Imports System.Configuration
Imports System.Data.Common

Namespace Cylaza.Mediware.CAS.Core
    ''Reaches the lab database through the connection string "LabDB" of web.config and the provider it names.
    ''Values go in as parameters :p0, :p1 ... in the order given.
    Friend Module DataAccess
        ''' <summary>
        ''' Both fields are read once, when the module is first used. A missing "LabDB" entry leaves
        ''' Setting as Nothing, so the Factory initializer below throws when it reads ProviderName.
        ''' </summary>
        Private ReadOnly Setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("LabDB")
        ''' <summary>
        ''' The factory supplies the connection, the data adapter and, through the command, each
        ''' parameter. The SQL callers are therefore tied only to the provider that web.config
        ''' names.
        ''' </summary>
        Private ReadOnly Factory As DbProviderFactory = DbProviderFactories.GetFactory(Setting.ProviderName)

        ''' <summary>
        ''' Returns a connection that is already open. The caller owns it and must dispose of it, as
        ''' GetDataTable and UpdateSampleCancellation do with Using.
        ''' </summary>
        Friend Function OpenConnection() As DbConnection
            Dim connection As DbConnection = Factory.CreateConnection()
            connection.ConnectionString = Setting.ConnectionString
            connection.Open()
            Return connection
        End Function

        Friend Function CreateCommand(ByVal connection As DbConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DbCommand
            Dim command As DbCommand = connection.CreateCommand()
            command.CommandText = sql
            ' Parameters are named by position to match the :p0, :p1 ... placeholders. For
            ' example, three values become p0, p1 and p2. With no values, the command carries no
            ' parameters.
            For i As Integer = 0 To values.Length - 1
                Dim parameter As DbParameter = command.CreateParameter()
                parameter.ParameterName = "p" & i
                ' Nothing is turned into DBNull.Value so that the column receives SQL NULL.
                parameter.Value = If(values(i), DBNull.Value)
                command.Parameters.Add(parameter)
            Next
            Return command
        End Function

        ''' <summary>
        ''' Uses its own connection for this one query. The table is fully filled before Using
        ''' closes the connection, so its rows stay usable afterwards.
        ''' </summary>
        Friend Function GetDataTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using connection As DbConnection = OpenConnection()
                Dim adapter As DbDataAdapter = Factory.CreateDataAdapter()
                adapter.SelectCommand = CreateCommand(connection, sql, values)
                Dim table As New DataTable()
                adapter.Fill(table)
                Return table
            End Using
        End Function
    End Module
End Namespace
