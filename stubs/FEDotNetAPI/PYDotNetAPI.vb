' Stand-in for the FE API's PYDotNetAPI namespace (the vendor library is not to be had here).
' Employees are the lines after the login line of the signed-in database's file:
' USERDEFINEDID,EMPLOYEESSN.
Namespace PYDotNetAPI

    Public Enum EPYEMPLOYEESFields
        PYEMPLOYEES_fld_USERDEFINEDID
        PYEMPLOYEES_fld_EMPLOYEESSN
    End Enum

    Public Class CPYEmployee
        Private ReadOnly _fields As New Dictionary(Of EPYEMPLOYEESFields, Object)

        Default Public ReadOnly Property Item(field As EPYEMPLOYEESFields) As Object
            Get
                Return _fields(field)
            End Get
        End Property

        Friend Sub SetField(field As EPYEMPLOYEESFields, value As Object)
            _fields(field) = value
        End Sub

        Public Sub CloseDown()
            _fields.Clear()
        End Sub
    End Class

    Public Class CPYEmployees
        Implements IEnumerable

        Private ReadOnly _items As New List(Of CPYEmployee)

        ''' <summary>Reads every employee of the database that sessionContext was signed in to.</summary>
        Public Sub Init(sessionContext As Object, readOnlyAccess As Boolean)
            _items.Clear()
            For Each line As String In IO.File.ReadAllLines(CStr(sessionContext)).Skip(1)
                If line.Trim() = "" Then Continue For
                Dim parts As String() = line.Split(","c)
                Dim emp As New CPYEmployee
                emp.SetField(EPYEMPLOYEESFields.PYEMPLOYEES_fld_USERDEFINEDID, parts(0))
                emp.SetField(EPYEMPLOYEESFields.PYEMPLOYEES_fld_EMPLOYEESSN, If(parts.Length > 1, parts(1), ""))
                _items.Add(emp)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Public Sub CloseDown()
            _items.Clear()
        End Sub
    End Class
End Namespace
