Imports POSMySQL.POSControl
Friend Class FrontAuthorizeSQL

    ''' <summary>
    ''' Builds a login query over the join of staff, role, role permission and permission item, and
    ''' returns one row per permission of a non-deleted, activated staff member that matches the
    ''' requested filters. If both flags are False, no staff filter is added, so the result covers
    ''' every active staff member. A staff member whose role has no permission rows returns nothing,
    ''' because the joins are inner.
    ''' </summary>
    Shared Function IsLoginGrant(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffCode As String, ByVal staffPwd As String, ByVal checkStaffCode As Boolean, ByVal checkPassword As Boolean) As DataTable
        Dim sSQL As String
        ' An empty code becomes " A " before filtering. This only matters when checkStaffCode is
        ' True, because otherwise sSQL is overwritten with a blank.
        If staffCode = "" Then
            sSQL = " A "
        Else
            sSQL = staffCode
        End If
        If checkStaffCode = True Then
            ' sSQL is reused here: it held the raw code and now holds the whole AND clause, which
            ' is appended after the fixed WHERE conditions.
            sSQL = " AND sf.StaffCode = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(sSQL) & "' "
        Else
            sSQL = " "
        End If
        Dim sSQLPass As String
        ' The password is compared as the stored column value, so whatever form StaffPassword is
        ' kept in must also be what the caller passes.
        If checkPassword = True Then
            sSQLPass = " AND sf.StaffPassword = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(staffPwd) & "' "
        Else
            sSQLPass = " "
        End If
        Dim myQuery As String = "Select pItem.PermissionItemParam as PermissionName, sf.StaffID as StaffID, sf.StaffRoleID, " & _
                                " sf.StaffFirstName as  StaffFirstName, sf.StaffLastName as StaffLastName, " & _
                                "sf.StaffCode as StaffCode, " & _
                                " sf.LangID " & _
                                "FROM Staffs sf, StaffRole sr, StaffPermission sp, PermissionItem pItem " & _
                                "Where sf.StaffRoleID = sr.StaffRoleID AND " & _
                                "sr.StaffRoleID = sp.StaffRoleID AND " & _
                                "      sp.PermissionItemID = pItem.PermissionItemID AND " & _
                                "      sf.Deleted = 0 AND sf.Activated = 1 " & sSQL & sSQLPass
        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        Return iDataTable
    End Function

    Shared Function IsStaffHasThisPermission(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer, ByVal permission As String) As Boolean
        ' Staff ID 1 returns True without querying, whatever permission is asked for.
        If staffID = 1 Then Return True
        ' Returns True as soon as at least one row joins the staff member's role to a permission
        ' item whose param equals the name. Deleted or deactivated staff therefore get False.
        Dim myQuery As String = "Select pItem.PermissionItemParam as PermissionName, sf.StaffID as StaffID " & _
                                "FROM Staffs sf, StaffRole sr, StaffPermission sp, PermissionItem pItem " & _
                                "Where sf.StaffID = " & staffID & " AND " & _
                                "sf.StaffRoleID = sr.StaffRoleID AND " & _
                                "  sr.StaffRoleID = sp.StaffRoleID AND " & _
                                "sp.PermissionItemID = pItem.PermissionItemID AND " & _
                                "  sf.Deleted = 0 AND sf.Activated = 1 AND " & _
                                "pItem.PermissionItemParam = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(permission) & "' "

        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        If iDataTable.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

#Region "Added 20080406"


    ''' <summary>
    ''' Unlike the permission queries, this does not filter on Deleted or Activated. It returns
    ''' every Staffs column plus the role name, or no rows if the ID or its role is absent.
    ''' </summary>
    Shared Function GetStaffData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer) As DataTable
        Dim myQuery As String = "Select sf.*, sr.StaffRoleName " & _
                                "FROM Staffs sf, StaffRole sr " & _
                                "Where sf.StaffID = " & staffID & " AND " & _
                                "sf.StaffRoleID = sr.StaffRoleID "

        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        Return iDataTable
    End Function

    Shared Function GetPermissionItemIDFromPermissionName(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal permission As String) As Integer
        Dim myQuery As String = "Select PermissionItemID " & _
                                "FROM PermissionItem " & _
                                "Where PermissionItemParam = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(permission) & "' "
        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        ' A return of 0 means no item has that param. If several match, the first row's ID is
        ' used.
        If iDataTable.Rows.Count = 0 Then
            Return 0
        Else
            Return CInt(iDataTable.Rows(0).Item("PermissionItemID"))
        End If
    End Function

    Shared Function GetStaffPermission(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer) As DataTable
        Dim myQuery As String = "Select pItem.PermissionItemParam as PermissionName, sf.StaffID as StaffID " & _
                                "FROM Staffs sf, StaffRole sr, StaffPermission sp, PermissionItem pItem " & _
                                "Where sf.StaffID = " & staffID & " AND " & _
                                "sf.StaffRoleID = sr.StaffRoleID AND " & _
                                " sr.StaffRoleID = sp.StaffRoleID AND " & _
                                "sp.PermissionItemID = pItem.PermissionItemID AND " & _
                                "      sf.Deleted = 0 AND sf.Activated = 1 "

        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        Return iDataTable
    End Function

    Shared Function IsStaffCanAccessThisShop(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer, ByVal shopID As Integer) As Boolean
        ' Access is granted per role: the staff member's role must have a StaffAccess row for this
        ' ProductLevelID. The Deleted and Activated flags are not checked here.
        Dim myQuery As String = "Select ProductLevelID " & _
                                "From StaffAccess sa, Staffs s " & _
                                "Where s.StaffID = " & staffID & " AND " & _
                                "s.StaffRoleID = sa.StaffRoleID AND " & _
                                "sa.ProductLevelID = " & shopID
        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        If iDataTable.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Unlike IsStaffCanAccessThisShop, this checks a direct StaffShopData link between the staff
    ''' ID and the shop, not the role.
    ''' </summary>
    Shared Function IsStaffInShopData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer, ByVal shopID As Integer) As Boolean
        Dim myQuery As String = "Select ProductLevelID " & _
                                "From StaffShopData " & _
                                "Where ProductLevelID = " & shopID & " AND " & _
                                "StaffID = " & staffID
        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        If iDataTable.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Shared Function GetAllReasonTextFromReasonID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal reasonID() As Integer) As String
        Dim i As Integer
        Dim myQuery As String

        ' Returning before the query avoids building an empty "IN ()" list.
        If reasonID.Length = 0 Then Return ""
        Dim reasonList As String = ""
        For i = 0 To reasonID.Length - 1
            reasonList = reasonList & reasonID(i) & ", "
        Next
        ' Drops the trailing ", ". For example, {3, 7} builds "3, 7, " and becomes "3, 7".
        reasonList = Mid(reasonList, 1, Len(reasonList) - 2)

        myQuery = "Select ReasonText " & _
                  "FROM ReasonText " & _
                  "Where ReasonID IN (" & reasonList & ") " & _
                  "Order By Ordering "

        Dim iDataTable As DataTable = dbUtil.List(myQuery, objCnn)
        reasonList = ""
        For i = 0 To iDataTable.Rows.Count - 1
            ' Null texts are set to "" in the table so that the comparison on the next line does
            ' not meet DBNull. Empty texts are then skipped, and each kept text is trimmed.
            If IsDBNull(iDataTable.Rows(i).Item("ReasonText")) = True Then iDataTable.Rows(i).Item("ReasonText") = ""
            If iDataTable.Rows(i).Item("ReasonText") <> "" Then
                reasonList = reasonList & Trim(CStr(iDataTable.Rows(i).Item("ReasonText"))) & ", "
            End If
        Next

        ' If every matched text was empty or null, or no ID matched, the result is "". Otherwise
        ' the trailing ", " is cut off as above, giving, for example, "Late, Damaged".
        If reasonList = "" Then
            Return ""
        Else
            Return Mid(reasonList, 1, Len(reasonList) - 2)
        End If
    End Function

#End Region
    
End Class
