' Stand-in for SQL-DMO's SQLServer and Databases (see Application.vb).

Public Class SQLServer
    Private connection As SqlConnection

    Public Sub New()
        Databases = New Databases(Me)
    End Sub

    Public Property Name As String
    Public Property LoginSecure As Boolean = True
    ''' <summary>Seconds to wait for a connection.</summary>
    Public Property LoginTimeout As Integer = 15
    Public ReadOnly Property Databases As Databases

    ''' <summary>Throws with the client's message when the server does not answer.</summary>
    Public Sub Connect(Optional ByVal serverName As String = Nothing)
        If serverName IsNot Nothing Then Name = serverName
        connection = New SqlConnection(ConnectionString("master"))
        connection.Open()
    End Sub

    Public Sub DisConnect()
        If connection IsNot Nothing Then connection.Close()
    End Sub

    Private Function ConnectionString(ByVal databaseName As String) As String
        Return String.Format("Data Source={0};Initial Catalog={1};Integrated Security={2};Connect Timeout={3}", _
            Name, databaseName, LoginSecure, LoginTimeout)
    End Function

    ''' <summary>Runs a statement in the named database; returns its first result set.</summary>
    Friend Function Execute(ByVal databaseName As String, ByVal sql As String) As DataTable
        Dim result As New DataTable
        Using adapter As New SqlDataAdapter(sql, ConnectionString(databaseName))
            adapter.Fill(result)
        End Using
        Return result
    End Function
End Class

Public Class SQLServer2
    Inherits SQLServer
End Class

Public Class Databases
    Implements IEnumerable

    Private ReadOnly server As SQLServer

    Friend Sub New(ByVal server As SQLServer)
        Me.server = server
    End Sub

    ''' <summary>
    ''' Any name gives a Database2 here, with no check that the database exists, unlike SQL-DMO,
    ''' whose collection Item raises an error for a name that is not in the collection.
    ''' </summary>
    Public Function Item(ByVal name As String) As Database2
        Return New Database2(server) With {.Name = name}
    End Function

    ''' <summary>Creates the database on the server.</summary>
    Public Sub Add(ByVal database As Database)
        server.Execute("master", "CREATE DATABASE [" & database.Name.Replace("]", "]]") & "]")
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim list As New List(Of Database2)
        For Each row As DataRow In server.Execute("master", "SELECT name FROM sysdatabases ORDER BY name").Rows
            list.Add(Item(CStr(row("name"))))
        Next
        Return list.GetEnumerator()
    End Function
End Class
