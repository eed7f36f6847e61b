Imports Paychex_Preview

''' <summary>
''' Each job of the form, through the form as the program creates it, on a data root of the test's own.
''' </summary>
Public Class ExpPaychexTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own data root under the
    ''' temp folder and rewrites tpDataPath.txt to point at it.
    ''' </summary>
    Private ReadOnly Data As New DataRoot()
    ''' <summary>
    ''' Forms opened by StartForm, kept so Dispose can release every one of them.
    ''' </summary>
    Private ReadOnly Started As New List(Of Form)

    ''' <summary>
    ''' Ann is active and hourly, with AltID '12' and department '123456'. Her totals are 2430
    ''' regular, 60 OT1 and 120 vacation minutes.
    ''' </summary>
    Private Const Hourly As String = "INSERT INTO tblProfile VALUES (1, 1, 'Smith, Ann', 'Ann Smith', '12', '123456', 1, 1); " &
        "INSERT INTO tblTotals VALUES (1, 2430, 60, 0, 0, 120, 0, 0, 0, 0, 0); "
    ''' <summary>
    ''' Bob's display name is 33 characters long, longer than the 25-wide Name field. His totals are
    ''' 4800 regular and 480 holiday minutes.
    ''' </summary>
    Private Const Salaried As String = "INSERT INTO tblProfile VALUES (2, 1, 'Jones-Whitfield, Robert Alexander', 'Bob Jones', '7', 'Sales', 1, 0); " &
        "INSERT INTO tblTotals VALUES (2, 4800, 0, 0, 0, 0, 480, 0, 0, 0, 0); "
    ''' <summary>
    ''' The inactive profile has 600 regular minutes and is expected to produce no export line.
    ''' </summary>
    Private Const Inactive As String = "INSERT INTO tblProfile VALUES (3, 1, 'Gone, Old', 'Old Gone', '9', '1', 0, 1); " &
        "INSERT INTO tblTotals VALUES (3, 600, 0, 0, 0, 0, 0, 0, 0, 0, 0); "

    ''' <summary>
    ''' Show raises Load, so the form fills its lists from the data root as it does at program
    ''' start.
    ''' </summary>
    Private Function StartForm() As Exp_Paychex
        Dim Form As New Exp_Paychex()
        Started.Add(Form)
        Form.Show()
        Return Form
    End Function

    ''' <summary>
    ''' Searches nested containers too, and throws when no control has the name.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal Form As Form, ByVal Name As String) As T
        Return CType(Form.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' GetItemText returns display text, so bound rows and plain strings compare alike.
    ''' </summary>
    Private Shared Function Items(ByVal Box As ComboBox) As String()
        Return Box.Items.Cast(Of Object)().Select(Function(Item) Box.GetItemText(Item)).ToArray()
    End Function

    ''' <summary>
    ''' Clicks the button and closes each message box it shows; returns them as "caption: text".
    ''' </summary>
    Private Shared Function Click(ByVal Form As Form, ByVal ButtonName As String) As List(Of String)
        Dim Messages As New List(Of String)
        ' Message boxes are modal, so PerformClick returns only after they close. The timer ticks
        ' inside their message loop and closes every open form other than the one under test. It
        ' must be started before the click.
        Dim Closer As New Timer With {.Interval = 50}
        AddHandler Closer.Tick,
            Sub()
                For Each Box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(Other) Other IsNot Form).ToList()
                    ' Mono's message box keeps its text in a private field.
                    Dim TextField = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    Messages.Add(Box.Text & ": " & CStr(TextField.GetValue(Box)))
                    Box.Close()
                Next
            End Sub
        Closer.Start()
        Find(Of Button)(Form, ButtonName).PerformClick()
        ' Disposed after the click so that no tick fires during a later step.
        Closer.Dispose()
        Return Messages
    End Function

    ' One fixed-width export line: Emp 6, Name 25, OverrideDept 6, Job 12, Shift 1, D_E 1,
    ' EarningsCode 2, OverrideRate 9, Hours 8, Filler 58.
    Private Shared Function Line(ByVal Emp As String, ByVal Name As String, ByVal Dept As String, ByVal Code As String, ByVal Hours As String) As String
        ' Name and Dept are padded, not cut, so callers pass names already cut to 25 characters.
        ' Job and Shift are 13 blanks and D_E is always "E", giving 128 characters in all.
        Return Emp.PadLeft(6) & Name.PadRight(25) & Dept.PadRight(6) & Space(13) & "E" & Code.PadRight(2) & Space(9) & Hours.PadLeft(8) & Space(58)
    End Function

    <Fact>
    Public Sub StartListsCompaniesAndPreselectsThePeriodLeftBySetup()
        Data.AddPeriod("2026-11-15", "")
        Data.AddPeriod("2026-11-30", "")
        ' The line ends with CrLf; tpGetExportFileTmp reads only the first line and trims it.
        File.WriteAllText(Path.Combine(Data.Root, "tpExportFile.tmp"), Data.Period("2026-11-15") & vbCrLf)

        Dim Form As Exp_Paychex = StartForm()

        Assert.Equal("Paychex Preview Export    Version: 1.0.0", Form.Text)
        Assert.Equal({"Acme", "Beta"}, Items(Find(Of ComboBox)(Form, "cboxCompany")))
        Assert.Equal("Acme", Find(Of ComboBox)(Form, "cboxCompany").Text)
        ' Sorted so that the test does not depend on the order in which the form lists folders.
        Assert.Equal({"2026-11-15", "2026-11-30"}, Items(Find(Of ComboBox)(Form, "cboxPayPeriods")).OrderBy(Function(Name) Name))
        Assert.Equal("2026-11-15", Find(Of ComboBox)(Form, "cboxPayPeriods").Text)
        Assert.Equal(Path.Combine(Data.Root, "Export"), Find(Of TextBox)(Form, "TxtFileLocation").Text)
    End Sub

    <Fact>
    Public Sub ChoosingACompanyListsItsPeriodsOrThePlaceholder()
        Data.AddPeriod("2026-11-30", "")
        Dim Form As Exp_Paychex = StartForm()
        Dim Company As ComboBox = Find(Of ComboBox)(Form, "cboxCompany")

        ' Beta has no period folders, so its list holds only the placeholder.
        Company.SelectedIndex = 1
        Assert.Equal({"No Extracted Pay Period"}, Items(Find(Of ComboBox)(Form, "cboxPayPeriods")))

        Company.SelectedIndex = 0
        Assert.Equal({"2026-11-30"}, Items(Find(Of ComboBox)(Form, "cboxPayPeriods")))
    End Sub

    <Fact>
    Public Sub ExportWritesALinePerNonZeroCategoryOfEachActiveProfile()
        Data.AddPeriod("2026-11-30", Hourly & Salaried & Inactive)
        Dim Form As Exp_Paychex = StartForm()
        Find(Of ComboBox)(Form, "cboxCompany").SelectedIndex = 0
        ' The client number names the output file, here 4321_ta.txt.
        Find(Of TextBox)(Form, "txtClientID").Text = "4321"

        Dim Messages As List(Of String) = Click(Form, "BtnExport")

        Assert.Equal({"Successful Export: The export was created successfully!"}, Messages)
        ' Ann's 120 vacation minutes become 2.00 hours under code 5, 60 OT1 minutes become 1.00
        ' under code 2, and 2430 regular minutes become 40.50 under code 1. Bob's 480 holiday
        ' minutes become 8.00 under code 6, with his name cut to 25 characters. His regular
        ' minutes and the inactive profile give no line.
        Assert.Equal({Line("12", "Smith, Ann", "123456", "5", "2.00"),
                      Line("12", "Smith, Ann", "123456", "2", "1.00"),
                      Line("12", "Smith, Ann", "123456", "1", "40.50"),
                      Line("7", "Jones-Whitfield, Robert A", "", "6", "8.00")},
                     File.ReadAllLines(Path.Combine(Data.Root, "Export", "4321_ta.txt")))
    End Sub

    <Theory>
    <InlineData("'1234567'", "is too long.", 1)>
    <InlineData("NULL", "is blank.", 1)>
    <InlineData("'   '", "does not have a valid Alternative ID", 2)>
    Public Sub ExportStopsOnAnInvalidAltID(ByVal AltID As String, ByVal Message As String, ByVal Count As Integer)
        ' '1234567' has seven characters, one more than the six-wide Emp field. NULL is blank, and
        ' three spaces give two messages. Ann's three lines are expected to be written before the
        ' stop.
        Data.AddPeriod("2026-11-30", Hourly & "INSERT INTO tblProfile VALUES (4, 1, 'Doe, Jo', 'Jo Doe', " & AltID & ", '1', 1, 1); " &
                       "INSERT INTO tblTotals VALUES (4, 600, 0, 0, 0, 0, 0, 0, 0, 0, 0);")
        Dim Form As Exp_Paychex = StartForm()
        Find(Of ComboBox)(Form, "cboxCompany").SelectedIndex = 0

        ' txtClientID is left untouched here, so the file takes the client number the form starts
        ' with, 0000.
        Dim Messages As List(Of String) = Click(Form, "BtnExport")

        Assert.Equal(Count, Messages.Count)
        Assert.Contains(Message, Messages(0))
        ' The lines of the employees before the stop are in the file, and the file is closed.
        Assert.Equal(3, File.ReadAllLines(Path.Combine(Data.Root, "Export", "0000_ta.txt")).Length)
    End Sub

    <Fact>
    Public Sub ExportStopsOnABlankClientNumber()
        Data.AddPeriod("2026-11-30", Hourly)
        Dim Form As Exp_Paychex = StartForm()
        Find(Of ComboBox)(Form, "cboxCompany").SelectedIndex = 0
        ' A single space counts as blank.
        Find(Of TextBox)(Form, "txtClientID").Text = " "

        Assert.Equal({"Export Error: You must enter a name for the file to continue."}, Click(Form, "BtnExport"))
        ' No file may be written. The Export folder itself must exist, or GetFiles would throw.
        Assert.Empty(Directory.GetFiles(Path.Combine(Data.Root, "Export")))
    End Sub

    <Fact>
    Public Sub SavedDefinitionsComeBackOnTheNextStart()
        ' Every text box whose value is expected to be saved. Each gets a distinct value from v0
        ' to v11, so two swapped fields would fail the test.
        Dim Fields() As String = {"TxtFileLocation", "txtClientID", "TxtRegular", "TxtOT1", "TxtOT2", "txtOT3",
                                  "TxtVac", "TxtHoliday", "TxtSick", "txtPTO", "txtJury", "txtBereavement"}
        Dim Form As Exp_Paychex = StartForm()
        For i As Integer = 0 To Fields.Length - 1
            Find(Of TextBox)(Form, Fields(i)).Text = "v" & i
        Next
        Form.SetPaychexDefinitions()

        ' The second form reads the saved values back on its own Load.
        Dim NextStart As Exp_Paychex = StartForm()

        Assert.Equal(Fields.Select(Function(Field, i) "v" & i), Fields.Select(Function(Field) Find(Of TextBox)(NextStart, Field).Text))
    End Sub

    <Fact>
    Public Sub CreateFileNameJoinsLocationAndThePeriodEndDate()
        Data.AddPeriod("2026-11-30", "")
        ' The period's tblSystem row ends on 2026-11-30, which becomes 113026 as month, day and
        ' two-digit year. It is joined to "out/" as given and ends in .csv.
        Assert.Equal("out/113026.csv", StartForm().tpCreateFileName(Data.Period("2026-11-30"), "out/"))
    End Sub

    <Fact>
    Public Sub CheckForUpdatesWithoutTheUpdaterShowsBothMessages()
        ' Under the test runner the program's folder is the runner's, where no updater lies.
        Dim Messages As List(Of String) = Click(StartForm(), "btnUpdates")

        ' Only the second message's text is checked.
        Assert.Equal(2, Messages.Count)
        Assert.Contains("Failed to launch Paychex Preview Updater.", Messages(1))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are disposed before the root and its period databases are deleted recursively.
        Started.ForEach(Sub(Form) Form.Dispose())
        Directory.Delete(Data.Root, True)
    End Sub
End Class
