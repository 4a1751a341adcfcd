' Decides which staff member authorizes an action at the POS front end and returns that decision
' in a Data_POSAuthorize, where an AuthorizeStaffID of -1 means refused or cancelled. The
' authorize methods first try a supplied default staff ID against FrontAuthorizeSQL permission
' lookups and the shop-access level from program property 90 (CheckIsStaffCanAccessCurrentShop).
' If that fails, they open a FormUserPwd login dialog whose input fields come from program
' property 55, then check shop access again for whoever logged in. They may then prompt for
' reasons through FormReasonGroup and merge typed and selected reasons in GetAllReasonText. The
' remaining helpers wrap the front-end message and confirm forms, magnetic card text extraction
' and a time limit on keyed member input, all reading session state from FrontUtil.clsUtilData.
Imports POSTypeClass
Imports POSMySQL
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient

''' <summary>
''' Holds only shared methods and no fields of its own; the per-session inputs (current staff, shop
''' ID, computer ID, program properties) all come from FrontUtil.clsUtilData, so results depend on
''' that being loaded first.
''' </summary>
Public Class POSFrontAuthorizeAndMessage
    ''' <summary>
    ''' Fills authoStaff in place. For the logged-in session staff it copies the cached session
    ''' fields without a query. For any other ID it reads the first row returned by GetStaffData, so
    ''' that call must return at least one row or Rows(0) throws.
    ''' </summary>
    Public Shared Sub SetAuthorizeStaffData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffID As Integer, ByRef authoStaff As Data_POSAuthorize)
        Dim clsVariable As ClassGlobalVariable
        clsVariable = New ClassGlobalVariable(dbUtil, conn)

        If staffID <> FrontUtil.clsUtilData.POSStaffData.iStaffID Then
            Dim dtb As DataTable
            dtb = FrontAuthorizeSQL.GetStaffData(clsVariable.POSDBUtil, clsVariable.POSConn, staffID)

            authoStaff.AuthorizeStaffID = staffID
            authoStaff.AuthorizeStaffFirstName = dtb.Rows(0).Item("StaffFirstName")
            authoStaff.AuthorizeStaffLastName = dtb.Rows(0).Item("StaffLastName")
            authoStaff.AuthorizeStaffCode = dtb.Rows(0).Item("StaffCode")
            authoStaff.AuthorizeStaffRoleID = dtb.Rows(0).Item("StaffRoleID")
        Else
            authoStaff.AuthorizeStaffID = staffID
            authoStaff.AuthorizeStaffFirstName = FrontUtil.clsUtilData.POSStaffData.szStaffFirstName
            authoStaff.AuthorizeStaffLastName = FrontUtil.clsUtilData.POSStaffData.szStaffLastName
            authoStaff.AuthorizeStaffCode = FrontUtil.clsUtilData.POSStaffData.szStaffCode
            authoStaff.AuthorizeStaffRoleID = FrontUtil.clsUtilData.POSStaffData.iStaffRoleID
        End If
    End Sub

    ''' <summary>
    ''' Returns defaultStaffID directly when that staff passes the checks, otherwise shows the login
    ''' dialog. On a dialog login only the ID, code and names are copied, so the role ID stays at
    ''' its default.
    ''' </summary>
    Public Shared Function StaffAutorizeThisFunction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal defaultStaffID As Integer, ByVal permissionName As String, ByVal errorHeader As String, ByVal errorMessage As String, ByVal alwaysShowLoginWindow As Boolean, ByVal authorizeDisplayReason As Boolean, ByVal authorizeRequireReason As Boolean, ByVal reasonTextGroupID As Integer) As Data_POSAuthorize
        Dim clsVariable As ClassGlobalVariable
        Dim staff As Data_POSAuthorize
        staff = New Data_POSAuthorize

        clsVariable = New ClassGlobalVariable(dbUtil, conn)
        Dim hasPermission As Boolean

        ' alwaysShowLoginWindow skips every check and forces the dialog. An empty permissionName
        ' means only shop access is checked.
        If alwaysShowLoginWindow = False Then
            If permissionName <> "" Then
                hasPermission = FrontAuthorizeSQL.IsStaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, defaultStaffID, permissionName)
            Else
                hasPermission = True
            End If
            If hasPermission = True Then
                hasPermission = CheckIsStaffCanAccessCurrentShop(dbUtil, conn, defaultStaffID)
            End If
        Else
            hasPermission = False
        End If
        ' Staff ID 1 is let through with no dialog even if the permission or shop check above
        ' failed, unless the window is forced. Example: defaultStaffID 1, shop check False,
        ' alwaysShowLoginWindow False → hasPermission True → returns ID 1.
        If defaultStaffID = 1 And alwaysShowLoginWindow = False Then hasPermission = True

        If hasPermission = False Then
            Dim permissionID As Integer
            ' With no permission name the form is given -1 as its permission ID instead of a
            ' looked-up value.
            If permissionName <> "" Then
                permissionID = FrontAuthorizeSQL.GetPermissionItemIDFromPermissionName(clsVariable.POSDBUtil, clsVariable.POSConn, permissionName)
            Else
                permissionID = -1
            End If

            Dim frmKeyCard As FrontCenterObjectLib.FormUserPwd
            Dim showDisplayMode As Integer
            ' Program property 55 selects the last two form flags. Any value outside
            ' DisplayInputFormType behaves like StaffCodeAndPassword.
            showDisplayMode = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 55, 0)
            Select Case showDisplayMode

                Case DisplayInputFormType.StaffCodeAndPassword
                    frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, True, True)
                Case DisplayInputFormType.StaffCode
                    frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, True, False)
                Case DisplayInputFormType.Password
                    frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, False, True)
                Case Else
                    frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, True, True)
            End Select


            Dim dialogResult As DialogResult
            ' Blocks until the login form closes.
            dialogResult = frmKeyCard.ShowDialog

            ' Only Cancel counts as an abort; any other result is treated as a completed login and
            ' xOutStaffInfo is read.
            If dialogResult = DialogResult.Cancel Then
                frmKeyCard.Dispose()
                staff.AuthorizeStaffID = -1
                Return staff
            Else
                ' The staff who logged in can differ from defaultStaffID, so shop access is
                ' checked again for that staff ID.
                If CheckIsStaffCanAccessCurrentShop(dbUtil, conn, frmKeyCard.xOutStaffInfo.iStaffID) = False Then
                    frmKeyCard.Dispose()
                    MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(55, 1, "ท่านไม่สามารถเข้าใช้งานร้านนี้ได้"), FrontUtil.POSLanguageFunction.GetLanguageText(55, 2, "ไม่มีสิทธิ์ใช้งานร้านนี้"), MessageBoxIcon.Warning)
                    staff.AuthorizeStaffID = -1
                    Return staff
                End If

                staff.AuthorizeStaffID = frmKeyCard.xOutStaffInfo.iStaffID
                staff.AuthorizeStaffCode = frmKeyCard.xOutStaffInfo.szStaffCode
                staff.AuthorizeStaffFirstName = frmKeyCard.xOutStaffInfo.szStaffFirstName
                staff.AuthorizeStaffLastName = frmKeyCard.xOutStaffInfo.szStaffLastName
                ' The staff fields are copied out of xOutStaffInfo before the form is disposed.
                frmKeyCard.Dispose()

                ' fill reason data
                If authorizeDisplayReason = True Then
                    Dim result As Boolean
                    result = DisplayAndGetReasonData(clsVariable, reasonTextGroupID, authorizeRequireReason, staff.ReasonText, staff.ReasonID)
                    If result = False Then
                        staff.AuthorizeStaffID = -1
                        Return staff
                    End If

                    staff.AllReasonText = GetAllReasonText(dbUtil, conn, staff.ReasonText, staff.ReasonID)
                End If

                Return staff
            End If
        Else
            ' Only the ID is set on this path; code, names and role keep their defaults because
            ' SetAuthorizeStaffData is not called here.
            staff.AuthorizeStaffID = defaultStaffID

            Return staff
        End If


    End Function

    ''' <summary>
    ''' Joins the typed reason with the text looked up for the selected reason IDs. Example: typed
    ''' "x" and lookup "A" gives "x, A"; typed "  " and lookup "A" gives "A"; an empty lookup
    ''' returns the typed text unchanged, whitespace included.
    ''' </summary>
    Private Shared Function GetAllReasonText(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal reasonText As String, ByVal reasonID() As Integer) As String
        Dim reasonIDText As String
        reasonIDText = FrontAuthorizeSQL.GetAllReasonTextFromReasonID(dbUtil, conn, reasonID)

        If reasonIDText = "" Then
            Return reasonText
        Else
            If Trim(reasonText) = "" Then
                Return reasonIDText
            Else
                Return reasonText & ", " & reasonIDText
            End If
        End If
    End Function

    ''' <summary>
    ''' Passing -1 as the default staff skips the default-staff shortcut below, so this overload
    ''' always goes to the permission lookup and, usually, the dialog.
    ''' </summary>
    Public Shared Function AuthorizeStaffPermission(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal permissionName As String, ByVal showReasonTextbox As Boolean, ByVal requireReason As Boolean, ByVal reasonTextGroupID As Integer) As Data_POSAuthorize
        Return AuthorizeStaffPermission(dbUtil, conn, -1, permissionName, showReasonTextbox, requireReason, reasonTextGroupID)
    End Function

    ''' <summary>
    ''' Tries the default staff first, but only when program property 58 is 1. If that shortcut
    ''' fails for any reason, it falls through to the same login dialog flow as
    ''' StaffAutorizeThisFunction.
    ''' </summary>
    Public Shared Function AuthorizeStaffPermission(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal defaultStaffID As Integer, ByVal permissionName As String, ByVal showReasonTextbox As Boolean, ByVal requireReason As Boolean, ByVal reasonTextGroupID As Integer) As Data_POSAuthorize
        Dim clsVariable As ClassGlobalVariable
        Dim staff As Data_POSAuthorize

        clsVariable = New ClassGlobalVariable(dbUtil, conn)
        staff = New Data_POSAuthorize

        ' if security default user price allow then check default staff and password
        If defaultStaffID <> -1 Then
            If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 58, 0) = 1 Then
                ' Set the staff id here
                If FrontAuthorizeSQL.IsStaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, defaultStaffID, permissionName) = True Then
                    ' In the shortcut the reason prompt appears only when it is both shown and
                    ' required. It runs before the shop check, so a staff who then fails shop
                    ' access falls through to the dialog and may be asked for a reason a second
                    ' time.
                    If showReasonTextbox = True And requireReason = True Then
                        Dim result As Boolean
                        result = DisplayAndGetReasonData(clsVariable, reasonTextGroupID, requireReason, staff.ReasonText, staff.ReasonID)
                        If result = False Then
                            staff.AuthorizeStaffID = -1
                            Return staff
                        End If

                        staff.AllReasonText = GetAllReasonText(dbUtil, conn, staff.ReasonText, staff.ReasonID)
                    End If

                    If CheckIsStaffCanAccessCurrentShop(dbUtil, conn, defaultStaffID) = True Then
                        ' Unlike the dialog path, this fills the role ID as well, through
                        ' SetAuthorizeStaffData.
                        SetAuthorizeStaffData(clsVariable.POSDBUtil, clsVariable.POSConn, defaultStaffID, staff)

                        Return staff
                    End If
                End If
            End If
        End If

        Dim permissionID As Integer
        ' Unlike StaffAutorizeThisFunction, an empty permissionName is looked up as it is rather
        ' than being treated as "no permission needed".
        permissionID = FrontAuthorizeSQL.GetPermissionItemIDFromPermissionName(clsVariable.POSDBUtil, clsVariable.POSConn, permissionName)

        ' A lookup result of 0 ends here without any dialog. Staff 1 is authorized with full data,
        ' and every other ID is refused, including -1 from the short overload.
        If permissionID = 0 Then
            If defaultStaffID = 1 Then
                SetAuthorizeStaffData(clsVariable.POSDBUtil, clsVariable.POSConn, defaultStaffID, staff)
            Else
                staff.AuthorizeStaffID = -1
            End If

            Return staff
        End If


        Dim frmKeyCard As FrontCenterObjectLib.FormUserPwd
        Dim showDisplayMode As Integer
        ' Program property 55 selects the last two form flags. Any value outside DisplayInputFormType
        ' behaves like StaffCodeAndPassword.
        showDisplayMode = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 55, 0)
        ' Same property-55 mapping as in StaffAutorizeThisFunction.
        Select Case showDisplayMode

            Case DisplayInputFormType.StaffCodeAndPassword
                frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, True, True)
            Case DisplayInputFormType.StaffCode
                frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, True, False)
            Case DisplayInputFormType.Password
                frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, False, True)
            Case Else
                frmKeyCard = New FrontCenterObjectLib.FormUserPwd(clsVariable.POSConn, clsVariable.POSDBUtil, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, True, permissionID, True, True)
        End Select

        Dim dialogResult As DialogResult
        dialogResult = frmKeyCard.ShowDialog

        If dialogResult = DialogResult.Cancel Then
            frmKeyCard.Dispose()
            staff.AuthorizeStaffID = -1
            Return staff
        Else
            ' Checked against the staff who actually logged in, not defaultStaffID.
            If CheckIsStaffCanAccessCurrentShop(dbUtil, conn, frmKeyCard.xOutStaffInfo.iStaffID) = False Then
                frmKeyCard.Dispose()
                MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(55, 1, "ท่านไม่สามารถเข้าใช้งานร้านนี้ได้"), FrontUtil.POSLanguageFunction.GetLanguageText(55, 2, "ไม่มีสิทธิ์ใช้งานร้านนี้"), MessageBoxIcon.Warning)
                staff.AuthorizeStaffID = -1
                Return staff
            End If

            staff.AuthorizeStaffID = frmKeyCard.xOutStaffInfo.iStaffID
            staff.AuthorizeStaffCode = frmKeyCard.xOutStaffInfo.szStaffCode
            staff.AuthorizeStaffFirstName = frmKeyCard.xOutStaffInfo.szStaffFirstName
            staff.AuthorizeStaffLastName = frmKeyCard.xOutStaffInfo.szStaffLastName
            frmKeyCard.Dispose()

            ' fill reason data
            If showReasonTextbox = True Then
                Dim result As Boolean
                result = DisplayAndGetReasonData(clsVariable, reasonTextGroupID, requireReason, staff.ReasonText, staff.ReasonID)
                If result = False Then
                    staff.AuthorizeStaffID = -1
                    Return staff
                End If

                staff.AllReasonText = GetAllReasonText(dbUtil, conn, staff.ReasonText, staff.ReasonID)
            End If

            Return staff
        End If
    End Function

    ''' <summary>
    ''' Returns True for staff 1 without a shop check, even though the permission query still runs.
    ''' Any other staff needs both the permission and shop access. The caller's message is shown
    ''' only on refusal and only if displayErrorMessage is True.
    ''' </summary>
    Public Shared Function StaffHasThisPermission(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffID As Integer, ByVal permissionName As String, ByVal errorHeader As String, ByVal errorMessage As String, ByVal displayErrorMessage As Boolean) As Boolean
        Dim clsVariable As ClassGlobalVariable

        clsVariable = New ClassGlobalVariable(dbUtil, conn)

        Dim hasPermission As Boolean
        hasPermission = FrontAuthorizeSQL.IsStaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, staffID, permissionName)
        If staffID = 1 Then
            hasPermission = True
        End If
        If staffID <> 1 And hasPermission = True Then
            If CheckIsStaffCanAccessCurrentShop(dbUtil, conn, staffID) = False Then
                hasPermission = False
            End If
        End If

        If hasPermission = False Then
            If displayErrorMessage = True Then
                MessageDialog(errorMessage, errorHeader, MessageBoxIcon.Warning)
            End If

            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reopens a new reason form until the user cancels or gives an acceptable answer. It returns
    ''' False only when the user cancels and a reason is required. When a reason is not required,
    ''' the first OK returns True even with nothing selected. Cancel leaves the ByRef outputs
    ''' untouched.
    ''' </summary>
    Private Shared Function DisplayAndGetReasonData(ByVal clsVariable As ClassGlobalVariable, ByVal reasonTextGroupID As Integer, ByVal authorizeRequireReason As Boolean, ByRef selectReasonText As String, ByRef selectReasonID() As Integer) As Boolean
        While (True)
            Dim frmReason As FrontCenterObjectLib.FormReasonGroup
            frmReason = New FrontCenterObjectLib.FormReasonGroup(clsVariable.POSConn, clsVariable.POSDBUtil, reasonTextGroupID)
            Dim dlgResult As DialogResult
            dlgResult = frmReason.ShowDialog
            If dlgResult = DialogResult.Cancel Then
                frmReason.Dispose()
                If authorizeRequireReason = True Then
                    Return False
                Else
                    Return True
                End If
            Else
                selectReasonText = frmReason.szOutTextReason
                selectReasonID = frmReason.iOutAryReasonID
                frmReason.Dispose()

                If authorizeRequireReason = False Then
                    Return True
                Else
                    ' Either some typed text or at least one selected ID satisfies the
                    ' requirement. If both are empty, a warning is shown and the loop opens the
                    ' form again.
                    If selectReasonText <> "" Or selectReasonID.Length > 0 Then
                        Return True
                    Else
                        MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(1, 81, "กรุณาใส่เหตุผลก่อน"), "", MessageBoxIcon.Warning)
                    End If
                End If
            End If

        End While
    End Function

    ''' <summary>
    ''' Asks for a reason once, with no loop and no requirement. On Cancel it returns a new,
    ''' unfilled Data_POSAuthorize. In both branches the staff fields stay at the type's defaults.
    ''' </summary>
    Public Shared Function AuthorizeReason(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal reasonTextGroupID As Integer) As Data_POSAuthorize
        Dim clsVariable As ClassGlobalVariable

        clsVariable = New ClassGlobalVariable(dbUtil, conn)

        Dim frmReason As FrontCenterObjectLib.FormReasonGroup
        frmReason = New FrontCenterObjectLib.FormReasonGroup(clsVariable.POSConn, clsVariable.POSDBUtil, reasonTextGroupID)
        Dim dlgResult As DialogResult
        dlgResult = frmReason.ShowDialog
        If dlgResult = DialogResult.Cancel Then
            frmReason.Dispose()
            Return New Data_POSAuthorize
        Else
            Dim returnReason As Data_POSAuthorize
            returnReason = New Data_POSAuthorize

            returnReason.ReasonText = frmReason.szOutTextReason
            returnReason.ReasonID = frmReason.iOutAryReasonID
            frmReason.Dispose()
            returnReason.AllReasonText = GetAllReasonText(dbUtil, conn, returnReason.ReasonText, returnReason.ReasonID)

            Return returnReason
        End If

    End Function

    ''' <summary>
    ''' The result is captured before the form is disposed, so it survives disposal.
    ''' </summary>
    Public Shared Function ConfirmDialog(ByVal message As String, ByVal title As String) As DialogResult
        Dim frmConfirmDlg As FrontCenterObjectLib.FormConfirmMsgDlg
        frmConfirmDlg = New FrontCenterObjectLib.FormConfirmMsgDlg(title, message)
        Dim dlgResult As DialogResult
        dlgResult = frmConfirmDlg.ShowDialog
        frmConfirmDlg.Dispose()
        Return dlgResult
    End Function

    ''' <summary>
    ''' Maps MessageBoxIcon onto the front-end icon set. Hand and Stop share Error's value, Asterisk
    ''' shares Information's and Exclamation shares Warning's, so they map too; None falls to iNone.
    ''' </summary>
    Public Shared Function MessageDialog(ByVal message As String, ByVal title As String, ByVal icon As MessageBoxIcon) As Integer
        Dim frmMsgDlg As FrontCenterObjectLib.FormFrontMsgDlg
        Dim btnPressed As Integer
        Dim xIcon As FrontCenterObjectLib.eIcon
        Select Case icon
            Case MessageBoxIcon.Error
                xIcon = FrontCenterObjectLib.eIcon.iError
            Case MessageBoxIcon.Question
                xIcon = FrontCenterObjectLib.eIcon.iQuestion
            Case MessageBoxIcon.Information
                xIcon = FrontCenterObjectLib.eIcon.iInformation
            Case MessageBoxIcon.Warning
                xIcon = FrontCenterObjectLib.eIcon.iWarning
            Case Else
                xIcon = FrontCenterObjectLib.eIcon.iNone
        End Select

        frmMsgDlg = New FrontCenterObjectLib.FormFrontMsgDlg(title, message, xIcon)
        frmMsgDlg.ShowDialog()
        frmMsgDlg.Dispose()

        Return btnPressed
    End Function

    ''' <summary>
    ''' Program property 90 chooses the rule for the current POSShopID. Level 0 and any value
    ''' outside 0–2 allow every staff. Levels 1 and 2 defer to two different FrontAuthorizeSQL
    ''' checks.
    ''' </summary>
    Private Shared Function CheckIsStaffCanAccessCurrentShop(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffID As Integer) As Boolean
        Dim accessDataLevel As Integer
        accessDataLevel = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 90, 0)
        Select Case accessDataLevel

            Case 0 'access every
                Return True
            Case 1 ' include correctively assign
                If FrontAuthorizeSQL.IsStaffInShopData(dbUtil, conn, staffID, FrontUtil.clsUtilData.POSShopID) = False Then Return False
                Return True
            Case 2 ' only shop data
                If FrontAuthorizeSQL.IsStaffCanAccessThisShop(dbUtil, conn, staffID, FrontUtil.clsUtilData.POSShopID) = False Then Return False
                Return True
            Case Else
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Extracts card text using the session's magnetic reader settings. A warning is shown only
    ''' when nothing was extracted and an error text came back. Either way the extracted text,
    ''' possibly empty, is returned.
    ''' </summary>
    Public Shared Function ReadTextFromMagneticCardReader(ByVal strText As String) As String
        Dim errorMsg As String
        errorMsg = ""

        Dim magneticReadText As String
        magneticReadText = pRoMiSeUtil.pRoMiSeUtil.ExtractTextFromMagneticFormat(strText, FrontUtil.clsUtilData.POSMagneticReaderProperty, errorMsg)

        If magneticReadText = "" And errorMsg <> "" Then
            ' The title here is a fixed literal, not taken from the language table like the other
            ' messages.
            MessageDialog(errorMsg, "Magentic Reading Failed", MessageBoxIcon.Warning)
            Return magneticReadText
        Else
            Return magneticReadText
        End If
    End Function

    ''' <summary>
    ''' POSLockInputMember is a limit in milliseconds on how long member input may take since
    ''' inputStartTime; zero or less turns the check off. Example: limit 500 and input started 800
    ''' ms ago gives 800 &gt; 500, so a warning is shown and False is returned. An elapsed time
    ''' exactly at the limit passes.
    ''' </summary>
    Public Shared Function CheckLockKeyInputMemberTime(ByVal inputStartTime As DateTime) As Boolean

        If FrontUtil.clsUtilData.POSLockInputMember > 0 Then
            Dim span As TimeSpan
            span = Now.Subtract(inputStartTime)

            If span.TotalMilliseconds > FrontUtil.clsUtilData.POSLockInputMember Then
                MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 47, "โปรแกรมไม่อนุญาตให้คีย์ โปรดรูดบัตรสมาชิก"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Warning)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Replaces Nothing with an empty string and an empty array, so callers can compare the text
    ''' and read Length without null checks. AllReasonText and the staff fields are not filled.
    ''' </summary>
    Public Shared Function ReturnReasonData(ByVal reasonText As String, ByVal reasonID() As Integer) As Data_POSAuthorize
        Dim reason As Data_POSAuthorize
        reason = New Data_POSAuthorize

        If reasonText Is Nothing Then
            reasonText = ""
        End If

        If reasonID Is Nothing Then
            reasonID = New Integer() {}
        End If

        reason.ReasonID = reasonID
        reason.ReasonText = reasonText

        Return reason
    End Function

End Class

''' <summary>
''' Values read from program property 55. They select the last two FormUserPwd flags: both True,
''' (True, False) for StaffCode, and (False, True) for Password.
''' </summary>
Enum DisplayInputFormType
    StaffCodeAndPassword = 0
    StaffCode = 1
    Password = 2
End Enum
