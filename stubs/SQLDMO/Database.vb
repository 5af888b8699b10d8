' Stand-in for SQL-DMO's Database and the objects it holds (see Application.vb). Each list is read
' from the server's catalog tables sysobjects, syscolumns and syscomments when it is asked for.

Public Class Database
    Public Property Name As String
End Class

Public Class Database2
    Inherits Database

    Private ReadOnly server As SQLServer

    Friend Sub New(ByVal server As SQLServer)
        Me.server = server
    End Sub

    ''' <summary>
    ''' Each call runs a new catalog query and returns a new list, so objects made on the server
    ''' since show up at once, whereas SQL-DMO keeps its collections until their Refresh is called.
    ''' </summary>
    Public Function Tables() As List(Of Table)
        Return ReadWithColumns(Of Table)("'U', 'S'")
    End Function

    Public Function Views() As List(Of View)
        Return ReadWithColumns(Of View)("'V'")
    End Function

    Public Function StoredProcedures() As NamedList(Of StoredProcedure2)
        Return ReadWithText(Of StoredProcedure2)("'P'")
    End Function

    Public Function UserDefinedFunctions() As NamedList(Of UserDefinedFunction)
        Return ReadWithText(Of UserDefinedFunction)("'FN', 'IF', 'TF'")
    End Function

    Private Function ReadWithColumns(Of T As {Table, New})(ByVal xtypes As String) As List(Of T)
        Dim list As New List(Of T)
        Dim current As T = Nothing
        For Each row As DataRow In server.Execute(Name, "SELECT o.name, o.xtype, c.name AS colname FROM sysobjects o JOIN syscolumns c ON c.id = o.id WHERE o.xtype IN (" & xtypes & ") ORDER BY o.name, c.colid").Rows
            If current Is Nothing OrElse current.Name <> CStr(row("name")) Then
                current = New T With {.Name = CStr(row("name")), .SystemObject = CStr(row("xtype")).Trim() = "S"}
                list.Add(current)
            End If
            current.Columns.Add(New Column With {.Name = CStr(row("colname"))})
        Next
        Return list
    End Function

    Private Function ReadWithText(Of T As {DBObject, New})(ByVal xtypes As String) As NamedList(Of T)
        Dim list As New NamedList(Of T)
        For Each row As DataRow In server.Execute(Name, "SELECT o.name, c.text FROM sysobjects o JOIN syscomments c ON c.id = o.id WHERE o.xtype IN (" & xtypes & ") ORDER BY o.name").Rows
            list.Add(New T With {.Name = CStr(row("name")), .Text = CStr(row("text"))})
        Next
        Return list
    End Function
End Class

''' <summary>Objects in a list keyed by their names, as Item(name) reads them.</summary>
Public Class NamedList(Of T As DBObject)
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, T)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As T) As String
        Return item.Name
    End Function
End Class

Public Class DBObject
    Public Property Name As String
    Public Property SystemObject As Boolean
    Public Property Text As String
End Class

Public Class Column
    Public Property Name As String
End Class

Public Class Table
    Inherits DBObject
    Public ReadOnly Property Columns As New List(Of Column)
End Class

Public Class View
    Inherits Table

    Public Function ListColumns() As List(Of Column)
        Return Columns
    End Function
End Class

Public Class StoredProcedure
    Inherits DBObject
End Class

Public Class StoredProcedure2
    Inherits StoredProcedure
End Class

Public Class UserDefinedFunction
    Inherits DBObject
End Class
