Imports System.Reflection
Imports FE_401k_Reporter

''' <summary>Drives the program's forms the way a user does, and sets its stored settings.</summary>
Friend Module Ui
    Friend Const SqlSource As String = "127.0.0.1,14330"

    Friend ReadOnly Property Settings As Global.FE_401k_Reporter.My.MySettings
        Get
            Return Global.FE_401k_Reporter.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' Runs action and answers the message boxes it opens, in turn, with replies (OK past their
    ''' end); returns the boxes' texts.
    ''' </summary>
    Friend Function Answer(action As Action, ParamArray replies As DialogResult()) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
                    texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                    box.DialogResult = If(texts.Count <= replies.Length, replies(texts.Count - 1), DialogResult.OK)
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>Stores a working setup: the FE login of fe0.csv and the test database's SQL login.</summary>
    Friend Sub StoreSettings(database As String, formatStyle As Integer)
        With Settings
            .FEUserName = "feuser"
            .FEPassword = "fepw"
            .DatabaseNo = 0
            .DatabaseInstance = SqlSource
            .Database = database
            .chkUseSQLAuthentication = True
            .SQLUserName = "fe"
            .SQLUserPassword = "fepass"
            .FormatStyle = formatStyle
        End With
    End Sub

    ''' <summary>Writes the FE API stand-in's fe0.csv with these employees and points FE_API_DATA at it.</summary>
    Friend Sub WriteFEData(ParamArray employees As String())
        Dim folder As String = Path.Combine(Path.GetTempPath(), "fe401k-tests")
        Directory.CreateDirectory(folder)
        File.WriteAllLines(Path.Combine(folder, "fe0.csv"), {"feuser,fepw"}.Concat(employees))
        Environment.SetEnvironmentVariable("FE_API_DATA", folder)
    End Sub

    ''' <summary>Opens the main window; dates print in the invariant culture's MM/dd/yyyy.</summary>
    Friend Function ShowMain() As frmMain
        Globalization.CultureInfo.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Dim main As New frmMain
        main.Show()
        Return main
    End Function
End Module
