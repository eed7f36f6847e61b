''' <summary>
''' A pay period's extracted data: the period's dates, the profiles and their totals in minutes.
''' </summary>
Public Class dsExtractData
    Inherits DataSet

    ''' <summary>
    ''' Builds the three tables by hand. Their column names and types match the SELECT lists of the
    ''' adapters below, so Fill puts each result column into the existing column of the same name. A
    ''' column renamed on only one side would make the fill add a new column instead.
    ''' </summary>
    Public Sub New()
        DataSetName = "dsExtractData"
        ' Holds one pay period's start and end dates; the tests insert a single row here.
        AddTable("tblSystem", "StartDatePeriod", GetType(Date), "EndDatePeriod", GetType(Date))
        AddTable("tblProfile", "idxProfile", GetType(Integer), "ptrCompany", GetType(Integer),
                 "NameDisplay", GetType(String), "NameLong", GetType(String), "AltID", GetType(String),
                 "NameDepartment", GetType(String), "Active", GetType(Boolean), "Hourly", GetType(Boolean))
        ' Each row belongs to the profile whose idxProfile equals ptrProfile. The totals are
        ' minutes held as Double, so 2430 means 40.5 hours.
        AddTable("tblTotals", "ptrProfile", GetType(Integer), "RegularTotal", GetType(Double),
                 "OT1", GetType(Double), "OT2", GetType(Double), "OT3", GetType(Double),
                 "VacTotal", GetType(Double), "HolTotal", GetType(Double), "SickTotal", GetType(Double),
                 "PTOTotal", GetType(Double), "JuryTotal", GetType(Double), "BereavementTotal", GetType(Double))
    End Sub

    ' Columns come in pairs: name, then type.
    Private Sub AddTable(ByVal Name As String, ByVal ParamArray Columns() As Object)
        ' Tables.Add throws on a duplicate table name, so each name may be used once per data set.
        Dim Table As DataTable = Tables.Add(Name)
        ' Step 2 walks the name and type pairs. For the tblSystem call, i takes 0 and 2, which
        ' adds StartDatePeriod and EndDatePeriod as Date. An odd count of arguments leaves the
        ' last name without a type, and Columns(i + 1) fails on it.
        For i As Integer = 0 To Columns.Length - 1 Step 2
            Table.Columns.Add(Columns(i), Columns(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' Each of these properties looks its table up by name on every call instead of keeping a
    ''' field.
    ''' </summary>
    Public ReadOnly Property tblSystem As DataTable
        Get
            Return Tables("tblSystem")
        End Get
    End Property

    Public ReadOnly Property tblProfile As DataTable
        Get
            Return Tables("tblProfile")
        End Get
    End Property

    Public ReadOnly Property tblTotals As DataTable
        Get
            Return Tables("tblTotals")
        End Get
    End Property

End Class

Namespace dsExtractDataTableAdapters

    ''' <summary>
    ''' Reads every row of tblSystem, since the query has no filter.
    ''' </summary>
    Public Class tblSystemTableAdapter
        Inherits TableAdapterBase

        Public Function Fill(ByVal DataTable As DataTable) As Integer
            Return FillWith(DataTable, "SELECT StartDatePeriod, EndDatePeriod FROM tblSystem")
        End Function

    End Class

    Public Class tblProfileTableAdapter
        Inherits TableAdapterBase

        ''' <summary>
        ''' The single ? is bound to ptrCompany by position. Because ClearBeforeFill is True by
        ''' default, each call replaces the profiles of the previous company instead of adding to
        ''' them.
        ''' </summary>
        Public Function FillByPtrCompany(ByVal DataTable As DataTable, ByVal ptrCompany As Integer) As Integer
            Return FillWith(DataTable, "SELECT idxProfile, ptrCompany, NameDisplay, NameLong, AltID, NameDepartment, Active, Hourly " &
                                       "FROM tblProfile WHERE ptrCompany = ?", ptrCompany)
        End Function

    End Class

    Public Class tblTotalsTableAdapter
        Inherits TableAdapterBase

        ''' <summary>
        ''' Reads the totals of one profile per call. Gathering several profiles into one table
        ''' needs ClearBeforeFill set to False, or each call empties the earlier rows.
        ''' </summary>
        Public Function FillByPtrProfile(ByVal DataTable As DataTable, ByVal ptrProfile As Integer) As Integer
            Return FillWith(DataTable, "SELECT ptrProfile, RegularTotal, OT1, OT2, OT3, VacTotal, HolTotal, SickTotal, " &
                                       "PTOTotal, JuryTotal, BereavementTotal FROM tblTotals WHERE ptrProfile = ?", ptrProfile)
        End Function

    End Class

    ''' <summary>
    ''' Has no query of its own and serves only as the type of the manager's property.
    ''' </summary>
    Public Class tblTransactionsTableAdapter
        Inherits TableAdapterBase
    End Class

    ''' <summary>
    ''' Holds the table adapters that the designer hands it; nothing here updates the database.
    ''' </summary>
    Public Class TableAdapterManager
        Inherits System.ComponentModel.Component

        Public Enum UpdateOrderOption
            InsertUpdateDelete = 0
        End Enum

        Public Property BackupDataSetBeforeUpdate As Boolean
        Public Property UpdateOrder As UpdateOrderOption
        Public Property tblProfileTableAdapter As tblProfileTableAdapter
        Public Property tblSystemTableAdapter As tblSystemTableAdapter
        Public Property tblTotalsTableAdapter As tblTotalsTableAdapter
        Public Property tblTransactionsTableAdapter As tblTransactionsTableAdapter
        ' Tables of the period database that this form doesn't read.
        Public Property tblCompanyTableAdapter As Object
        Public Property tblDepartmentTableAdapter As Object
        Public Property tblHolidaysTableAdapter As Object
        Public Property tblLocationTableAdapter As Object
        Public Property tblOvertimeTableAdapter As Object
        Public Property tblPayTypeTableAdapter As Object
        Public Property tblShiftTableAdapter As Object
    End Class

End Namespace
