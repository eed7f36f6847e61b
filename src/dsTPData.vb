''' <summary>
''' The main database's data: tblCompany, the companies listed by the form.
''' </summary>
Public Class dsTPData
    Inherits DataSet

    ''' <summary>
    ''' The column names match the SELECT in tblCompanyTableAdapter, so Fill fills these columns in
    ''' place.
    ''' </summary>
    Public Sub New()
        DataSetName = "dsTPData"
        Dim Company As DataTable = Tables.Add("tblCompany")
        Company.Columns.Add("idxCompany", GetType(Integer))
        Company.Columns.Add("NameCompany", GetType(String))
    End Sub

    Public ReadOnly Property tblCompany As DataTable
        Get
            Return Tables("tblCompany")
        End Get
    End Property

End Class

Namespace dsTPDataTableAdapters

    Public Class tblCompanyTableAdapter
        Inherits TableAdapterBase

        ''' <summary>
        ''' Reads all companies. With no ORDER BY, rows come in the order the database returns them.
        ''' </summary>
        Public Function Fill(ByVal DataTable As DataTable) As Integer
            Return FillWith(DataTable, "SELECT idxCompany, NameCompany FROM tblCompany")
        End Function

    End Class

End Namespace
