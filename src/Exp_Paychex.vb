' Exports one pay period's time totals as a fixed-width text file for payroll import, from a form
' where the user picks a company and an extracted pay period. On load the form points its table
' adapters at the main database, lists the pay-period folders and restores the saved earnings
' codes and export settings from a definition file. Export first reads the period dates through
' tpGetPeriodDates, which also repoints the saved connection string at that period's own
' tpData.mdb. NavigateRecords then depends on that connection string to read profiles and totals.
' Closing the form writes the definition file back.
Option Explicit On


Imports System.IO
Imports System.Console
Imports Paychex_Preview.tpPaychexMod.tpPaychexPreviewRec
Imports Paychex_Preview.tpPaychexMod
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Paychex_Preview.tpASCIIFileMod

Public Class Exp_Paychex

#Region "Initialization"

    ''' <summary>
    ''' Full path of the selected pay-period folder, built as data root, then company, then period.
    ''' It is rebuilt whenever either combo box changes.
    ''' </summary>
    Dim tpPayPeriodFileName As String
    ''' <summary>
    ''' Path of the definition file, which holds the export location, client ID and earnings codes
    ''' between runs.
    ''' </summary>
    Dim tpDefinitionFileName As String
    ''' <summary>
    ''' Start and end dates of the selected pay period, filled by tpGetPeriodDates through its ByRef
    ''' arguments.
    ''' </summary>
    Dim tpBeginPP As Date
    Dim tpEndPP As Date

#End Region

