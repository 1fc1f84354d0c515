' Stand-in for the Microsoft Access database engine, which does not run here: an ADO.NET provider
' factory, registered in the site's Web.config, that hands on to Mono.Data.Sqlite. Its data adapter
' rewrites the Access forms that the site's SQL uses into SQLite's before the query runs.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class AccessFactory
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New AccessFactory

    Public Overrides Function CreateConnection() As DbConnection
        Return New SqliteConnection
    End Function

    Public Overrides Function CreateDataAdapter() As DbDataAdapter
        Return New AccessDataAdapter
    End Function

End Class

Public Class AccessDataAdapter
    Inherits DbDataAdapter

    ''' <summary>
    ''' Outside quoted text, &amp; becomes ||, and a parenthesised "(select top N ...)" becomes
    ''' "select * from (select ... limit N)".
    ''' </summary>
    Protected Overrides Function Fill(ByVal dataSet As DataSet, ByVal startRecord As Integer, ByVal maxRecords As Integer, ByVal srcTable As String, ByVal command As IDbCommand, ByVal behavior As CommandBehavior) As Integer
        Dim sql As String = Regex.Replace(command.CommandText, "'[^']*'|&", Function(m) If(m.Value = "&", "||", m.Value))
        command.CommandText = Regex.Replace(sql, "\(\s*select\s+top\s+(\d+)\s+((?:[^()']|'[^']*'|\([^()]*\))*)\)", "select * from (select $2 limit $1)", RegexOptions.IgnoreCase)
        Return MyBase.Fill(dataSet, startRecord, maxRecords, srcTable, command, behavior)
    End Function

End Class
