' Stand-in for SQL-DMO (the COM library of SQL Server's client tools), which these machines cannot
' have. It holds only the members that MSDEManager calls and reaches each server through
' System.Data.SqlClient.

''' <summary>
''' The real library finds servers on the network; this one lists the names held in the environment
''' variable SQLDMO_SERVERS, separated by ';'.
''' </summary>
Public Class Application
    Public ReadOnly Property SQLServers As New SQLServers

    Public Function ListAvailableSQLServers() As NameList
        Dim names As New NameList
        Dim setting As String = Environment.GetEnvironmentVariable("SQLDMO_SERVERS")
        If setting Is Nothing Then Return names
        names.AddRange(setting.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries))
        Return names
    End Function
End Class

Public Class NameList
    Inherits List(Of String)
End Class

Public Class SQLServers
    Public Function Item(ByVal name As String) As SQLServer
        Return New SQLServer With {.Name = name}
    End Function
End Class
