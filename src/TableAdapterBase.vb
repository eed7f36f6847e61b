Imports System.Data.OleDb

''' <summary>
''' What the data sets' table adapters share: the connection, which the form re-points through
''' its ConnectionString, and a fill that runs one query with ? parameters.
''' </summary>
Public MustInherit Class TableAdapterBase
    Inherits System.ComponentModel.Component

    Public Property Connection As New OleDbConnection With {.ConnectionString = My.Settings.TPDataConnectionString}

    Public Property ClearBeforeFill As Boolean = True

    Protected Function FillWith(ByVal Table As DataTable, ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
        If ClearBeforeFill Then Table.Clear()
        Dim Adapter As New OleDbDataAdapter(Sql, Connection)
        For Each Value As Object In Values
            Adapter.SelectCommand.Parameters.AddWithValue("?", Value)
        Next
        Return Adapter.Fill(Table)
    End Function

End Class
