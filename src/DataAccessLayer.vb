''' <summary>
''' The site's data access. The connection string named CricketForum in Web.config, and the
''' provider it names, choose the database.
''' </summary>
Public Class DataAccessLayer

    Public Shared Function ExecuteDataSet(ByVal statement As String) As DataSet
        Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("CricketForum")
        Dim factory As DbProviderFactory = DbProviderFactories.GetFactory(setting.ProviderName)
        Dim ds As New DataSet
        Using connection As DbConnection = factory.CreateConnection()
            connection.ConnectionString = setting.ConnectionString
            Dim adapter As DbDataAdapter = factory.CreateDataAdapter()
            adapter.SelectCommand = connection.CreateCommand()
            adapter.SelectCommand.CommandText = statement
            adapter.Fill(ds)
        End Using
        Return ds
    End Function

End Class
