' Holds a single structure of ten string fields, one preview row carrying employee, department,
' job, shift, earnings code, rate and hours values.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Object
Imports System.String
Imports System.Array

Module tpPaychexMod
    Structure tpPaychexPreviewRec
        Dim Emp As String
        Dim Name As String
        Dim OverrideDept As String
        Dim Job As String
        Dim Shift As String
        Dim D_E As String
        Dim EarningsCode As String
        ''' <summary>
        ''' Rate and hours are stored as text, so callers must convert them before doing any
        ''' arithmetic.
        ''' </summary>
        Dim OverrideRate As String
        Dim Hours As String
        Dim Filler1 As String
    End Structure
End Module
