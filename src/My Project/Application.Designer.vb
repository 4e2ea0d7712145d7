Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FE_401k_Reporter.frmMain
        End Sub
    End Class
End Namespace
