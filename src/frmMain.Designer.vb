<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.labelCopyright = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.mainFormStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.btnSetup = New System.Windows.Forms.Button()
        Me.btnGetSSNsfromFE = New System.Windows.Forms.Button()
        Me.btnGet401kData = New System.Windows.Forms.Button()
        Me.listBoxPayrollEnd = New System.Windows.Forms.ListBox()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelCopyright
        '
        Me.labelCopyright.AutoSize = True
        Me.labelCopyright.Location = New System.Drawing.Point(25, 226)
        Me.labelCopyright.Name = "labelCopyright"
        Me.labelCopyright.Size = New System.Drawing.Size(251, 13)
        Me.labelCopyright.TabIndex = 19
        Me.labelCopyright.Text = "Copyright (c) 2016-18, Galvalia Inc. All rights reserved"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mainFormStatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 240)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(402, 22)
        Me.StatusStrip1.TabIndex = 18
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'mainFormStatusLabel
        '
        Me.mainFormStatusLabel.Name = "mainFormStatusLabel"
        Me.mainFormStatusLabel.Size = New System.Drawing.Size(0, 17)
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(12, 210)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(135, 13)
        Me.LabelVersion.TabIndex = 17
        Me.LabelVersion.Text = "Version 1.0.12 24-oct-2019"
        '
        'btnSetup
        '
        Me.btnSetup.Location = New System.Drawing.Point(315, 200)
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Size = New System.Drawing.Size(75, 23)
        Me.btnSetup.TabIndex = 16
        Me.btnSetup.Text = "Setup"
        Me.btnSetup.UseVisualStyleBackColor = True
        '
        'btnGetSSNsfromFE
        '
        Me.btnGetSSNsfromFE.Location = New System.Drawing.Point(15, 9)
        Me.btnGetSSNsfromFE.Name = "btnGetSSNsfromFE"
        Me.btnGetSSNsfromFE.Size = New System.Drawing.Size(157, 41)
        Me.btnGetSSNsfromFE.TabIndex = 20
        Me.btnGetSSNsfromFE.Text = "Get SSN#s from FE"
        Me.btnGetSSNsfromFE.UseVisualStyleBackColor = True
        '
        'btnGet401kData
        '
        Me.btnGet401kData.Location = New System.Drawing.Point(12, 157)
        Me.btnGet401kData.Name = "btnGet401kData"
        Me.btnGet401kData.Size = New System.Drawing.Size(157, 39)
        Me.btnGet401kData.TabIndex = 21
        Me.btnGet401kData.Text = "Get 401(k) Data from FE"
        Me.btnGet401kData.UseVisualStyleBackColor = True
        '
        'listBoxPayrollEnd
        '
        Me.listBoxPayrollEnd.FormattingEnabled = True
        Me.listBoxPayrollEnd.Location = New System.Drawing.Point(15, 56)
        Me.listBoxPayrollEnd.Name = "listBoxPayrollEnd"
        Me.listBoxPayrollEnd.Size = New System.Drawing.Size(375, 95)
        Me.listBoxPayrollEnd.TabIndex = 22
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(402, 262)
        Me.Controls.Add(Me.listBoxPayrollEnd)
        Me.Controls.Add(Me.btnGet401kData)
        Me.Controls.Add(Me.btnGetSSNsfromFE)
        Me.Controls.Add(Me.labelCopyright)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.btnSetup)
        Me.Name = "frmMain"
        Me.Text = "FE 401(k) Reporter"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labelCopyright As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents mainFormStatusLabel As ToolStripStatusLabel
    Friend WithEvents LabelVersion As Label
    Friend WithEvents btnSetup As Button
    Friend WithEvents btnGetSSNsfromFE As Button
    Friend WithEvents btnGet401kData As Button
    Friend WithEvents listBoxPayrollEnd As ListBox
End Class
