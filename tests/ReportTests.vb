Imports FE_401k_Reporter

Public Class ReportTests
    ''' <summary>Where the program's report path lands under mono: one file name in the current folder.</summary>
    Private Const ReportFile As String = "c:\ProgramData\FE 401k Reporter\401k_Rpt_2026-3-13.csv"

    ''' <summary>Loads the SSNs, selects the period ending 03/13/2026 and gets the report.</summary>
    Private Shared Function RunReport(main As frmMain, ParamArray replies As DialogResult()) As List(Of String)
        ' The file is deleted first so that a test reading it afterwards sees only what this run
        ' wrote, not an earlier run's report.
        File.Delete(ReportFile)
        Assert.Empty(Answer(AddressOf main.btnGetSSNsfromFE.PerformClick))
        ' Index 1 is the second entry of the newest-first list, the period ending 03/13/2026,
        ' whose date also ends up in the report's file name.
        main.listBoxPayrollEnd.SelectedIndex = 1
        Return Answer(AddressOf main.btnGet401kData.PerformClick, replies)
    End Function

    Private Shared Function ReportFor(formatStyle As Integer) As String()
        ' E003 has FE data but no line in either expected report.
        WriteFEData("E001,111-11-1111", "E002,222-22-2222", "E003,333-33-3333")
        StoreSettings("fe_test", formatStyle)
        Dim main As frmMain = ShowMain()
        ' An empty list of texts means no message box opened during the whole run.
        Assert.Empty(RunReport(main))
        Assert.Equal("Task Complete.", main.mainFormStatusLabel.Text)
        main.Close()
        Return File.ReadAllLines(ReportFile)
    End Function

    <Fact>
    Public Sub StandardLayout_WritesOneRowPerEmployeeWith401kAmounts()
        ' Bob's address holds a comma, so it is expected in double quotes; in this layout hours
        ' keep the form they have in the data (80 against 75.50), while the other layout pads
        ' every amount to two decimals.
        Assert.Equal({
            "Employee ID,Employee Name,Mailing Address,City,State,Zip,DOB,DOH,SSN,DOT,Rehire,LOC,Hours,YTD Hours,Gross,YTD Gross,401k PreTax,Loan,3%,7%,401k AfterTax",
            "E001,Ann B Smith,12 Main StApt 4,Springfield,IL,62701,01/02/1980,06/01/2015,111-11-1111,,,0001,75.50,155.50,1887.50,3887.50,94.38,0,56.63,0,0",
            "E002,Bob Jones,""9 Oak Ave, Suite 2"",Peoria,IL,61602,05/06/1975,01/04/2010,222-22-2222,,02/03/2019,0001,80,160,3000.00,6000.00,0,25.00,0,210.00,150.00"},
            ReportFor(0))
    End Sub

    <Fact>
    Public Sub OtherLayout_Writes27ColumnsWithTwoDecimalAmounts()
        ' FormatStyle 1 picks this layout, as any value but STANDARD (0) does.
        Assert.Equal({
            "First Name,Last Name,SSN,EE Deferral,EE Roth,ER Nonelective,SH Nonelective,1st Loan No,1st Loan Pmt,Address Line 1,Address Line 2,Address Line 3,City,State,Zip Code,Email Address,Birth Date,Hire Date,Rehire Date,Status Change Date,Status Change Reason,Location,Period Hours,Period Gross Comp,YTD Hours,YTD Gross Comp,Union or NRA",
            "Ann,Smith,111-11-1111,94.38,0.00,0.00,56.63,,0.00,12 Main StApt 4,,,Springfield,IL,62701,ann@example.com,01/02/1980,06/01/2015,,,,0001,75.50,1887.50,155.50,3887.50,",
            "Bob,Jones,222-22-2222,0.00,150.00,210.00,0.00,L-7,25.00,""9 Oak Ave, Suite 2"",,,Peoria,IL,61602,,05/06/1975,01/04/2010,02/03/2019,,,0001,80.00,3000.00,160.00,6000.00,"},
            ReportFor(1))
    End Sub

    <Fact>
    Public Sub EmployeeMissingFromFE_NoSkipsIt_YesStops()
        ' E001 is left out of the FE data, so the report meets an employee whose SSN it cannot
        ' get; of the two replies, OK answers the notice and the second answers the stop question.
        WriteFEData("E002,222-22-2222", "E003,333-33-3333")
        StoreSettings("fe_test", 0)
        Dim asked As String() = {"Unable to retrieve SSN for employee:  E001", "Do you want to STOP processing?"}
        Dim main As frmMain = ShowMain()
        Assert.Equal(asked, RunReport(main, DialogResult.OK, DialogResult.No))
        Assert.Equal("Task Complete.", main.mainFormStatusLabel.Text)
        Dim lines As String() = File.ReadAllLines(ReportFile)
        ' Answering No goes on without E001: the header and the E002 line make the two lines.
        Assert.Equal(2, lines.Length)
        Assert.StartsWith("E002,", lines(1))

        ' Answering Yes stops at once: only the header reaches the file, the status never says
        ' Task Complete, and the SSN button is left disabled.
        Assert.Equal(asked, RunReport(main, DialogResult.OK, DialogResult.Yes))
        Assert.NotEqual("Task Complete.", main.mainFormStatusLabel.Text)
        Assert.StartsWith("Employee ID,", Assert.Single(File.ReadAllLines(ReportFile)))
        Assert.False(main.btnGetSSNsfromFE.Enabled)
        main.Close()
    End Sub

    <Fact>
    Public Sub NoRowsOrNoSelection_SayWhy()
        WriteFEData("E001,111-11-1111")
        StoreSettings("fe_test", 0)
        Dim main As frmMain = ShowMain()
        ' With nothing selected in the batch list the report is refused before anything is read.
        Assert.Equal({"Please select a Payroll Ending date."}, Answer(AddressOf main.btnGet401kData.PerformClick))
        main.btnGetSSNsfromFE.PerformClick()
        ' Index 0 is the newest period, ending 03/20/2026, which has no report rows; the report
        ' file is still expected to be created, empty.
        main.listBoxPayrollEnd.SelectedIndex = 0
        Assert.Equal({"No data matched date criteria."}, Answer(AddressOf main.btnGet401kData.PerformClick))
        Assert.Empty(File.ReadAllLines("c:\ProgramData\FE 401k Reporter\401k_Rpt_2026-3-20.csv"))
        main.Close()
    End Sub
End Class