#Region "Form Events"


    ''' <summary>
    ''' Settings are saved before End, because End stops the process at once and nothing after it
    ''' runs.
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        SetPaychexDefinitions()
        End
    End Sub

    Private Sub BtnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        ' Starting the dialog at the current text means Cancel leaves SelectedPath unchanged, so
        ' the text box keeps its old value.
        FolderBrowser.SelectedPath = TxtFileLocation.Text
        FolderBrowser.ShowDialog()
        TxtFileLocation.Text = FolderBrowser.SelectedPath
    End Sub

    Private Sub BtnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExport.Click

        ' The period path is rebuilt from the combo boxes here rather than trusted from the field,
        ' so it matches what is on screen at export time.
        tpPayPeriodFileName = System.IO.Path.Combine(tpCommonMod.tpDataPath.Root, cboxCompany.Text)
        tpPayPeriodFileName = System.IO.Path.Combine(tpPayPeriodFileName, cboxPayPeriods.Text)
        ' Reading the dates must come first: it also switches the connection string to the
        ' period's database, and NavigateRecords reads from that database.
        If tpGetPeriodDates(tpPayPeriodFileName, tpBeginPP, tpEndPP) Then
            NavigateRecords()
        Else
            MsgBox("The dates of the pay period " & cboxPayPeriods.Text & " could not be read.", MsgBoxStyle.Critical, "Export Error")
        End If


    End Sub

    Private Sub Exp_Paychex_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = GetProgramTitle()
        ' Without a data path nothing else can be located, so the form shows a message and ends
        ' the program.
        If tpCommonMod.TPGetDataPath() Then
            TxtFileLocation.Text = System.IO.Path.Combine(tpCommonMod.tpDataPath.Root, "Export")
            txtClientID.Text = "0000"


            ' The stored connection string is rewritten to the main database and saved, undoing
            ' any earlier switch to a period database made by tpGetPeriodDates.
            My.Settings("TPDataConnectionString") = tpCommonMod.TPChangeDatabaseDataSource(My.Settings("TPDataConnectionString"), tpCommonMod.tpDataPath.Database)
            My.Settings.Save()
            taCompany.Connection.ConnectionString = My.Settings("TPDataConnectionString")

            '--- Totals Table
            taTotals.Connection.ConnectionString = My.Settings("TPDataConnectionString")

            '--- Profile Table
            taExtProfile.Connection.ConnectionString = My.Settings("TPDataConnectionString")

            '--- System Table
            taExtSystem.Connection.ConnectionString = My.Settings("TPDataConnectionString")

            '--- Company Table
            taCompany.Fill(DsTPData.tblCompany)

            '--- populate combobox items with list of pay periods
            tpPayPeriodFileName = ""
            ' The path is cleared first. Whatever tpGetExportFileTmp leaves in it is passed on,
            ' and a non-empty value makes UpdatePayPeriodList preselect that company and period.
            tpGetExportFileTmp(tpPayPeriodFileName)
            UpdatePayPeriodList(tpPayPeriodFileName)

            '--- Set the Pay Period File Path
            tpPayPeriodFileName = System.IO.Path.Combine(tpCommonMod.tpDataPath.Root, cboxCompany.Text)
            tpPayPeriodFileName = System.IO.Path.Combine(tpPayPeriodFileName, cboxPayPeriods.Text)

            '--- Set Definition File Name
            tpDefinitionFileName = System.IO.Path.Combine(tpCommonMod.tpDataPath.Root, "ExportDef\TP_Paychex Preview.def")

            '--- Get Export Definitions
            GetPaychexDefinitions()


            FolderBrowser.SelectedPath = TxtFileLocation.Text

        Else
            MsgBox("The data path has not been established." + vbCrLf + vbCrLf + _
                    "Run 'tpCentral' and configure you software before attempting to export time data.", MsgBoxStyle.Information)
            End
        End If

    End Sub

#End Region

#Region "Export Definitions"

    ''' <summary>
    ''' Loads the saved settings into the text boxes, creating the definition folder first so that a
    ''' later save can succeed.
    ''' </summary>
    Public Sub GetPaychexDefinitions()
        Dim dPath As String

        dPath = System.IO.Directory.GetParent(tpDefinitionFileName).FullName
        If Not System.IO.Directory.Exists(dPath) Then
            System.IO.Directory.CreateDirectory(dPath)
        End If
        If System.IO.File.Exists(tpDefinitionFileName) Then
            Try
                Dim S As String = tpReadFile(tpDefinitionFileName)
                ' Splitting on CR alone leaves each later piece starting with the LF from the CRLF
                ' written by WriteLine. Trim removes that LF. Index 0 is the version line and
                ' index 1 the separator, so values start at index 2.
                Dim FL() As String = S.Split(vbCr)

                ' A file with fewer than 14 lines throws at the first missing index. The empty
                ' Catch then keeps the values already assigned and the defaults for the rest.
                TxtFileLocation.Text = FL(2).Trim
                txtClientID.Text = FL(3).Trim
                TxtRegular.Text = FL(4).Trim
                TxtOT1.Text = FL(5).Trim
                TxtOT2.Text = FL(6).Trim
                txtOT3.Text = FL(7).Trim
                TxtVac.Text = FL(8).Trim
                TxtHoliday.Text = FL(9).Trim
                TxtSick.Text = FL(10).Trim
                txtPTO.Text = FL(11).Trim
                txtJury.Text = FL(12).Trim
                txtBereavement.Text = FL(13).Trim

            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the settings in the same order GetPaychexDefinitions reads them: version, separator,
    ''' then twelve values. Any write error is ignored.
    ''' </summary>
    Public Sub SetPaychexDefinitions()

        Try
            Dim F As Object = File.CreateText(tpDefinitionFileName)

            ' These two header lines fill indexes 0 and 1, which the reader skips.
            F.WriteLine("V4.00")
            F.WriteLine("*******************************")
            F.WriteLine(TxtFileLocation.Text())
            F.WriteLine(txtClientID.Text)
            F.WriteLine(TxtRegular.Text)
            F.WriteLine(TxtOT1.Text)
            F.WriteLine(TxtOT2.Text)
            F.WriteLine(txtOT3.Text)
            F.WriteLine(TxtVac.Text)
            F.WriteLine(TxtHoliday.Text)
            F.WriteLine(TxtSick.Text)
            F.WriteLine(txtPTO.Text)
            F.WriteLine(txtJury.Text)
            F.WriteLine(txtBereavement.Text)

            F.Close()

        Catch

        End Try

    End Sub

#End Region

#Region "Export Area"

    ''' <summary>
    ''' Returns True only when the period's system table yields both dates. Any error, including an
    ''' empty table, gives False. The connection string is changed and saved before the read, so it
    ''' stays changed even when the read fails.
    ''' </summary>
    Public Function tpGetPeriodDates(ByVal PPPath As String, ByRef TBegin As DateTime, ByRef TEnd As DateTime) As Boolean
        tpGetPeriodDates = False
        Try

            '--- System Table
            My.Settings("TPDataConnectionString") = tpCommonMod.TPChangeDatabaseDataSource(My.Settings("TPDataConnectionString"), PPPath & "\" & "tpData.mdb")
            My.Settings.Save()
            taExtSystem.Connection.ConnectionString = My.Settings("TPDataConnectionString")

            taExtSystem.Fill(DsExtractData.tblSystem)
            With DsExtractData.tblSystem
                ' Only the first row of tblSystem is read for the period dates.
                TBegin = .Rows(0)("StartDatePeriod")
                TEnd = .Rows(0)("EndDatePeriod")

            End With

            tpGetPeriodDates = True

        Catch
        End Try

    End Function

    ''' <summary>
    ''' Writes one line per non-zero earnings total per active employee. The file is named from the
    ''' client ID, for example client 0000 gives 0000_ta.txt in the export folder. Each line is Emp
    ''' 6, Name 25, OverrideDept 6, Job 12, Shift 1, D_E 1, EarningsCode 2, OverrideRate 9, Hours 8
    ''' and Filler 58, which adds up to 128 characters when each part has its full width.
    ''' </summary>
    Private Sub NavigateRecords()

        '--- Profile Table
        taExtProfile.Connection.ConnectionString = My.Settings("TPDataConnectionString")

        '--- Totals Table
        taTotals.Connection.ConnectionString = My.Settings("TPDataConnectionString")

        '--- Transactions Table
        taTrans.Connection.ConnectionString = My.Settings("TPDataConnectionString")

        Dim tpProfileTable As DataTable = DsExtractData.tblProfile
        With tpProfileTable

            Dim tpTotalsTable As DataTable
            Dim r As DataRow
            Dim r1 As New tpPaychexPreviewRec

            Dim L As Object
            Dim tpCompany As Double


            ' The company combo box is bound to the company table, and SelectedValue supplies the
            ' key used to filter profiles.
            tpCompany = cboxCompany.SelectedValue

            taExtProfile.FillByPtrCompany(DsExtractData.tblProfile, tpCompany)
            Dim PathName As String
            Dim lprofile As Double

            If Not Directory.Exists(TxtFileLocation.Text) Then
                Directory.CreateDirectory(TxtFileLocation.Text)
            End If

            If txtClientID.Text.Trim <> "" Then
                ' File.CreateText overwrites an existing file of the same name.
                PathName = System.IO.Path.Combine(TxtFileLocation.Text, txtClientID.Text + "_" + "ta" + ".txt")
                Dim F As StreamWriter = File.CreateText(PathName)
                With tpProfileTable

                    ' An empty profile table writes an empty file.
                    For L = 0 To .Rows.Count - 1

                        lprofile = .Rows(L)("idxProfile")

                        '--- Skip any profile that is not active
                        If .Rows(L)("Active") = True Then
                            r1.Name = .Rows(L)("NameDisplay")
                            ' Padding and then cutting always gives exactly 25 characters: longer
                            ' names are cut short and shorter ones are padded with spaces.
                            r1.Name = r1.Name.PadRight(25, " ").Substring(0, 25)
                            If Not IsDBNull(.Rows(L)("AltID")) Then
                                r1.Emp = .Rows(L)("AltID")
                            Else
                                r1.Emp = ""
                            End If

                            ' An ID that is too long or empty stops the whole export. The file is
                            ' closed with only the lines written so far and no success message is
                            ' shown.
                            If r1.Emp.Length > 6 Then
                                MsgBox("The Alternative ID " & r1.Emp & " for employee " & vbCrLf & vbCrLf & r1.Name & vbCrLf & vbCrLf & "is too long.", vbExclamation)
                                F.Close()
                                Exit Sub
                            ElseIf r1.Emp.Length = 0 Then
                                MsgBox("The Alternative ID for employee " & vbCrLf & vbCrLf & r1.Name & vbCrLf & vbCrLf & "is blank.", vbExclamation)
                                F.Close()
                                Exit Sub
                            Else
                                ' Right-aligns the ID in six columns. For example "123" becomes
                                ' three spaces followed by 123.
                                r1.Emp = r1.Emp.PadLeft(6, " ")
                            End If

                            Dim DeptName As String = .Rows(L)("NameDepartment")
                            ' Only the first six characters can be used. The department overrides
                            ' the default only if those characters are numeric. For example
                            ' "004512" is used, while "Sales1" leaves six blanks.
                            If DeptName.Length >= 6 Then
                                DeptName = DeptName.Substring(0, 6)
                            End If
                            ' The field starts as six blanks each time because r1 is reused for
                            ' every employee.
                            r1.OverrideDept = Space(6)
                            If IsNumeric(DeptName) Then
                                r1.OverrideDept = DeptName
                            End If

                            r1.Job = Space(12)          '--- must be ignored
                            r1.Shift = Space(1)
                            r1.D_E = "E"
                            r1.OverrideRate = Space(9)      '--- must be ignored
                            r1.Filler1 = Space(58)

                            ' After padding, this test fails only when AltID held nothing but
                            ' spaces. That case reaches the Else branch and stops the export.
                            If r1.Emp.Trim <> "" Then
                                taTotals.FillByPtrProfile(DsExtractData.tblTotals, lprofile)
                                tpTotalsTable = DsExtractData.tblTotals

                                With tpTotalsTable
                                    ' Only the first totals row is used. An employee with no
                                    ' totals row writes no lines.
                                    If .Rows.Count > 0 Then

                                        r = .Rows(0)
                                        ' Totals are stored in minutes. For example, 450 minutes
                                        ' gives 7.50, which is right-aligned to "    7.50". A
                                        ' total of zero formats as 0.00 and is not written.
                                        ' PadRight(2) pads a short code but does not cut a code
                                        ' longer than two characters.
                                        r1.Hours = Format(r("VacTotal") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = TxtVac.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        r1.Hours = Format(r("HolTotal") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = TxtHoliday.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        r1.Hours = Format(r("SickTotal") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = TxtSick.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        ' Each earnings type repeats the same pattern and changes
                                        ' only the Hours and EarningsCode fields, so the lines for
                                        ' one employee come in the order vacation, holiday, sick,
                                        ' OT1 to OT3, PTO, jury, bereavement, and regular last.
                                        r1.Hours = Format(r("OT1") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = TxtOT1.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        r1.Hours = Format(r("OT2") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = TxtOT2.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        r1.Hours = Format(r("OT3") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = txtOT3.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If

                                        r1.Hours = Format(r("PTOTotal") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = txtPTO.Text.PadRight(2, " ")

                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        r1.Hours = Format(r("JuryTotal") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = txtJury.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        r1.Hours = Format(r("BereavementTotal") / 60, "0.00").PadLeft(8, " ")
                                        r1.EarningsCode = txtBereavement.Text.PadRight(2, " ")
                                        If r1.Hours > 0 Then
                                            F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                        End If
                                        ' Regular hours are exported only for profiles marked
                                        ' Hourly. Other profiles still get their leave and
                                        ' overtime lines.
                                        If tpProfileTable.Rows(L)("Hourly") = True Then
                                            r1.Hours = Format(r("RegularTotal") / 60, "0.00").PadLeft(8, " ")
                                            r1.EarningsCode = TxtRegular.Text.PadRight(2, " ")
                                            If r1.Hours > 0 Then
                                                F.WriteLine(r1.Emp + r1.Name + r1.OverrideDept + r1.Job + r1.Shift + r1.D_E + r1.EarningsCode + r1.OverrideRate + r1.Hours + r1.Filler1)
                                            End If

                                        End If
                                    End If

                                End With

                            Else
                                ' Two messages are shown, the file is closed with only the lines
                                ' written so far, and the remaining employees are not processed.
                                Dim Status As Object = "Employee '" + .Rows(L)("NameLong") + "' does not have a valid Alternative ID number" + vbLf + vbTab + "check the employee profile in ZalvaRex Central"
                                MsgBox(Status, , "Paychex Preview Export")
                                MsgBox("Export was not successful!", MsgBoxStyle.Critical)
                                F.Close()
                                Exit Sub
                            End If
                        End If
                    Next L
                End With


                F.Close()

                ' The success message is reached only when every active profile passed the ID
                ' checks.
                MsgBox("The export was created successfully!", MsgBoxStyle.Information, "Successful Export")
            Else
                MsgBox("You must enter a name for the file to continue.", MsgBoxStyle.Information, "Export Error")
            End If
        End With

    End Sub

#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Matches the exact text "True" only, with case counting, so "true" or "TRUE" returns False.
    ''' </summary>
    Public Function ToBoolean(ByVal S As String) As Boolean
        If S = "True" Then
            ToBoolean = True
        Else
            ToBoolean = False
        End If
    End Function

#End Region

#Region "File Naming"

    ''' <summary>
    ''' Loc is joined to the name without a separator, so it must already end with one. The end date
    ''' gives six digits in month, day, two-digit-year order. If the dates cannot be read, the
    ''' previous value of tpEndPP is used.
    ''' </summary>
    Public Function tpCreateFileName(ByVal FN As String, ByVal Loc As String) As String

        ' This call has the same side effect as at export: it repoints the saved connection string
        ' at FN's database.
        tpGetPeriodDates(FN, tpBeginPP, tpEndPP)

        tpCreateFileName = Loc & Format(tpEndPP, "MMddyy") & ".csv"

    End Function

    Public Function GetProgramTitle() As String

        '--- Definitions
        Dim TitleString As String = ""

        '--- Initialize
        Dim MyAssembly As System.Reflection.Assembly = _
            System.Reflection.Assembly.GetExecutingAssembly()
        Dim MyAssemblyName As System.Reflection.AssemblyName = _
            MyAssembly.GetName()

        ' Drops the first four characters of the assembly name. For example, an assembly named
        ' AbcdWidget at version 1.2.3 gives "Widget Export    Version: 1.2.3". A name shorter than
        ' four characters throws here.
        TitleString = MyAssemblyName.Name.Substring(4) & " Export    "

        TitleString &= "Version: " & MyAssemblyName.Version.Major & "." & MyAssemblyName.Version.Minor & "." & MyAssemblyName.Version.Build

        Return TitleString

    End Function

#End Region

#Region "Populate Appropriate Comboboxes"

    ''' <summary>
    ''' Refills the period list from the subfolders of the selected company's folder, then
    ''' optionally selects a company and period taken from FN.
    ''' </summary>
    Public Sub UpdatePayPeriodList(ByVal FN As String)
        '-------------------------------------------------------------------
        ' Initialize Combobox Items
        '-------------------------------------------------------------------

        Dim PPPath As String
        Dim ReportFolders() As String
        Dim i As Object
        Dim FolderName, CompanyName As String

        PPPath = System.IO.Path.Combine(tpCommonMod.tpDataPath.Root, cboxCompany.Text)

        If System.IO.Directory.Exists(PPPath) Then
            '--- get list of all pay period directories

            ReportFolders = System.IO.Directory.GetDirectories(PPPath)
            ' The folders are listed in reverse of the order returned, and index 0 is selected
            ' afterwards, which the code treats as the most recent period.
            Array.Reverse(ReportFolders)

            If ReportFolders.GetUpperBound(0) >= 0 Then
                '--- add pay periods to combobox list
                Me.cboxPayPeriods.Items.Clear()
                For i = 0 To ReportFolders.GetUpperBound(0)
                    Me.cboxPayPeriods.Items.Add(System.IO.Path.GetFileName(ReportFolders(i)))
                Next

                '--- set the index to to most recent pay period
                Me.cboxPayPeriods.SelectedIndex = 0
            Else
                Me.cboxPayPeriods.Items.Clear()
                ' A placeholder entry keeps the combo box selectable. Exporting with it builds a
                ' path to a folder that does not exist, so reading the dates fails.
                Me.cboxPayPeriods.Items.Add("No Extracted Pay Period")
                Me.cboxPayPeriods.SelectedIndex = 0
            End If
        Else
            Me.cboxPayPeriods.Items.Clear()
            Me.cboxPayPeriods.Items.Add("No Extracted Pay Period")
            Me.cboxPayPeriods.SelectedIndex = 0
        End If


        If FN <> "" Then
            ' FN is read as root, then company, then period. The last path part is the period
            ' folder and the part before it is the company folder.
            FolderName = System.IO.Path.GetFileName(FN)
            CompanyName = System.IO.Path.GetDirectoryName(FN)
            CompanyName = System.IO.Path.GetFileName(CompanyName)

            Me.cboxCompany.Text = CompanyName
            Me.cboxPayPeriods.Text = FolderName

            With Me.cboxCompany
                ' The company is assigned through both Text and SelectedText so that it appears in
                ' the box. The same is done for the period below.
                .SelectedText = CompanyName
            End With

            With Me.cboxPayPeriods
                .SelectedText = FolderName
            End With
        End If

    End Sub


    Private Sub cboxCompany_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxCompany.SelectedIndexChanged

        ' Refreshing the list sets SelectedIndex to 0, which can also fire the pay-period handler.
        ' Both handlers rebuild the same path.
        UpdatePayPeriodList("")
        tpPayPeriodFileName = System.IO.Path.Combine(tpCommonMod.tpDataPath.Root, cboxCompany.Text)
        tpPayPeriodFileName = System.IO.Path.Combine(tpPayPeriodFileName, cboxPayPeriods.Text)

    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

#End Region
#Region "Check for updates"

    Private Sub btnUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdates.Click
        '--- Call Windows Process for Updates
        tpCheckForUpdates()
    End Sub

    ''' <summary>
    ''' If the updater is already running, its window is brought to the front instead of starting a
    ''' second copy. Otherwise it is started with the /checknow argument. A launch failure shows the
    ''' exception text and then an install hint.
    ''' </summary>
    Public Function tpCheckForUpdates() As Boolean

        Dim strPath As String ' Command to run, with path

        Dim StartInfo As New System.Diagnostics.ProcessStartInfo()
        With StartInfo
            strPath = System.Windows.Forms.Application.StartupPath
            '--- Run Updater to check for updates
            .FileName = strPath & "\Payroll Export Updaters\Exp_Paychex_Preview_Updater.exe"   ' Path to executable
            .Arguments = "/checknow"

            'Deal with previously running versions of Updater
            Dim i, ProcessID As Integer
            ' The name check has no .exe extension, because process names are compared without it.
            If System.Diagnostics.Process.GetProcessesByName("Exp_Paychex_Preview_Updater").Length > 0 Then
                'has the user already launched this program?
                Dim Processes() As Process = System.Diagnostics.Process.GetProcesses

                'go through each running process and compare names
                For i = 0 To Processes.GetUpperBound(0)
                    ' The first process with a matching name is used, and its Id is passed to
                    ' AppActivate to bring its window to the front.
                    If Processes(i).ProcessName = "Exp_Paychex_Preview_Updater" Then
                        ProcessID = Processes(i).Id
                        Exit For
                    End If
                Next

                'bring the other instance of the application into the foreground
                AppActivate(ProcessID) ' Bring other instance to front instead of starting
            Else

                Try
                    System.Diagnostics.Process.Start(StartInfo) ' Starts the Updater

                Catch ex As Exception
                    MsgBox(ex.Message)
                    MsgBox("Failed to launch Paychex Preview Updater." + vbCrLf + vbCrLf + _
                           "Check to make sure that Paychex Preview Updater is installed on this computer.", MsgBoxStyle.Exclamation)
                End Try
            End If


        End With

    End Function

    ''' <summary>
    ''' Keeps the period path in step with the selected period, so other code that reads the field
    ''' sees the current choice.
    ''' </summary>
    Private Sub cboxPayPeriods_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxPayPeriods.SelectedIndexChanged

        tpPayPeriodFileName = System.IO.Path.Combine(tpCommonMod.tpDataPath.Root, cboxCompany.Text)
        tpPayPeriodFileName = System.IO.Path.Combine(tpPayPeriodFileName, cboxPayPeriods.Text)

    End Sub


#End Region

    Private Sub btnUserGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserGuide.Click
        '--- Show User Guide
        Dim strPath As String

        strPath = Application.StartupPath

        ' Starting the PDF by path opens it in whatever program is set for that file type. The
        ' call throws if the file is missing or no program is associated with PDF files.
        System.Diagnostics.Process.Start(strPath & "\PaychexPreviewExport.pdf")


    End Sub

End Class
