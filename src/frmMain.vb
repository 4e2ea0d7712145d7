' Builds a CSV contribution report for one payroll period from two sources: employee SSNs read
' through the AFNDotNetAPI employee collection, and payroll figures read directly from the SQL
' database. Loading employees refills the shared hashtable, keyed by employee ID, and then fills
' the period list box from the calculation batches. The report button needs a selected period, and
' that list is filled only after a successful load, so employees are always loaded first. The
' report query comes from GetSqlCommandText with its date placeholders replaced. Each result row
' is matched to an SSN through the hashtable, text fields pass through CsvField, and rows are
' written in one of two column layouts chosen by the FormatStyle setting.
Imports AFNDotNetAPI
Imports System.Data.SqlClient
Imports PYDotNetAPI

Public Class frmMain
    ''' <summary>
    ''' Maps each employee's USERDEFINEDID string to a clsEmployee holding that ID and its SSN. It
    ''' is cleared and refilled on every successful employee load, and the report reads it to fill
    ''' the SSN column, which does not use the query's own SSN column.
    ''' </summary>
    Private ht As New Hashtable


    ''' <summary>
    ''' Shows frmSetup modally, so this form waits until it closes. The connection and format values
    ''' below are read from My.Settings at each button press, not cached in this form.
    ''' </summary>
    Private Sub btnSetup_Click(sender As Object, e As EventArgs) Handles btnSetup.Click
        Dim setupForm As New frmSetup
        setupForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Loads employees through the API, rebuilding ht, and then fills the period list. If Init
    ''' fails, ht and the list keep their earlier contents. On success the handler disables its own
    ''' button; a finished report run enables it again.
    ''' </summary>
    Private Sub btnGetSSNsfromFE_Click(sender As Object, e As EventArgs) Handles btnGetSSNsfromFE.Click
        Dim FE As AFNDotNetAPI.FE_API = New AFNDotNetAPI.FE_API
        Dim Emp As PYDotNetAPI.CPYEmployee = New PYDotNetAPI.CPYEmployee
        Dim Emps As CPYEmployees = New CPYEmployees

        ' The cursor is restored on both exits of this handler, the init failure and the normal
        ' end.
        Me.Cursor = Cursors.WaitCursor
        mainFormStatusLabel.Text = ""
        mainFormStatusLabel.Text = "Connecting with FE API."

        ' Init returns True on success; user name, password and database number come from
        ' My.Settings. A False result ends the handler before ht is cleared, so a previous load
        ' stays usable.
        If (FE.Init("API_SERIAL_NUMBER", My.Settings.FEUserName, My.Settings.FEPassword, My.Settings.DatabaseNo, "", AFNDotNetAPI.AppMode.amStandalone) = True) Then
            Dim emp_str, ssn_str As String, cc As clsEmployee
            mainFormStatusLabel.Text = "API Initialized."
            ' Emps is bound to the session that FE.Init just opened, so it can only be initialized
            ' after Init has succeeded.
            Emps.Init(FE.SessionContext, True)

            ' populate a hash table with employees and ssn's.

            ht.Clear()

            ' Every employee in the collection gets an entry; this loop applies no filter.
            For Each Emp In Emps
                ' Each field is read by its enumeration constant. USERDEFINEDID becomes the key
                ' that the report later matches against the query's emp id column, which selects
                ' the same USERDEFINEDID.
                emp_str = Emp(EPYEMPLOYEESFields.PYEMPLOYEES_fld_USERDEFINEDID)
                ' The SSN is stored exactly as the API returns it and is written into the report
                ' unchanged.
                ssn_str = Emp(EPYEMPLOYEESFields.PYEMPLOYEES_fld_EMPLOYEESSN)
                cc = New clsEmployee
                cc.s_emp_id = emp_str
                cc.s_member_ssn = ssn_str

                ' Two employees with the same USERDEFINEDID share one key; the later one replaces
                ' the earlier, so the load goes on.
                ht(emp_str) = cc
                ' Each record is closed after its two strings are copied into cc, so ht keeps only
                ' those strings.
                Emp.CloseDown()
            Next

            ' The collection is closed after the loop; the session is not used again in this
            ' handler.
            Emps.CloseDown()
        Else
            mainFormStatusLabel.Text = "API Initialization failed."
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' The period list is filled only here. Because the report requires a selected period, this
        ' is what prevents a report from running against an empty ht.
        PopulatePayrollEndListBox()
        Cursor = Cursors.Default
        ' This text replaces whatever PopulatePayrollEndListBox wrote, including its no-data
        ' message.
        mainFormStatusLabel.Text = "Employees retrieved from FE."
        btnGetSSNsfromFE.Enabled = False
    End Sub


    ''' <summary>
    ''' Reads every calculation batch and lists each one as its period end date, batch number and
    ''' description, separated by spaces. btnGet401kData later parses the date back from the text
    ''' before the first space. On a connection failure or an empty table, the method returns
    ''' without touching the list.
    ''' </summary>
    Private Sub PopulatePayrollEndListBox()
        Dim msg_str As String
        Dim cnn As SqlConnection
        Dim select_cmd As SqlCommand
        Dim rdr As SqlDataReader
        Dim periodEndDate As Object
        Dim listItemText As Object
        Dim prependNum As Object, payDateDesc As Object

        ' try connecting to SQL Database to retrieve periods
        Try
            Dim ConStr As Object = ""
            ' Integrated security uses the Windows account running the program; otherwise the
            ' stored SQL user name and password go into the string. Both forms use a 75-second
            ' connection timeout.
            If (My.Settings.chkUseSQLAuthentication = False) Then
                ConStr = "Initial Catalog=" & My.Settings.Database & ";Data Source=" & My.Settings.DatabaseInstance & ";Integrated Security=SSPI;Connection Timeout=75;"
            ElseIf (My.Settings.chkUseSQLAuthentication = True) Then
                ConStr = "Initial Catalog=" & My.Settings.Database & ";Data Source=" & My.Settings.DatabaseInstance & ";Uid=" & My.Settings.SQLUserName & ";Pwd=" & My.Settings.SQLUserPassword & "; Connection Timeout=75;"
            End If

            cnn = New SqlConnection(ConStr)
            cnn.Open()

        Catch ex As Exception

            MessageBox.Show("SQL Database Connection failed.  Settings for connection:" & vbCrLf &
                            "Database:[" & My.Settings.Database & "]" & vbCrLf &
                            "Data Source:[" & My.Settings.DatabaseInstance & "]")
            ' The first box shows the settings in use and the second shows the provider's error
            ' text. The caller resets the cursor after this method returns.
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        ' Reached only after Open succeeded; on failure the Catch above has already left the
        ' method.
        select_cmd = cnn.CreateCommand

        ' Only three columns are needed. Descending PY7CALCBATCHID puts the highest batch ID at
        ' the top of the list.
        select_cmd.CommandText = "select BATCHNUMBER, DESCRIPTION, PERIODRANGEENDDATE from PY7CALCBATCH order by PY7CALCBATCHID desc"

        rdr = select_cmd.ExecuteReader
        ' With no batches the list keeps its earlier items, and the caller still overwrites the
        ' status label afterwards.
        If rdr.HasRows = False Then
            msg_str = "No data matched date criteria."
            mainFormStatusLabel.Text = msg_str
            MessageBox.Show(msg_str)
            Cursor = Cursors.Default
            rdr.Close()
            cnn.Close()
            Exit Sub
        End If

        ' The list is cleared only once rows are known to exist, so an empty result leaves earlier
        ' items in place.
        listBoxPayrollEnd.Items.Clear()

        Do While rdr.Read = True

            ' Each null column becomes an empty string, so an item always contains both separating
            ' spaces; a null date makes the item text begin with a space.
            If rdr.IsDBNull(2) Then
                periodEndDate = ""
            Else
                periodEndDate = rdr.GetDateTime(2)
            End If

            If rdr.IsDBNull(0) Then
                prependNum = ""
            Else
                ' BATCHNUMBER is read with GetInt32, so the column must hold a 32-bit integer; any
                ' other type makes the reader throw.
                prependNum = rdr.GetInt32(0)
            End If

            If rdr.IsDBNull(1) Then
                payDateDesc = ""
            Else
                payDateDesc = rdr.GetString(1)
            End If

            ' The & operator turns the Date into text in the current culture's format, leaving out
            ' the time when it is midnight. This text is what the report later cuts at the first
            ' space.
            listItemText = periodEndDate & " " & prependNum & " " & payDateDesc

            listBoxPayrollEnd.Items.Add(listItemText)
        Loop

        ' On the normal path the reader is closed before its connection.
        rdr.Close()
        cnn.Close()

        msg_str = "Task Complete."
        mainFormStatusLabel.Text = msg_str

        ' This enables the button, but btnGetSSNsfromFE_Click disables it again right after this
        ' method returns.
        btnGetSSNsfromFE.Enabled = True

        Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Writes the report for the selected period to a CSV file named after that period's date. It
    ''' first checks that the file can be opened, then runs the report query, writes a header and
    ''' writes one line for each row that has a contribution. Each row's SSN comes from ht; a row
    ''' whose employee ID is missing from ht asks the user whether to stop or skip.
    ''' </summary>
    Private Sub btnGet401kData_Click(sender As Object, e As EventArgs) Handles btnGet401kData.Click
        Dim msg_str As String
        Dim cnn As SqlConnection
        Dim select_cmd As SqlCommand
        Dim rdr As SqlDataReader
        Dim s_path As String
        Dim s_CSV_File As String
        Dim SW As IO.StreamWriter

        Dim full_name, first_name, middle_name, last_name, s_address1, s_zip1, s_city, s_state As String
        Dim d_birth_date, d_hire_date, d_DOT, d_rehire As Date
        Dim s_location As String
        Dim d_GrossComp As Decimal
        Dim d_period_hours As Decimal
        Dim s_ytd_hours_str As String
        Dim s_ytd_gross_str As String
        Dim s_pct_3_str, s_pct_7_str As String
        Dim s_401kAfterTax_str As String
        Dim s_401kPreTax_str As String
        Dim s_Loan_str As String
        Dim s_emp_id, s_payPeriodEndDate, eMail, s_inputRecord, s_dd_status_change As String
        Dim s_social_str, s_dd_dob, s_dd_hire_date, s_dd_dot, s_dd_rehire, s_year_start As String
        Dim loanNo, statusChangeReason, unionNRA As String
        Dim statusChangeDate As Date
        Dim PayrollCount As Integer
        Dim SalaryPaid As Decimal

        ' Each constant is a column position in the select list of GetSqlCommandText; positions 10
        ' and 12 to 14 are not read. Adding or removing a selected column shifts every later
        ' position, so these values must change together with the query.
        Const EMP_ID As Integer = 0
        Const MEMBER_NAME As Integer = 1
        Const ADDRESSBLOCK As Integer = 2
        Const CITY As Integer = 3
        Const STATE As Integer = 4
        Const POSTCODE As Integer = 5
        Const BIRTHDATE As Integer = 6
        Const DATEHIRE_ACTUAL As Integer = 7
        Const DOT As Integer = 8
        Const REHIRE_DATE As Integer = 9
        Const LOCATION As Integer = 11
        Const COMPTYPE_HOURS As Integer = 15
        Const YTD_COMPTYPE_HOURS As Integer = 16
        Const GROSSPAY As Integer = 17
        Const YTD_GROSSPAY As Integer = 18
        Const YTD_SH401P As Integer = 19
        Const LOAN_AMOUNT As Integer = 20
        Const YTD_SH401A As Integer = 21
        Const PCT_3 As Integer = 22
        Const PCT_7 As Integer = 23
        Const MEMBER_FIRSTNAME As Integer = 24
        Const MEMBER_MIDDLENAME As Integer = 25
        Const MEMBER_KEYNAME As Integer = 26
        Const LOAN_NO As Integer = 27
        Const STATUS_CHANGE_DATE As Integer = 28
        Const STATUS_CHANGE_REASON As Integer = 29
        Const EE_NRA_OR_UNION As Integer = 30
        Const EE_EMAIL_ADDRESS As Integer = 31
        Const SALARY_PAID As Integer = 32
        Const PAYROLL_COUNT As Integer = 33

        Dim ParmDate_str As String, ParmDate As Date

        mainFormStatusLabel.Text = ""

        ' SelectedIndex is -1 when nothing is chosen, which includes the empty list before any
        ' employee load.
        If listBoxPayrollEnd.SelectedIndex = -1 Then
            MessageBox.Show("Please select a Payroll Ending date.")
            Exit Sub
        End If

        ' The item text begins with the period end date followed by a space, as built in
        ' PopulatePayrollEndListBox. The next line cuts the text at the first space and parses
        ' that part with CDate in the current culture.
        ParmDate_str = listBoxPayrollEnd.SelectedItem

        ' only get the date from the list box
        ParmDate = CDate(ParmDate_str.Substring(0, ParmDate_str.IndexOf(" ")))

        ' open file for path.
        s_path = "c:\ProgramData\FE 401k Reporter"
        ' The folder is made before any file is opened in it.
        CreateFolderIfNeeded(s_path)

        ' Month and day are not zero-padded, so month 3 and day 5 give -3-5 in the name. A rerun
        ' for the same period overwrites the same file.
        s_CSV_File = "401k_Rpt_" & ParmDate.Year & "-" & ParmDate.Month & "-" & ParmDate.Day & ".csv"
        Try
            ' Opening with append False empties any earlier report of that name. The writer is
            ' closed right away, so this step only proves the path is writable before the query
            ' runs.
            SW = My.Computer.FileSystem.OpenTextFileWriter(s_path & "\" & s_CSV_File, False)
        Catch
            MessageBox.Show("Could Not open file For writing" & s_path & " \ " & s_CSV_File)
            Exit Sub
        End Try

        ' Any return between here and the reopen below leaves an empty file behind.
        SW.Close()

        ' The wait cursor is set only after the file check, so a file error leaves the normal
        ' cursor showing.
        Cursor = Cursors.WaitCursor

        ' try connecting to SQL Database to retrieve data
        Try
            ' The connection string rules match PopulatePayrollEndListBox; a change to one must be
            ' copied to the other.
            Dim ConStr As Object = ""
            If (My.Settings.chkUseSQLAuthentication = False) Then
                ConStr = "Initial Catalog=" & My.Settings.Database & ";Data Source=" & My.Settings.DatabaseInstance & ";Integrated Security=SSPI;Connection Timeout=75;"
            ElseIf (My.Settings.chkUseSQLAuthentication = True) Then
                ConStr = "Initial Catalog=" & My.Settings.Database & ";Data Source=" & My.Settings.DatabaseInstance & ";Uid=" & My.Settings.SQLUserName & ";Pwd=" & My.Settings.SQLUserPassword & "; Connection Timeout=75;"
            End If

            cnn = New SqlConnection(ConStr)
            cnn.Open()

        Catch ex As Exception

            MessageBox.Show("SQL Database Connection failed.  Settings for connection:" & vbCrLf &
                            "Database:[" & My.Settings.Database & "]" & vbCrLf &
                            "Data Source:[" & My.Settings.DatabaseInstance & "]")
            MessageBox.Show(ex.Message)
            ' The file emptied by the check above stays empty.
            Exit Sub
        End Try
        select_cmd = cnn.CreateCommand

        ' The returned text still contains the two placeholders; it must not run until both are
        ' replaced below.
        select_cmd.CommandText = GetSqlCommandText()

        ' The date is built as year-month-day without padding, the text that the query's quoted
        ' date literals receive. Its first four characters are the year, so year start is that
        ' year followed by -01-01.
        s_payPeriodEndDate = ParmDate.Year & "-" & ParmDate.Month & "-" & ParmDate.Day
        s_year_start = s_payPeriodEndDate.Substring(0, 4) & "-01-01"
        select_cmd.CommandText = select_cmd.CommandText.Replace("#PAYPERIODENDDATE#", s_payPeriodEndDate)
        select_cmd.CommandText = select_cmd.CommandText.Replace("#FIRSTDATEOFYEAR#", s_year_start)

        ' The query runs under the command's default timeout; the 75 seconds in the connection
        ' string apply only to opening the connection.
        rdr = select_cmd.ExecuteReader

        ' With no rows, the file opened earlier is left empty, without even a header line.
        If rdr.HasRows = False Then
            msg_str = "No data matched date criteria."
            mainFormStatusLabel.Text = msg_str
            MessageBox.Show(msg_str)
            Cursor = Cursors.Default
            rdr.Close()
            cnn.Close()
            Exit Sub
        End If

        ' The file is reopened with append False only after the query has returned rows, so the
        ' header becomes its first line.
        SW = My.Computer.FileSystem.OpenTextFileWriter(s_path & "\" & s_CSV_File, False)

        s_inputRecord = ""

        ' Each header must list its columns in the same order as the matching row format further
        ' down: 21 columns for STANDARD and 27 for the other layout.
        If My.Settings.FormatStyle = FORMAT_STYLES.STANDARD Then
            s_inputRecord = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20}", "Employee ID", "Employee Name",
            "Mailing Address", "City", "State", "Zip", "DOB", "DOH", "SSN", "DOT", "Rehire", "LOC", "Hours", "YTD Hours", "Gross",
            "YTD Gross", "401k PreTax", "Loan", "3%", "7%", "401k AfterTax")
        Else
            s_inputRecord = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20},{21},{22},{23},{24},{25},{26}",
            "First Name",
            "Last Name",
            "SSN",
            "EE Deferral",
            "EE Roth",
            "ER Nonelective",
            "SH Nonelective",
            "1st Loan No",
            "1st Loan Pmt",
            "Address Line 1",
            "Address Line 2",
            "Address Line 3",
            "City",
            "State",
            "Zip Code",
            "Email Address",
            "Birth Date",
            "Hire Date",
            "Rehire Date",
            "Status Change Date",
            "Status Change Reason",
            "Location",
            "Period Hours",
            "Period Gross Comp",
            "YTD Hours",
            "YTD Gross Comp",
            "Union or NRA")
        End If
        ' The header is written once, before any row is read.
        SW.WriteLine(s_inputRecord)

        ' Columns are read by position. A null text column becomes an empty string, and a null
        ' date becomes Nothing, the minimum Date, which is printed blank later.
        Do While rdr.Read = True

            If rdr.IsDBNull(EMP_ID) Then
                s_emp_id = ""
            Else
                s_emp_id = rdr.GetString(EMP_ID)
            End If

            If rdr.IsDBNull(MEMBER_NAME) Then
                full_name = ""
            Else
                full_name = rdr.GetString(MEMBER_NAME)
            End If

            If rdr.IsDBNull(ADDRESSBLOCK) Then
                s_address1 = ""
            Else
                s_address1 = rdr.GetString(ADDRESSBLOCK)
            End If

            If rdr.IsDBNull(CITY) Then
                s_city = ""
            Else
                s_city = rdr.GetString(CITY)
            End If

            If rdr.IsDBNull(STATE) Then
                s_state = ""
            Else
                s_state = rdr.GetString(STATE)
            End If

            If rdr.IsDBNull(POSTCODE) Then
                s_zip1 = ""
            Else
                s_zip1 = rdr.GetString(POSTCODE)
            End If

            If rdr.IsDBNull(BIRTHDATE) Then
                d_birth_date = Nothing
            Else
                d_birth_date = rdr.GetDateTime(BIRTHDATE)
            End If

            If rdr.IsDBNull(DATEHIRE_ACTUAL) Then
                d_hire_date = Nothing
            Else
                d_hire_date = rdr.GetDateTime(DATEHIRE_ACTUAL)
            End If

            If rdr.IsDBNull(DOT) Then
                d_DOT = Nothing
            Else
                d_DOT = rdr.GetDateTime(DOT)
            End If

            If rdr.IsDBNull(REHIRE_DATE) Then
                d_rehire = Nothing
            Else
                d_rehire = rdr.GetDateTime(REHIRE_DATE)
            End If

            If rdr.IsDBNull(LOCATION) Then
                s_location = ""
            Else
                s_location = rdr.GetString(LOCATION)
            End If

            If rdr.IsDBNull(COMPTYPE_HOURS) Then
                d_period_hours = 0
            Else
                d_period_hours = rdr.GetDecimal(COMPTYPE_HOURS)
            End If

            If rdr.IsDBNull(YTD_COMPTYPE_HOURS) Then
                ' Several amount variables are strings. A Decimal turns into text on assignment
                ' and a null stores the text 0, so the numeric test and the Convert.ToDecimal
                ' calls further down turn them back into numbers.
                s_ytd_hours_str = 0
            Else
                s_ytd_hours_str = rdr.GetDecimal(YTD_COMPTYPE_HOURS)
            End If

            If rdr.IsDBNull(GROSSPAY) Then
                d_GrossComp = 0
            Else
                d_GrossComp = rdr.GetDecimal(GROSSPAY)
            End If

            If rdr.IsDBNull(YTD_GROSSPAY) Then
                s_ytd_gross_str = 0
            Else
                s_ytd_gross_str = rdr.GetDecimal(YTD_GROSSPAY)
            End If

            If rdr.IsDBNull(YTD_SH401P) Then
                s_401kPreTax_str = 0
            Else
                s_401kPreTax_str = rdr.GetDecimal(YTD_SH401P)
            End If

            If rdr.IsDBNull(LOAN_AMOUNT) Then
                s_Loan_str = 0
            Else
                ' The loan amount is the period's SH LOAN allocation total, column 20 of the
                ' query.
                s_Loan_str = rdr.GetDecimal(LOAN_AMOUNT)
            End If

            If rdr.IsDBNull(YTD_SH401A) Then
                s_401kAfterTax_str = 0
            Else
                s_401kAfterTax_str = rdr.GetDecimal(YTD_SH401A)
            End If

            If rdr.IsDBNull(PCT_3) Then
                s_pct_3_str = 0
            Else
                s_pct_3_str = rdr.GetDecimal(PCT_3)
            End If

            If rdr.IsDBNull(PCT_7) Then
                s_pct_7_str = 0
            Else
                s_pct_7_str = rdr.GetDecimal(PCT_7)
            End If

            If rdr.IsDBNull(MEMBER_FIRSTNAME) Then
                first_name = ""
            Else
                first_name = rdr.GetString(MEMBER_FIRSTNAME)
            End If

            If rdr.IsDBNull(MEMBER_MIDDLENAME) Then
                middle_name = ""
            Else
                middle_name = rdr.GetString(MEMBER_MIDDLENAME)
            End If

            If rdr.IsDBNull(MEMBER_KEYNAME) Then
                last_name = ""
            Else
                last_name = rdr.GetString(MEMBER_KEYNAME)
            End If

            If rdr.IsDBNull(LOAN_NO) Then
                loanNo = ""
            Else
                loanNo = rdr.GetString(LOAN_NO)
            End If

            If rdr.IsDBNull(STATUS_CHANGE_DATE) Then
                statusChangeDate = Nothing
            Else
                statusChangeDate = rdr.GetDateTime(STATUS_CHANGE_DATE)
            End If

            If rdr.IsDBNull(STATUS_CHANGE_REASON) Then
                statusChangeReason = ""
            Else
                statusChangeReason = rdr.GetString(STATUS_CHANGE_REASON)
            End If

            If rdr.IsDBNull(EE_NRA_OR_UNION) Then
                unionNRA = ""
            Else
                unionNRA = rdr.GetString(EE_NRA_OR_UNION)
            End If

            If rdr.IsDBNull(EE_EMAIL_ADDRESS) Then
                eMail = ""
            Else
                eMail = rdr.GetString(EE_EMAIL_ADDRESS)
            End If

            If rdr.IsDBNull(SALARY_PAID) Then
                SalaryPaid = 0
            Else
                ' SUM over no matching rows gives null, so a period without a Salary allocation
                ' sets SalaryPaid to 0, and the fixed-hours rule below does not apply.
                SalaryPaid = rdr.GetDecimal(SALARY_PAID)
            End If

            If rdr.IsDBNull(PAYROLL_COUNT) Then
                PayrollCount = 0
            Else
                ' Payroll Count is a COUNT, which gives 0 rather than null when nothing matches,
                ' so this branch normally reads a number.
                PayrollCount = rdr.GetInt32(PAYROLL_COUNT)
            End If

            ' SQL Command text MUST refer to the period ending date (as PERIODENDDATE)
            select_cmd.CommandText = select_cmd.CommandText.Replace("#PAYPERIODENDDATE#", s_payPeriodEndDate)

            ' eliminate unwanted characters from address
            s_address1 = s_address1.Replace(vbCrLf, "")
            ' CRLF pairs are removed first, then any lone CR. A lone LF stays, and CsvField quotes
            ' the field for it. Address lines end up joined with no separator between them.
            s_address1 = s_address1.Replace(vbCr, "")

            ' need employee ID
            If ht.ContainsKey(s_emp_id) = False Then
                ' Answering No skips only this row, so the employee is left out of the file while
                ' later rows are still processed.
                MessageBox.Show("Unable to retrieve SSN for employee:  " & s_emp_id)
                Cursor = Cursors.Default
                If MessageBox.Show("Do you want to STOP processing?", "Continue processing?",
                                   MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    ' The rows written so far reach the file, and the file is released.
                    SW.Close()
                    ' The reader is closed before the connection, in the same order as the normal
                    ' finish.
                    rdr.Close()
                    cnn.Close()
                    Exit Sub
                End If
                ' Continue Do moves to the next reader row without writing anything for this one.
                Continue Do
            End If

            ' the found employee will have a clsEmployee class type with an SSN member
            s_social_str = ht.Item(s_emp_id).s_member_ssn

            ' format blank dates to blank fields, not zeros.
            If d_birth_date = Nothing Then
                ' A Date compared with Nothing is compared with the minimum Date, which is what
                ' the null branches above stored. ToString("d") gives the current culture's short
                ' date.
                s_dd_dob = ""
            Else
                s_dd_dob = d_birth_date.ToString("d")
            End If

            If d_hire_date = Nothing Then
                s_dd_hire_date = ""
            Else
                s_dd_hire_date = d_hire_date.ToString("d")
            End If
            If d_DOT = Nothing Then
                s_dd_dot = ""
            Else
                s_dd_dot = d_DOT.ToString("d")
            End If

            If (d_rehire = Nothing) Then
                s_dd_rehire = ""
            Else
                s_dd_rehire = d_rehire.ToString("d")
            End If

            If statusChangeDate = Nothing Then
                s_dd_status_change = ""
            Else
                s_dd_status_change = statusChangeDate.ToString("d")
            End If

            s_inputRecord = ""
            ' Each string is converted to a number for this test, so a row is written only when at
            ' least one of the pretax, after-tax, 3% or 7% amounts is nonzero. For example, pretax
            ' 0 with a loan of 50 and no other amounts writes no line.
            If (s_401kPreTax_str <> 0) Or (s_401kAfterTax_str <> 0) Or (s_pct_3_str <> 0) Or (s_pct_7_str <> 0) Then

                ' Every written row carries location 0001, replacing the constant the query
                ' returns in that column.
                s_location = "0001"

                ' A salaried row reports fixed hours: 80 for the period and 80 for each counted
                ' salary payroll in the year. A PayrollCount of 5 gives 400 YTD hours, whatever
                ' hours the query summed.
                If SalaryPaid > 0 Then
                    d_period_hours = 80
                    s_ytd_hours_str = 80 * PayrollCount
                End If

                ' Text fields go through CsvField, while dates, the SSN and numbers are written
                ' without quoting.
                If My.Settings.FormatStyle = FORMAT_STYLES.STANDARD Then

                    ' Amounts here use default formatting: decimals in their natural form and the
                    ' string amounts as stored.
                    s_inputRecord = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20}",
                    CsvField(s_emp_id),
                    CsvField(full_name),
                    CsvField(s_address1),
                    CsvField(s_city),
                    CsvField(s_state),
                    CsvField(s_zip1),
                    s_dd_dob,
                    s_dd_hire_date,
                    s_social_str,
                    s_dd_dot,
                    s_dd_rehire,
                    s_location,
                    d_period_hours,
                    s_ytd_hours_str,
                    d_GrossComp,
                    s_ytd_gross_str,
                    s_401kPreTax_str,
                    s_Loan_str,
                    s_pct_3_str,
                    s_pct_7_str,
                    s_401kAfterTax_str)
                Else
                    s_inputRecord = String.Format("{0},{1},{2},{3:0.00},{4:0.00},{5:0.00},{6:0.00},{7},{8:0.00},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20},{21},{22:0.00},{23:0.00},{24:0.00},{25:0.00},{26}",
                                       CsvField(first_name), ' first
                                       CsvField(last_name), ' last
                                       s_social_str, ' ssn
                                       Convert.ToDecimal(s_401kPreTax_str), ' EE Deferral
                                       Convert.ToDecimal(s_401kAfterTax_str), 'EE Roth
                                       Convert.ToDecimal(s_pct_7_str), 'ER nonelective
                                       Convert.ToDecimal(s_pct_3_str), ' SH nonelective
                                       CsvField(loanNo), ' first loan no
                                       Convert.ToDecimal(s_Loan_str), 'first loan pmt
                                       CsvField(s_address1), ' addr line 1
                                       "", ' addr line 2
                                       "", ' addr line 3
                                       CsvField(s_city),
                                       CsvField(s_state), 'state
                                       CsvField(s_zip1), ' zip
                                       CsvField(eMail), ' email addr
                                       s_dd_dob, 'DOB
                                       s_dd_hire_date, 'doh
                                       s_dd_rehire, 'rehire date
                                       s_dd_status_change, 'status change date
                                       CsvField(statusChangeReason), 'status change reason
                                       s_location, 'loc
                                       d_period_hours, ' period hours
                                       d_GrossComp, ' period gross comp
                                       Convert.ToDecimal(s_ytd_hours_str), ' ytd hours
                                       Convert.ToDecimal(s_ytd_gross_str), ' ytd gross comp
                                       CsvField(unionNRA)) ' union or nra
                End If
                ' Only rows that passed the contribution test reach the file.
                SW.WriteLine(s_inputRecord)
            End If
        Loop

        ' Closing the writer flushes the buffered lines to disk.
        SW.Close()
        rdr.Close()
        cnn.Close()

        msg_str = "Task Complete."
        mainFormStatusLabel.Text = msg_str

        ' A finished run turns the employee button back on so that employees can be reloaded.
        btnGetSSNsfromFE.Enabled = True

        Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Returns the report query as text with two placeholders, #PAYPERIODENDDATE# and
    ''' #FIRSTDATEOFYEAR#, which the caller replaces with unpadded year-month-day strings. The main
    ''' FROM part starts at employees, left-joins name, address and calculations, and keeps only
    ''' calculations whose PERIODENDDATE equals the chosen date, so an employee with no calculation
    ''' on that date produces no row. The numbered remarks beside the first columns mark the reader
    ''' positions that btnGet401kData relies on.
    ''' </summary>
    Private Function GetSqlCommandText()
        ' Hours columns sum allocation hours for comp types with RECORDTYPE 2, either for the same
        ' period end or from year start up to it. The 401k, loan, 3% and 7% columns sum allocation
        ' amounts for named comp type IDs within that single period only, whatever their YTD
        ' aliases say. YTD gross sums GROSSPAY over the year to date. Attribute, email and event
        ' columns are scalar subqueries, and SQL Server fails the statement if one returns more
        ' than one row.
        Dim SqlCommandText As Object
        ' query the employee file and get the dates for the employee file.
        SqlCommandText = "Select emp.USERDEFINEDID as 'emp id', " & '0
                         "Name.FULLNAME  as 'member_name', " & '1
                         "address.ADDRESSBLOCK as 'address', " & '2
                         "address.CITY as 'city', " & '3
                         "address.STATE as 'state', " & '4
                         "address.POSTCODE as 'zip', " & '5
                         "Name.BIRTHDATE as 'DOB', " & '6
                         "(select ACTUALDATE from PY7EVENTS " & '7
                         "where PY7EMPLOYEESID = emp.PY7EMPLOYEESID " &
                         "And EVENTID = 249) as DOH, " &
                         "(select ACTUALDATE from PY7EVENTS  " & '8
                         "where PY7EMPLOYEESID = emp.PY7EMPLOYEESID " &
                         "And EVENTID = 855) as DOT, " &
                         "(select ACTUALDATE from PY7EVENTS " & '9
                         "where PY7EMPLOYEESID = emp.PY7EMPLOYEESID " &
                         "And EVENTID = 856) as DOR, " &
                         "Name.SSN as 'SSN', " &
                         "'AB' as 'LOC', " &        ' LOCATION '11'
                         "calc.PY7CALCULATIONSID, " &
                         "Convert(VARCHAR(10), calc.PERIODENDDATE, 101) as 'PERIODENDDATE', " &
                         "        Convert(VARCHAR(10), calcbatch.PAYDATE, 101) As 'PAYDATE', " &
                         "(select sum(alloc_h.hours) " & vbTab &
                         "From PY7ALLOCATIONS alloc_h " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_h " &
                         "    On empcomp_h.PY7EMPLOYEECOMPTYPESID = alloc_h.PY7EMPLOYEECOMPTYPESID " &
                         "Left Join PY7CALCULATIONS calc_h " &
                         "    On calc_h.PY7CALCULATIONSID = alloc_h.PY7CALCULATIONSID " &
                         "Left Join PY7EMPLOYEES emp_h " &
                         "    On emp_h.PY7EMPLOYEESID = empcomp_h.PY7EMPLOYEESID " &
                         "Left Join PY7COMPTYPES comptype_h On empcomp_h.PY7COMPTYPESID = comptype_h.PY7COMPTYPESID " &
                         "where " &
                         "        calc_h.PERIODENDDATE = calc.PERIODENDDATE " &
                         "And comptype_h.RECORDTYPE = 2 " &
                         "And emp_h.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) As 'Hours', " &
                         "(select sum(alloc_h.hours) " &
                         "From PY7ALLOCATIONS alloc_h " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_h " &
                         "    On empcomp_h.PY7EMPLOYEECOMPTYPESID = alloc_h.PY7EMPLOYEECOMPTYPESID " &
                         "Left Join PY7CALCULATIONS calc_h " &
                         "    On calc_h.PY7CALCULATIONSID = alloc_h.PY7CALCULATIONSID " &
                         "Left Join PY7EMPLOYEES emp_h " &
                         "    On emp_h.PY7EMPLOYEESID = empcomp_h.PY7EMPLOYEESID " &
                         "Left Join PY7COMPTYPES comptype_h On empcomp_h.PY7COMPTYPESID = comptype_h.PY7COMPTYPESID " &
                         "where " &
                         "        calc_h.PERIODENDDATE >= '#FIRSTDATEOFYEAR#' and calc_h.PERIODENDDATE <= calc.PERIODENDDATE " &
                         "And comptype_h.RECORDTYPE = 2 " &
                         "And emp_h.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) as 'YTD_Hours', " &
                         "calc.GROSSPAY, " &
                         "(select SUM(PY7CALCULATIONS.GROSSPAY) from PY7CALCULATIONS where " &
                         vbTab & "PY7CALCULATIONS.PERIODENDDATE >= '#FIRSTDATEOFYEAR#' and " &
                         "    PY7CALCULATIONS.PERIODENDDATE <= calc.PERIODENDDATE And " &
                         "    PY7CALCULATIONS.PY7EMPLOYEESID = emp.PY7EMPLOYEESID " &
                         vbTab & vbTab & ") as YTDGrossPay, " &
                         "(select sum(alloc_d.amount) " & vbTab &
                         "From PY7ALLOCATIONS alloc_d " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_d " &
                         "    On empcomp_d.PY7EMPLOYEECOMPTYPESID = alloc_d.PY7EMPLOYEECOMPTYPESID " &
                         "Left Join PY7CALCULATIONS calc_d " &
                         "    On calc_d.PY7CALCULATIONSID = alloc_d.PY7CALCULATIONSID " &
                         "Left Join PY7EMPLOYEES emp_d " &
                         "    On emp_d.PY7EMPLOYEESID = empcomp_d.PY7EMPLOYEESID " &
                         "Left Join PY7COMPTYPES comptype_d On empcomp_d.PY7COMPTYPESID = comptype_d.PY7COMPTYPESID " &
                         "where " &
                         "        calc_d.PERIODENDDATE = calc.PERIODENDDATE " &
                         "And (comptype_d.USERDEFINEDID = 'SH401kP' or comptype_d.USERDEFINEDID = 'SH401K') and emp_d.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) As 'YTD_SH401kP', " &
                         "(select sum(alloc_d.amount) " & vbTab &
                         "From PY7ALLOCATIONS alloc_d " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_d " &
                         "    On empcomp_d.PY7EMPLOYEECOMPTYPESID = alloc_d.PY7EMPLOYEECOMPTYPESID " &
                         "Left Join PY7CALCULATIONS calc_d " &
                         "    On calc_d.PY7CALCULATIONSID = alloc_d.PY7CALCULATIONSID " &
                         "Left Join PY7EMPLOYEES emp_d " &
                         "    On emp_d.PY7EMPLOYEESID = empcomp_d.PY7EMPLOYEESID " &
                         "Left Join PY7COMPTYPES comptype_d On empcomp_d.PY7COMPTYPESID = comptype_d.PY7COMPTYPESID " &
                         "where " &
                         "        calc_d.PERIODENDDATE = calc.PERIODENDDATE " &
                         "And comptype_d.USERDEFINEDID = 'SH LOAN' and emp_d.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) As SHLOAN, " &
                         "(select sum(alloc_d.amount) " & vbTab &
                         "From PY7ALLOCATIONS alloc_d " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_d " &
                         "    On empcomp_d.PY7EMPLOYEECOMPTYPESID = alloc_d.PY7EMPLOYEECOMPTYPESID " &
                         "Left Join PY7CALCULATIONS calc_d " &
                         "    On calc_d.PY7CALCULATIONSID = alloc_d.PY7CALCULATIONSID " &
                         "Left Join PY7EMPLOYEES emp_d " &
                         "    On emp_d.PY7EMPLOYEESID = empcomp_d.PY7EMPLOYEESID " &
                         "Left Join PY7COMPTYPES comptype_d On empcomp_d.PY7COMPTYPESID = comptype_d.PY7COMPTYPESID " &
                         "where " &
                         "        calc_d.PERIODENDDATE = calc.PERIODENDDATE " &
                         "And (comptype_d.USERDEFINEDID = 'SH401kP - AT'  or comptype_d.USERDEFINEDID = 'SH401A') and emp_d.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) As 'SH401kP_AT', " &
                         "(select sum(alloc_d.amount) " &
                         "From PY7ALLOCATIONS alloc_d  " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_d " &
                         "On empcomp_d.PY7EMPLOYEECOMPTYPESID = alloc_d.PY7EMPLOYEECOMPTYPESID " &
                         "Left Join PY7CALCULATIONS calc_d  " &
                         "On calc_d.PY7CALCULATIONSID = alloc_d.PY7CALCULATIONSID" & vbTab &
                         " Left Join PY7EMPLOYEES emp_d  " &
                         "On emp_d.PY7EMPLOYEESID = empcomp_d.PY7EMPLOYEESID " &
                         "Left Join PY7COMPTYPES comptype_d  " &
                         "On empcomp_d.PY7COMPTYPESID = comptype_d.PY7COMPTYPESID " &
                         "where " &
                         "calc_d.PERIODENDDATE = calc.PERIODENDDATE " &
                         "And comptype_d.USERDEFINEDID = 'SAFEHARBOR' and emp_d.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) As 'PCT_3', " &
                         "(select sum(alloc_d.amount)  " &
                         "From PY7ALLOCATIONS alloc_d  " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_d  " &
                         "On empcomp_d.PY7EMPLOYEECOMPTYPESID = alloc_d.PY7EMPLOYEECOMPTYPESID " &
                         "Left Join PY7CALCULATIONS calc_d  " &
                         "On calc_d.PY7CALCULATIONSID = alloc_d.PY7CALCULATIONSID " &
                         "Left Join PY7EMPLOYEES emp_d  " &
                         "On emp_d.PY7EMPLOYEESID = empcomp_d.PY7EMPLOYEESID " &
                         "Left Join PY7COMPTYPES comptype_d  On empcomp_d.PY7COMPTYPESID = comptype_d.PY7COMPTYPESID " &
                         "where " &
                         "calc_d.PERIODENDDATE = calc.PERIODENDDATE " &
                         "And comptype_d.USERDEFINEDID = 'DISCRCONTR' and emp_d.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) As 'PCT_7', " &
                         "Name.FIRSTNAME As 'member_firstname', " &
                         "Name.MIDDLENAME As 'member_middlename', " &
                         "Name.KEYNAME As 'member_keyname', " &
                         "(select PY7EMPLOYEESATTRIBUTES.TEXT from PY7EMPLOYEESATTRIBUTES, PY7ATTRIBUTETYPES where PY7EMPLOYEESATTRIBUTES.ATTRIBUTETYPESID = PY7ATTRIBUTETYPES.ATTRIBUTETYPESID And PY7ATTRIBUTETYPES.DESCRIPTION = '1st Loan No' and PY7EMPLOYEESATTRIBUTES.PARENTID = emp.PY7EMPLOYEESID) as loan_no, " &
                         "(select PY7EMPLOYEESATTRIBUTES.DATETIME from PY7EMPLOYEESATTRIBUTES, PY7ATTRIBUTETYPES where PY7EMPLOYEESATTRIBUTES.ATTRIBUTETYPESID = PY7ATTRIBUTETYPES.ATTRIBUTETYPESID And PY7ATTRIBUTETYPES.DESCRIPTION = 'Status Change Date' and PY7EMPLOYEESATTRIBUTES.PARENTID = emp.PY7EMPLOYEESID) as status_change_date, " &
                         "(select PY7EMPLOYEESATTRIBUTES.TEXT from PY7EMPLOYEESATTRIBUTES, PY7ATTRIBUTETYPES where PY7EMPLOYEESATTRIBUTES.ATTRIBUTETYPESID = PY7ATTRIBUTETYPES.ATTRIBUTETYPESID And PY7ATTRIBUTETYPES.DESCRIPTION = 'Status Change Reason' and PY7EMPLOYEESATTRIBUTES.PARENTID = emp.PY7EMPLOYEESID) as status_change_reason, " &
                         "(select TABLEENTRIES.DESCRIPTION from TABLEENTRIES, PY7EMPLOYEESATTRIBUTES, PY7ATTRIBUTETYPES where PY7EMPLOYEESATTRIBUTES.ATTRIBUTETYPESID = PY7ATTRIBUTETYPES.ATTRIBUTETYPESID And TABLEENTRIES.TABLEENTRIESID = PY7EMPLOYEESATTRIBUTES.TABLEENTRIESID And PY7ATTRIBUTETYPES.DESCRIPTION = 'Union or NRA' and PY7EMPLOYEESATTRIBUTES.PARENTID = emp.PY7EMPLOYEESID) as NRA_Or_Union, " &
                         "(select ADDRESSPHONES.NUM From ADDRESSPHONES, ADDRESSLINKS, CODETABLES, TABLEENTRIES Where ADDRESSPHONES.PARENTID = ADDRESSLINKS.ADDRESSID And CODETABLES.NAME = 'Phone Type' and TABLEENTRIES.CODETABLESID = CODETABLES.CODETABLESID And TABLEENTRIES.TABLEENTRIESID = ADDRESSPHONES.PHONETYPE And TABLEENTRIES.DESCRIPTION = 'Email' and ADDRESSLINKS.PARENTRECORDID = emp.PY7EMPLOYEESID ) as eMail, " &
                         "(select sum(alloc_d.amount) " & vbTab &
                         "From PY7ALLOCATIONS alloc_d  " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_d      " &
                         "On empcomp_d.PY7EMPLOYEECOMPTYPESID = alloc_d.PY7EMPLOYEECOMPTYPESID  " &
                         "Left Join PY7CALCULATIONS calc_d      " &
                         "On calc_d.PY7CALCULATIONSID = alloc_d.PY7CALCULATIONSID  " &
                         "Left Join PY7EMPLOYEES emp_d      " &
                         "On emp_d.PY7EMPLOYEESID = empcomp_d.PY7EMPLOYEESID  " &
                         "Left Join PY7COMPTYPES comptype_d  " &
                         "On empcomp_d.PY7COMPTYPESID = comptype_d.PY7COMPTYPESID  " &
                         "where      " &
                         "calc_d.PERIODENDDATE = calc.PERIODENDDATE And  " &
                         "comptype_d.USERDEFINEDID = 'Salary' and  " &
                         "emp_d.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) As 'SalaryPaid',  " &
                         "(select count(alloc_d.amount)  " & vbTab &
                         "From PY7ALLOCATIONS alloc_d  " &
                         "Left Join PY7EMPLOYEECOMPTYPES empcomp_d      " &
                         "On empcomp_d.PY7EMPLOYEECOMPTYPESID = alloc_d.PY7EMPLOYEECOMPTYPESID  " &
                         "Left Join PY7CALCULATIONS calc_d      " &
                         "On calc_d.PY7CALCULATIONSID = alloc_d.PY7CALCULATIONSID  " &
                         "Left Join PY7EMPLOYEES emp_d      " &
                         "On emp_d.PY7EMPLOYEESID = empcomp_d.PY7EMPLOYEESID  " &
                         "Left Join PY7COMPTYPES comptype_d  " &
                         "On empcomp_d.PY7COMPTYPESID = comptype_d.PY7COMPTYPESID  " &
                         "where      " &
                         "calc_d.PERIODENDDATE >= '#FIRSTDATEOFYEAR#' and  " &
                         "calc_d.PERIODENDDATE <= calc.PERIODENDDATE And  " &
                         "comptype_d.RECORDTYPE = 2 And  " &
                         "comptype_d.USERDEFINEDID = 'Salary' and  " &
                         "emp_d.PY7EMPLOYEESID = emp.PY7EMPLOYEESID) as 'Payroll Count'  " &
                         "From PY7EMPLOYEES emp " &
                         "Left Join NAME name " &
                         "On NAME.NAMEID = emp.EMPLOYEENAMEID " &
                         "Left Join ADDRESSLINKS On PARENTRECORDID = emp.PY7EMPLOYEESID And PARENTRECORDTYPE = 4 " &
                         "Left Join ADDRESS On ADDRESS.ADDRESSID = addresslinks.addressid " &
                         "Left Join PY7CALCULATIONS calc On emp.PY7EMPLOYEESID = calc.PY7EMPLOYEESID " &
                         "Left Join PY7CALCBATCH calcbatch On calcbatch.BATCHNUMBER = calc.PY7CALCBATCHID " &
                         "where calc.PERIODENDDATE = '#PAYPERIODENDDATE#' " &
                         "order by emp.PY7EMPLOYEESID, calc.PERIODENDDATE "
        ' SalaryPaid sums the period's Salary allocations, and Payroll Count counts Salary
        ' allocations of RECORDTYPE 2 from year start to the period end; btnGet401kData uses both
        ' for its fixed-hours rule. Rows come back ordered by internal employee ID, then period
        ' end date.
        Return SqlCommandText
    End Function

    ''' <summary>
    ''' CreateDirectory would also create any missing parent folders; the Exists check skips the
    ''' call when the folder is already there.
    ''' </summary>
    Private Sub CreateFolderIfNeeded(s_Path)

        If Not IO.Directory.Exists(s_Path) Then
            IO.Directory.CreateDirectory(s_Path)
        End If
    End Sub

    ''' <summary>
    ''' Puts a text field in double quotes, with any quote inside doubled, when it holds a comma, a
    ''' quote or a line break, so the field keeps its own column in the CSV record.
    ''' </summary>
    Private Function CsvField(ByVal s_Field As String) As String
        ' A field with none of the four characters is returned unchanged, so most names and cities
        ' stay unquoted. The reader code above turns nulls into empty strings, so the fields
        ' passed in are never Nothing.
        If s_Field.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) = -1 Then
            Return s_Field
        End If
        ' Inner quotes are doubled before the wrap, so a"b becomes "a""b" inside outer quotes, and
        ' a,b becomes "a,b"; a CSV reader then restores the original text.
        Return """" & s_Field.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Returns True when the file is absent or was deleted, and False only when Delete throws, for
    ''' example because the file is in use; the exception itself is discarded.
    ''' </summary>
    Private Function DeleteFileIfExists(ByVal s_File) As Object
        DeleteFileIfExists = True
        If Not IO.File.Exists(s_File) Then
            DeleteFileIfExists = True
        Else
            Try
                IO.File.Delete(s_File)
            Catch ex As Exception
                DeleteFileIfExists = False
            End Try
        End If
    End Function


    Private Sub frmMain_FormLoad(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
