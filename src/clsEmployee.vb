''' <summary>
''' Holds two public string fields, s_emp_id and s_member_ssn, and has no methods.
''' </summary>
Public Class clsEmployee

    Public s_emp_id As String


    Public s_member_ssn As String


End Class
