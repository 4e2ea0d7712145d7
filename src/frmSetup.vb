' Edits and stores the connection settings used elsewhere: FE login and database number, SQL
' Server instance and database, optional SQL credentials, and format style. Load copies
' My.Settings into the controls. Ok checks the database number, writes the controls back and
' saves, while Cancel closes without saving. The two test buttons try the typed values directly,
' through an FE_API Init call and an SQL open and close, and save nothing. The SQL authentication
' check box decides whether the credential fields are shown.
Imports AFNDotNetAPI
Imports System.Data.SqlClient

Public Class frmSetup
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Only the exact strings 0 to 3 pass, so text like " 1" or "01" is rejected and the CInt
        ' below cannot throw. Nothing is saved when the check fails.
        If textBoxDatabaseNo.Text <> "0" And textBoxDatabaseNo.Text <> "1" And textBoxDatabaseNo.Text <> "2" And textBoxDatabaseNo.Text <> "3" Then
            MessageBox.Show("Datbase Number must be 0,1,2,3")
            Exit Sub
        End If

        My.Settings.FEUserName = textBoxFEUsername.Text
        My.Settings.FEPassword = textBoxFEPassword.Text
        My.Settings.DatabaseInstance = textBoxDatabaseInstance.Text
        My.Settings.Database = textBoxDatabase.Text
        My.Settings.DatabaseNo = CInt(textBoxDatabaseNo.Text)
        ' When SQL authentication is off, the stored SQL user name and password keep their earlier
        ' values, so they reappear if the box is checked again later.
        If checkUseSQLAuthentication.Checked = True Then
            My.Settings.SQLUserName = textSQLUserName.Text
            My.Settings.SQLUserPassword = textSQLPassword.Text
        End If

        My.Settings.chkUseSQLAuthentication = checkUseSQLAuthentication.Checked
        ' Checked maps to FORMAT_STYLES.STANDARD and unchecked is stored as the raw value 1. Load
        ' treats any value other than STANDARD as unchecked.
        If checkOriginalFormat.Checked = True Then
            My.Settings.FormatStyle = FORMAT_STYLES.STANDARD
        Else
            My.Settings.FormatStyle = 1
        End If
        My.Settings.Save()

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        textBoxFEUsername.Text = My.Settings.FEUserName
        textBoxFEPassword.Text = My.Settings.FEPassword
        textBoxDatabaseInstance.Text = My.Settings.DatabaseInstance
        textBoxDatabase.Text = My.Settings.Database
        ' The integer setting is converted implicitly to text here, so 2 becomes "2" and passes
        ' the Ok check unchanged.
        textBoxDatabaseNo.Text = My.Settings.DatabaseNo
        textSQLUserName.Text = My.Settings.SQLUserName
        textSQLPassword.Text = My.Settings.SQLUserPassword
        checkUseSQLAuthentication.Checked = My.Settings.chkUseSQLAuthentication
        If My.Settings.FormatStyle = FORMAT_STYLES.STANDARD Then
            checkOriginalFormat.Checked = True
        Else
            checkOriginalFormat.Checked = False
        End If

        ' Setting Checked above raises CheckedChanged only when the value differs from the
        ' designer default, so visibility is also applied here directly.
        If checkUseSQLAuthentication.Checked = True Then
            textSQLUserName.Visible = True
            textSQLPassword.Visible = True
            labSQLAuthentication.Visible = True
            labSQLPassword.Visible = True
        Else
            textSQLUserName.Visible = False
            textSQLPassword.Visible = False
            labSQLAuthentication.Visible = False
            labSQLPassword.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Tests the FE values typed on the form, not the saved settings, and only the Boolean result
    ''' of Init decides the message.
    ''' </summary>
    Private Sub btnTestFE_Click(sender As Object, e As EventArgs) Handles btnTestFE.Click
        Dim fe As _FE_API = New FE_API

        ' This test skips the 0 to 3 check in Ok, but empty or non-numeric text would make CInt throw.
        If Not IsNumeric(textBoxDatabaseNo.Text) Then
            MessageBox.Show("Datbase Number must be 0,1,2,3")
            Exit Sub
        End If
        If fe.Init("YOUR-SERIAL-NUMBER", textBoxFEUsername.Text, textBoxFEPassword.Text, CInt(textBoxDatabaseNo.Text), "", AppMode.amStandalone) = True Then
            MessageBox.Show("FE Connection Successful.")
        Else
            MessageBox.Show("FE Connection failed.")
        End If


    End Sub

    Private Sub btnTestSQL_Click(sender As Object, e As EventArgs) Handles btnTestSQL.Click
        Dim ConnectionString As String = ""
        Dim sqlConn As SqlConnection

        Try
            Dim builder As New SqlConnectionStringBuilder()
            ' Without SQL authentication the connection uses integrated Windows security. With it,
            ' IntegratedSecurity keeps the builder default of False, so the typed user ID and
            ' password are used.
            Select Case checkUseSQLAuthentication.Checked
                Case False
                    builder.InitialCatalog = textBoxDatabase.Text
                    builder.DataSource = textBoxDatabaseInstance.Text
                    builder.IntegratedSecurity = True
                    ConnectionString = builder.ConnectionString
                Case True
                    builder.InitialCatalog = textBoxDatabase.Text
                    builder.DataSource = textBoxDatabaseInstance.Text
                    builder.UserID = textSQLUserName.Text
                    builder.Password = textSQLPassword.Text
                    ConnectionString = builder.ConnectionString
            End Select
            sqlConn = New SqlConnection(ConnectionString)
            ' The connection is opened and closed only to prove it can be reached. Any exception
            ' from building or opening goes to the Catch.
            sqlConn.Open()
            sqlConn.Close()

        Catch ex As Exception
            MessageBox.Show("SQL Database Connection failed.")
            ' Exit Sub stops the success message below from showing after a failure.
            Exit Sub
        End Try
        MessageBox.Show("SQL Database Connection Successful.")
    End Sub

    ''' <summary>
    ''' Repeats the visibility block in Load so the SQL credential fields and their labels appear
    ''' only while SQL authentication is selected.
    ''' </summary>
    Private Sub checkUseSQLAuthentication_CheckedChanged(sender As Object, e As EventArgs) Handles checkUseSQLAuthentication.CheckedChanged
        If checkUseSQLAuthentication.Checked = True Then
            textSQLUserName.Visible = True
            textSQLPassword.Visible = True
            labSQLAuthentication.Visible = True
            labSQLPassword.Visible = True
        Else
            textSQLUserName.Visible = False
            textSQLPassword.Visible = False
            labSQLAuthentication.Visible = False
            labSQLPassword.Visible = False
        End If
    End Sub
End Class
