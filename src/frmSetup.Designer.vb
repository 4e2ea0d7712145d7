<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupboxConnectivity = New System.Windows.Forms.GroupBox()
        Me.textSQLPassword = New System.Windows.Forms.TextBox()
        Me.textSQLUserName = New System.Windows.Forms.TextBox()
        Me.checkUseSQLAuthentication = New System.Windows.Forms.CheckBox()
        Me.labSQLPassword = New System.Windows.Forms.Label()
        Me.labSQLAuthentication = New System.Windows.Forms.Label()
        Me.btnTestSQL = New System.Windows.Forms.Button()
        Me.textBoxDatabaseNo = New System.Windows.Forms.TextBox()
        Me.labelDatabaseNo = New System.Windows.Forms.Label()
        Me.btnTestFE = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.textBoxDatabase = New System.Windows.Forms.TextBox()
        Me.labelDatabase = New System.Windows.Forms.Label()
        Me.textBoxDatabaseInstance = New System.Windows.Forms.TextBox()
        Me.labelFEPassword = New System.Windows.Forms.Label()
        Me.labelFEUsername = New System.Windows.Forms.Label()
        Me.textBoxFEPassword = New System.Windows.Forms.TextBox()
        Me.textBoxFEUsername = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.checkOriginalFormat = New System.Windows.Forms.CheckBox()
        Me.Other = New System.Windows.Forms.GroupBox()
        Me.groupboxConnectivity.SuspendLayout()
        Me.Other.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupboxConnectivity
        '
        Me.groupboxConnectivity.Controls.Add(Me.textSQLPassword)
        Me.groupboxConnectivity.Controls.Add(Me.textSQLUserName)
        Me.groupboxConnectivity.Controls.Add(Me.checkUseSQLAuthentication)
        Me.groupboxConnectivity.Controls.Add(Me.labSQLPassword)
        Me.groupboxConnectivity.Controls.Add(Me.labSQLAuthentication)
        Me.groupboxConnectivity.Controls.Add(Me.btnTestSQL)
        Me.groupboxConnectivity.Controls.Add(Me.textBoxDatabaseNo)
        Me.groupboxConnectivity.Controls.Add(Me.labelDatabaseNo)
        Me.groupboxConnectivity.Controls.Add(Me.btnTestFE)
        Me.groupboxConnectivity.Controls.Add(Me.Label20)
        Me.groupboxConnectivity.Controls.Add(Me.textBoxDatabase)
        Me.groupboxConnectivity.Controls.Add(Me.labelDatabase)
        Me.groupboxConnectivity.Controls.Add(Me.textBoxDatabaseInstance)
        Me.groupboxConnectivity.Controls.Add(Me.labelFEPassword)
        Me.groupboxConnectivity.Controls.Add(Me.labelFEUsername)
        Me.groupboxConnectivity.Controls.Add(Me.textBoxFEPassword)
        Me.groupboxConnectivity.Controls.Add(Me.textBoxFEUsername)
        Me.groupboxConnectivity.Location = New System.Drawing.Point(12, 12)
        Me.groupboxConnectivity.Name = "groupboxConnectivity"
        Me.groupboxConnectivity.Size = New System.Drawing.Size(450, 186)
        Me.groupboxConnectivity.TabIndex = 2
        Me.groupboxConnectivity.TabStop = False
        Me.groupboxConnectivity.Text = "Connectivity"
        '
        'textSQLPassword
        '
        Me.textSQLPassword.Location = New System.Drawing.Point(256, 155)
        Me.textSQLPassword.Name = "textSQLPassword"
        Me.textSQLPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textSQLPassword.Size = New System.Drawing.Size(122, 20)
        Me.textSQLPassword.TabIndex = 72
        Me.textSQLPassword.Visible = False
        '
        'textSQLUserName
        '
        Me.textSQLUserName.Location = New System.Drawing.Point(87, 155)
        Me.textSQLUserName.Name = "textSQLUserName"
        Me.textSQLUserName.Size = New System.Drawing.Size(100, 20)
        Me.textSQLUserName.TabIndex = 71
        Me.textSQLUserName.Visible = False
        '
        'checkUseSQLAuthentication
        '
        Me.checkUseSQLAuthentication.AutoSize = True
        Me.checkUseSQLAuthentication.Location = New System.Drawing.Point(15, 134)
        Me.checkUseSQLAuthentication.Name = "checkUseSQLAuthentication"
        Me.checkUseSQLAuthentication.Size = New System.Drawing.Size(140, 17)
        Me.checkUseSQLAuthentication.TabIndex = 70
        Me.checkUseSQLAuthentication.Text = "Use SQL Authentication"
        Me.checkUseSQLAuthentication.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.checkUseSQLAuthentication.UseVisualStyleBackColor = True
        '
        'labSQLPassword
        '
        Me.labSQLPassword.AutoSize = True
        Me.labSQLPassword.Location = New System.Drawing.Point(194, 158)
        Me.labSQLPassword.Name = "labSQLPassword"
        Me.labSQLPassword.Size = New System.Drawing.Size(56, 13)
        Me.labSQLPassword.TabIndex = 69
        Me.labSQLPassword.Text = "Password:"
        Me.labSQLPassword.Visible = False
        '
        'labSQLAuthentication
        '
        Me.labSQLAuthentication.AutoSize = True
        Me.labSQLAuthentication.Location = New System.Drawing.Point(25, 158)
        Me.labSQLAuthentication.Name = "labSQLAuthentication"
        Me.labSQLAuthentication.Size = New System.Drawing.Size(58, 13)
        Me.labSQLAuthentication.TabIndex = 68
        Me.labSQLAuthentication.Text = "Username:"
        Me.labSQLAuthentication.Visible = False
        '
        'btnTestSQL
        '
        Me.btnTestSQL.Location = New System.Drawing.Point(362, 83)
        Me.btnTestSQL.Name = "btnTestSQL"
        Me.btnTestSQL.Size = New System.Drawing.Size(75, 23)
        Me.btnTestSQL.TabIndex = 10
        Me.btnTestSQL.Text = "Test"
        Me.btnTestSQL.UseVisualStyleBackColor = True
        '
        'textBoxDatabaseNo
        '
        Me.textBoxDatabaseNo.Location = New System.Drawing.Point(403, 42)
        Me.textBoxDatabaseNo.MaxLength = 1
        Me.textBoxDatabaseNo.Name = "textBoxDatabaseNo"
        Me.textBoxDatabaseNo.Size = New System.Drawing.Size(26, 20)
        Me.textBoxDatabaseNo.TabIndex = 9
        '
        'labelDatabaseNo
        '
        Me.labelDatabaseNo.AutoSize = True
        Me.labelDatabaseNo.Location = New System.Drawing.Point(324, 45)
        Me.labelDatabaseNo.Name = "labelDatabaseNo"
        Me.labelDatabaseNo.Size = New System.Drawing.Size(73, 13)
        Me.labelDatabaseNo.TabIndex = 8
        Me.labelDatabaseNo.Text = "Database No:"
        '
        'btnTestFE
        '
        Me.btnTestFE.Location = New System.Drawing.Point(362, 13)
        Me.btnTestFE.Name = "btnTestFE"
        Me.btnTestFE.Size = New System.Drawing.Size(75, 23)
        Me.btnTestFE.TabIndex = 4
        Me.btnTestFE.Text = "Test"
        Me.btnTestFE.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(12, 109)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(56, 13)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Database:"
        '
        'textBoxDatabase
        '
        Me.textBoxDatabase.Location = New System.Drawing.Point(158, 106)
        Me.textBoxDatabase.Name = "textBoxDatabase"
        Me.textBoxDatabase.Size = New System.Drawing.Size(184, 20)
        Me.textBoxDatabase.TabIndex = 4
        '
        'labelDatabase
        '
        Me.labelDatabase.AutoSize = True
        Me.labelDatabase.Location = New System.Drawing.Point(12, 83)
        Me.labelDatabase.Name = "labelDatabase"
        Me.labelDatabase.Size = New System.Drawing.Size(126, 13)
        Me.labelDatabase.TabIndex = 5
        Me.labelDatabase.Text = "SQL Database\Instance:"
        '
        'textBoxDatabaseInstance
        '
        Me.textBoxDatabaseInstance.Location = New System.Drawing.Point(158, 80)
        Me.textBoxDatabaseInstance.Name = "textBoxDatabaseInstance"
        Me.textBoxDatabaseInstance.Size = New System.Drawing.Size(184, 20)
        Me.textBoxDatabaseInstance.TabIndex = 3
        '
        'labelFEPassword
        '
        Me.labelFEPassword.AutoSize = True
        Me.labelFEPassword.Location = New System.Drawing.Point(12, 48)
        Me.labelFEPassword.Name = "labelFEPassword"
        Me.labelFEPassword.Size = New System.Drawing.Size(72, 13)
        Me.labelFEPassword.TabIndex = 3
        Me.labelFEPassword.Text = "FE Password:"
        '
        'labelFEUsername
        '
        Me.labelFEUsername.AutoSize = True
        Me.labelFEUsername.Location = New System.Drawing.Point(12, 22)
        Me.labelFEUsername.Name = "labelFEUsername"
        Me.labelFEUsername.Size = New System.Drawing.Size(74, 13)
        Me.labelFEUsername.TabIndex = 2
        Me.labelFEUsername.Text = "FE Username:"
        '
        'textBoxFEPassword
        '
        Me.textBoxFEPassword.Location = New System.Drawing.Point(158, 45)
        Me.textBoxFEPassword.Name = "textBoxFEPassword"
        Me.textBoxFEPassword.Size = New System.Drawing.Size(128, 20)
        Me.textBoxFEPassword.TabIndex = 2
        '
        'textBoxFEUsername
        '
        Me.textBoxFEUsername.Location = New System.Drawing.Point(158, 19)
        Me.textBoxFEUsername.Name = "textBoxFEUsername"
        Me.textBoxFEUsername.Size = New System.Drawing.Size(128, 20)
        Me.textBoxFEUsername.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(262, 289)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(170, 289)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'checkOriginalFormat
        '
        Me.checkOriginalFormat.AutoSize = True
        Me.checkOriginalFormat.Location = New System.Drawing.Point(14, 19)
        Me.checkOriginalFormat.Name = "checkOriginalFormat"
        Me.checkOriginalFormat.Size = New System.Drawing.Size(118, 17)
        Me.checkOriginalFormat.TabIndex = 73
        Me.checkOriginalFormat.Text = "Use Original Format"
        Me.checkOriginalFormat.UseVisualStyleBackColor = True
        '
        'Other
        '
        Me.Other.Controls.Add(Me.checkOriginalFormat)
        Me.Other.Location = New System.Drawing.Point(13, 205)
        Me.Other.Name = "Other"
        Me.Other.Size = New System.Drawing.Size(449, 70)
        Me.Other.TabIndex = 8
        Me.Other.TabStop = False
        Me.Other.Text = "Other"
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 324)
        Me.Controls.Add(Me.Other)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.groupboxConnectivity)
        Me.Name = "frmSetup"
        Me.Text = "Setup Form"
        Me.groupboxConnectivity.ResumeLayout(False)
        Me.groupboxConnectivity.PerformLayout()
        Me.Other.ResumeLayout(False)
        Me.Other.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents groupboxConnectivity As GroupBox
    Friend WithEvents textSQLPassword As TextBox
    Friend WithEvents textSQLUserName As TextBox
    Friend WithEvents checkUseSQLAuthentication As CheckBox
    Friend WithEvents labSQLPassword As Label
    Friend WithEvents labSQLAuthentication As Label
    Friend WithEvents btnTestSQL As Button
    Friend WithEvents textBoxDatabaseNo As TextBox
    Friend WithEvents labelDatabaseNo As Label
    Friend WithEvents btnTestFE As Button
    Friend WithEvents Label20 As Label
    Friend WithEvents textBoxDatabase As TextBox
    Friend WithEvents labelDatabase As Label
    Friend WithEvents textBoxDatabaseInstance As TextBox
    Friend WithEvents labelFEPassword As Label
    Friend WithEvents labelFEUsername As Label
    Friend WithEvents textBoxFEPassword As TextBox
    Friend WithEvents textBoxFEUsername As TextBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents checkOriginalFormat As CheckBox
    Friend WithEvents Other As GroupBox
End Class
