' Stand-in for the maker's POSTypeClass library: the data types that the module and the other stand-ins pass on.
Namespace POSTypeClass

    Public Class Data_POSAuthorize
        Public AuthorizeStaffID As Integer
        Public AuthorizeStaffCode As String = ""
        Public AuthorizeStaffFirstName As String = ""
        Public AuthorizeStaffLastName As String = ""
        Public AuthorizeStaffRoleID As Integer
        Public ReasonText As String = ""
        Public ReasonID() As Integer = New Integer() {}
        Public AllReasonText As String = ""
    End Class

    ' A staff member as the host program and the login form hand it on.
    Public Class StaffInfo
        Public iStaffID As Integer
        Public szStaffCode As String = ""
        Public szStaffFirstName As String = ""
        Public szStaffLastName As String = ""
        Public iStaffRoleID As Integer
    End Class

End Namespace
