Imports FE_401k_Reporter

Public Class ConnectionTests
    <Fact>
    Public Sub FETest_SignsInWithTheTypedLoginAndDatabaseNo()
        ' WriteFEData writes fe0.csv with the login feuser/fepw, which StoreSettings also stores
        ' with database number 0, so the first click signs in; each later click changes one typed
        ' field.
        WriteFEData("E001,111-11-1111")
        StoreSettings("fe_test", 0)
        Dim setup As New frmSetup
        setup.Show()
        Assert.Equal({"FE Connection Successful."}, Answer(AddressOf setup.btnTestFE.PerformClick))
        setup.textBoxFEPassword.Text = "wrong"
        Assert.Equal({"FE Connection failed."}, Answer(AddressOf setup.btnTestFE.PerformClick))
        setup.textBoxFEPassword.Text = "fepw"
        setup.textBoxDatabaseNo.Text = "1"
        Assert.Equal({"FE Connection failed."}, Answer(AddressOf setup.btnTestFE.PerformClick))
        ' An empty database number gives the range message, spelt as the form spells it, rather
        ' than a failed connection.
        setup.textBoxDatabaseNo.Text = ""
        Assert.Equal({"Datbase Number must be 0,1,2,3"}, Answer(AddressOf setup.btnTestFE.PerformClick))
        setup.Close()
    End Sub

    <Fact>
    Public Sub SQLTest_OpensAConnectionWithTheTypedSqlLogin()
        StoreSettings("fe_test", 0)
        Dim setup As New frmSetup
        setup.Show()
        Assert.Equal({"SQL Database Connection Successful."}, Answer(AddressOf setup.btnTestSQL.PerformClick))
        ' Only the SQL password changes from the working setup, so the failure comes from the
        ' server refusing that login.
        setup.textSQLPassword.Text = "wrong"
        Assert.Equal({"SQL Database Connection failed."}, Answer(AddressOf setup.btnTestSQL.PerformClick))
        setup.Close()
    End Sub

    <Fact>
    Public Sub GetSSNs_ListsThePayrollBatchesNewestFirst_OnlyAfterTheFESignIn()
        ' Even with a duplicate ID and two lines with no ID in the FE data, the batch list is
        ' still expected in full.
        WriteFEData("E001,111-11-1111", "E001,999-99-9999", ",444-44-4444", ",555-55-5555")
        StoreSettings("fe_test", 0)
        ' A wrong FE password must leave the list empty with no message box at all, only the
        ' status text, and the button still enabled for another try.
        Settings.FEPassword = "wrong"
        Dim main As frmMain = ShowMain()
        Assert.Empty(Answer(AddressOf main.btnGetSSNsfromFE.PerformClick))
        Assert.Equal("API Initialization failed.", main.mainFormStatusLabel.Text)
        Assert.Empty(main.listBoxPayrollEnd.Items)
        Assert.True(main.btnGetSSNsfromFE.Enabled)
        Settings.FEPassword = "fepw"
        Assert.Empty(Answer(AddressOf main.btnGetSSNsfromFE.PerformClick))
        Assert.Equal({"03/20/2026 103 Week 12", "03/13/2026 102 Week 11", "03/06/2026 101 Week 10"}, main.listBoxPayrollEnd.Items.Cast(Of String))
        Assert.Equal("Employees retrieved from FE.", main.mainFormStatusLabel.Text)
        main.Close()
    End Sub

    <Fact>
    Public Sub GetSSNs_WithNoPayrollBatches_SaysNoDataMatched()
        WriteFEData("E001,111-11-1111")
        ' fe_empty holds no payroll batches, so the FE sign-in succeeds yet the list stays empty
        ' and the message box explains why.
        StoreSettings("fe_empty", 0)
        Dim main As frmMain = ShowMain()
        Assert.Equal({"No data matched date criteria."}, Answer(AddressOf main.btnGetSSNsfromFE.PerformClick))
        Assert.Empty(main.listBoxPayrollEnd.Items)
        main.Close()
    End Sub

    <Fact>
    Public Sub GetSSNs_WithAWrongSqlPassword_ShowsTheConnectionSettingsAndTheError()
        WriteFEData("E001,111-11-1111")
        StoreSettings("fe_test", 0)
        Settings.SQLUserPassword = "wrong"
        Dim main As frmMain = ShowMain()
        Dim texts As List(Of String) = Answer(AddressOf main.btnGetSSNsfromFE.PerformClick)
        ' The first box shows the stored database name and data source, the second the server's
        ' own login error, whose start is checked because the text after it varies.
        Assert.Equal("SQL Database Connection failed.  Settings for connection:" & vbCrLf & "Database:[fe_test]" & vbCrLf & "Data Source:[" & SqlSource & "]", texts(0))
        Assert.StartsWith("Login failed for user 'fe'.", texts(1))
        Assert.Empty(main.listBoxPayrollEnd.Items)
        main.Close()
    End Sub
End Class
