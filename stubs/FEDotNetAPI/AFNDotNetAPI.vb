' Stand-in for the FE API's AFNDotNetAPI namespace (the vendor library is not to be had here).
' Its data is a plain file per FE database: fe<N>.csv in the folder named by the environment
' variable FE_API_DATA (else the current folder); the first line is "user,password" of the login.
Namespace AFNDotNetAPI

    Public Enum AppMode
        amStandalone
    End Enum

    Public Interface _FE_API
        Function Init(serialNumber As String, userName As String, password As String, databaseNo As Integer, dataPath As String, mode As AppMode) As Boolean
        ReadOnly Property SessionContext As Object
    End Interface

    Public Class FE_API
        Implements _FE_API

        Private _sessionContext As Object

        ''' <summary>
        ''' True when fe(databaseNo).csv exists and its login line holds this user and password.
        ''' The serial number is the vendor's licence key; this stand-in neither checks nor needs it.
        ''' </summary>
        Public Function Init(serialNumber As String, userName As String, password As String, databaseNo As Integer, dataPath As String, mode As AppMode) As Boolean Implements _FE_API.Init
            Dim folder As String = Environment.GetEnvironmentVariable("FE_API_DATA")
            If String.IsNullOrEmpty(folder) Then folder = "."
            Dim file As String = IO.Path.Combine(folder, "fe" & databaseNo & ".csv")
            _sessionContext = Nothing
            If Not IO.File.Exists(file) Then Return False
            Dim login As String() = IO.File.ReadAllLines(file)(0).Split(","c)
            If login.Length <> 2 OrElse login(0) <> userName OrElse login(1) <> password Then Return False
            _sessionContext = file
            Return True
        End Function

        ''' <summary>The data file of the database that Init signed in to; Nothing before that.</summary>
        Public ReadOnly Property SessionContext As Object Implements _FE_API.SessionContext
            Get
                Return _sessionContext
            End Get
        End Property
    End Class
End Namespace
