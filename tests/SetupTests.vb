Imports FE_401k_Reporter

Public Class SetupTests
    ''' <summary>
    ''' App reaches the protected OnCreateMainForm of the program's application class, so a test
    ''' gets the form the program starts with without running the application loop.
    ''' </summary>
    Private Class App
        Inherits Global.FE_401k_Reporter.My.MyApplication
        Function CreateMainForm() As Form
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    Private Shared Function OpenSetup() As frmSetup
        Dim setup As New frmSetup
        setup.Show()
        Return setup
    End Function

    <Fact>
    Public Sub Start_OpensFrmMainWithItsButtons()
        Dim main As Form = New App().CreateMainForm()
        Assert.IsType(Of frmMain)(main)
        main.Show()
        Assert.Equal("FE 401(k) Reporter", main.Text)
        Dim f As frmMain = CType(main, frmMain)
        Assert.True(f.btnSetup.Visible AndAlso f.btnGetSSNsfromFE.Visible AndAlso f.btnGet401kData.Visible)
        main.Close()
    End Sub

    <Fact>
    Public Sub Load_ShowsStoredSettings_AndSqlAuthenticationShowsOrHidesTheSqlLogin()
        ' StoreSettings sets FormatStyle 1, so the original-format box starts unchecked; SQL
        ' authentication is turned off afterwards so that the SQL login boxes start hidden.
        StoreSettings("fe_test", 1)
        Settings.chkUseSQLAuthentication = False
        Dim setup As frmSetup = OpenSetup()
        Assert.Equal({"feuser", "fepw", SqlSource, "fe_test", "0", "fe", "fepass"},
                     {setup.textBoxFEUsername.Text, setup.textBoxFEPassword.Text, setup.textBoxDatabaseInstance.Text,
                      setup.textBoxDatabase.Text, setup.textBoxDatabaseNo.Text, setup.textSQLUserName.Text, setup.textSQLPassword.Text})
        Assert.False(setup.checkOriginalFormat.Checked)
        Assert.False(setup.textSQLUserName.Visible OrElse setup.textSQLPassword.Visible)
        setup.checkUseSQLAuthentication.Checked = True
        Assert.True(setup.textSQLUserName.Visible AndAlso setup.textSQLPassword.Visible)
        setup.checkUseSQLAuthentication.Checked = False
        ' Unchecking again must hide the password label as well as the boxes.
        Assert.False(setup.textSQLUserName.Visible OrElse setup.labSQLPassword.Visible)
        setup.Close()
    End Sub

    <Fact>
    Public Sub Ok_WithDatabaseNoOutside0To3_ShowsTheMessageAndSavesNothing()
        StoreSettings("fe_test", 0)
        ' Saving the known setup first lets Reload later show whether the form itself saved
        ' anything.
        Settings.Save()
        Dim setup As frmSetup = OpenSetup()
        setup.textBoxFEUsername.Text = "other"
        setup.textBoxDatabaseNo.Text = "7"
        ' Database number 7 is outside 0 to 3, so OK shows the message, keeps the form open and
        ' leaves the changed user name unsaved.
        Assert.Equal({"Datbase Number must be 0,1,2,3"}, Answer(AddressOf setup.btnOk.PerformClick))
        Assert.True(setup.Visible)
        Settings.Reload()
        Assert.Equal("feuser", Settings.FEUserName)
        setup.Close()
    End Sub

    <Fact>
    Public Sub Ok_SavesEverySetting_TheSqlLoginOnlyWhileChecked()
        StoreSettings("fe_test", 1)
        Settings.Save()
        Dim setup As frmSetup = OpenSetup()
        setup.textBoxFEUsername.Text = "ann"
        setup.textBoxDatabase.Text = "payroll"
        setup.textBoxDatabaseNo.Text = "3"
        setup.textSQLUserName.Text = "sa"
        ' A checked original-format box is expected to store FormatStyle 0 (STANDARD); unchecking
        ' it stores 1.
        setup.checkOriginalFormat.Checked = True
        setup.btnOk.PerformClick()
        Assert.False(setup.Visible)
        Settings.Reload()
        With Settings
            Assert.Equal({"ann", "payroll", "3", "sa", "0", "True"}, {.FEUserName, .Database, CStr(.DatabaseNo), .SQLUserName, CStr(.FormatStyle), CStr(.chkUseSQLAuthentication)})
        End With

        setup = OpenSetup()
        ' With SQL authentication unchecked, the typed SQL user name is not saved, so the earlier
        ' sa stays.
        setup.checkUseSQLAuthentication.Checked = False
        setup.textSQLUserName.Text = "nobody"
        setup.checkOriginalFormat.Checked = False
        setup.btnOk.PerformClick()
        Settings.Reload()
        With Settings
            Assert.Equal({"sa", "1", "False"}, {.SQLUserName, CStr(.FormatStyle), CStr(.chkUseSQLAuthentication)})
        End With
    End Sub

    <Fact>
    Public Sub Cancel_SavesNothing()
        StoreSettings("fe_test", 0)
        Settings.Save()
        Dim setup As frmSetup = OpenSetup()
        setup.textBoxFEUsername.Text = "changed"
        setup.textBoxDatabaseNo.Text = "2"
        ' Cancel closes the form, and the reload shows that neither changed field was saved.
        setup.btnCancel.PerformClick()
        Assert.False(setup.Visible)
        Settings.Reload()
        Assert.Equal({"feuser", "0"}, {Settings.FEUserName, CStr(Settings.DatabaseNo)})
    End Sub
End Class
