Imports System.IO

Module tpCommonMod

    ''' <summary>
    ''' Where the data lies: Root holds the company folders, Export and ExportDef; Database is the
    ''' main database file, which holds tblCompany.
    ''' </summary>
    Structure tpDataPathRec
        Dim Root As String
        Dim Database As String
    End Structure

    Public tpDataPath As tpDataPathRec

    ''' <summary>
    ''' Reads the data path that the setup program records in tpDataPath.txt in the program's
    ''' folder: line 1 the data root, line 2 the main database. False when the file is missing.
    ''' </summary>
    Public Function TPGetDataPath() As Boolean
        Dim PathFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tpDataPath.txt")
        If Not File.Exists(PathFile) Then Return False

        Dim Lines() As String = File.ReadAllLines(PathFile)
        tpDataPath.Root = Lines(0).Trim
        tpDataPath.Database = Lines(1).Trim
        Return True
    End Function

    ''' <summary>
    ''' Returns the connection string with its Data Source set to the given database file.
    ''' </summary>
    Public Function TPChangeDatabaseDataSource(ByVal ConnectionString As String, ByVal DatabaseFile As String) As String
        Dim Builder As New Common.DbConnectionStringBuilder()
        Builder.ConnectionString = ConnectionString
        Builder("Data Source") = DatabaseFile
        Return Builder.ConnectionString
    End Function

End Module
