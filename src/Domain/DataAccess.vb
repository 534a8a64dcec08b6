Imports System.Configuration
Imports System.Data.Common

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Runs a query on the database of the "CAS" connection string in web.config, through the
    ''' provider that its providerName names. The values are passed as @p0, @p1, ... in order.
    ''' </summary>
    Friend Module DataAccess
        Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("CAS")
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory(setting.ProviderName)
            Using connection As DbConnection = factory.CreateConnection()
                connection.ConnectionString = setting.ConnectionString
                Dim command As DbCommand = connection.CreateCommand()
                command.CommandText = sql
                For i As Integer = 0 To values.Length - 1
                    Dim parameter As DbParameter = command.CreateParameter()
                    parameter.ParameterName = "@p" & i
                    parameter.Value = If(values(i), DBNull.Value)
                    command.Parameters.Add(parameter)
                Next
                connection.Open()
                Dim table As New DataTable
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function
    End Module
End Namespace
