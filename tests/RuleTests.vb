' The rules that the jobs rest on.
Public Class RuleTests
    Inherits HostTest

    ''' <summary>
    ''' The login answer for staff 2 (code boss, password b2).
    ''' </summary>
    Private Shared ReadOnly BossLogin() As String = {"txtStaffCode=boss", "txtPassword=b2", "btnOK"}
    Private Const ShopRefused As String = "FormFrontMsgDlg: ท่านไม่สามารถเข้าใช้งานร้านนี้ได้"

    ''' <summary>
    ''' Staff 3 has role 3. The rows give role 3 access to shop 1 through StaffAccess and give staff
    ''' 3 shop 2 through StaffShopData. Level 1 therefore refuses shop 1 and allows shop 2 (by
    ''' staff), level 2 does the reverse (by role), and 0 and 7 allow both.
    ''' </summary>
    <Theory>
    <InlineData(0, 2, True)>
    <InlineData(1, 1, False)>
    <InlineData(1, 2, True)>
    <InlineData(2, 1, True)>
    <InlineData(2, 2, False)>
    <InlineData(7, 2, True)>
    Public Sub Property90ChoosesHowShopAccessIsChecked(ByVal level As Integer, ByVal shopID As Integer, ByVal allowed As Boolean)
        SetProperty(90, level)
        FrontUtil.clsUtilData.POSShopID = shopID
        ' With no steps queued, any dialog that opens is closed at once, so a refusal cannot block
        ' the test.
        Answer()
        Assert.Equal(allowed, POSFrontAuthorizeAndMessage.StaffHasThisPermission(dbUtil, conn, 3, "Discount", "", "", False))
    End Sub

    <Fact>
    Public Sub ShopAccessIsCheckedAfterALoginAndForADefaultStaff()
        ' The shop is 1, as HostTest sets it. Staff 3 has Discount but is listed only for shop 2
        ' by staff. After the cash login a refusal warning is expected. As the default staff of
        ' the second call, staff 3 instead gets a login form, cancelled, and no warning.
        SetProperty(90, 1)
        Dim dialogs As Dialogs = Answer({"txtStaffCode=cash", "txtPassword=c3", "btnOK"}, {"btnOK"}, {"btnCancel"})
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, "Discount", False, False, 1).AuthorizeStaffID)
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, 3, "Discount", "", "", False, False, False, 1).AuthorizeStaffID)
        Assert.Equal({"FormUserPwd", ShopRefused, "FormUserPwd"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub Staff1PassesEverywhereUnlessTheLoginWindowIsForced()
        ' Staff 1 is not in StaffShopData, yet the unknown permission passes with no dialog and
        ' VoidBill passes without a login. Only when the first flag of StaffAutorizeThisFunction
        ' is True does a login open; it is cancelled, giving -1.
        SetProperty(90, 1)
        Dim dialogs As Dialogs = Answer({"btnCancel"})
        Assert.True(POSFrontAuthorizeAndMessage.StaffHasThisPermission(dbUtil, conn, 1, "Unknown", "", "", True))
        Assert.Equal(1, POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, 1, "VoidBill", "", "", False, False, False, 1).AuthorizeStaffID)
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, 1, "VoidBill", "", "", True, False, False, 1).AuthorizeStaffID)
        Assert.Equal({"FormUserPwd"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub Property58TakesTheDefaultStaffWithoutALoginWhenTheShopAllows()
        ' Each test starts with an empty property list, because HostTest replaces it, so 58 is 0
        ' at first and staff 2 still gets a cancelled login. With 58 set to 1 staff 2 is taken
        ' with no login, and the reason form opens only when the last flag but one is True. The
        ' last call sets level 1 and shop 2, while staff 2 is listed only for shop 1; the login is
        ' expected again.
        Dim dialogs As Dialogs = Answer({"btnCancel"}, {"txtReason=late", "btnOK"}, {"btnCancel"})
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, 2, "VoidBill", False, False, 1).AuthorizeStaffID)
        SetProperty(58, 1)
        Assert.Equal("2 boss Bob Boss 2|||", Describe(POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, 2, "VoidBill", True, False, 1)))
        Assert.Equal("2 boss Bob Boss 2|late||late", Describe(POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, 2, "VoidBill", True, True, 1)))
        SetProperty(90, 1)
        FrontUtil.clsUtilData.POSShopID = 2
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, 2, "VoidBill", False, False, 1).AuthorizeStaffID)
        Assert.Equal({"FormUserPwd", "FormReasonGroup", "FormUserPwd"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub APermissionUnknownInPermissionItemPassesOnlyStaff1WithoutAForm()
        ' Only the IDs are asserted. Staff 1 comes back with every field filled from Staffs, while
        ' staff 3 and the overload without a staff ID give -1.
        Answer()
        Assert.Equal("1 admin Ada Admin 1|||", Describe(POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, 1, "Unknown", False, False, 1)))
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, 3, "Unknown", False, False, 1).AuthorizeStaffID)
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, "Unknown", False, False, 1).AuthorizeStaffID)
    End Sub

    ''' <summary>
    ''' With 1 the login matches on the code alone and with 2 on the password alone, both giving
    ''' staff 2. For 0 and 9 the test fills only the code and expects -1. The queued btnCancel
    ''' closes the login form if it stays open after a failed OK.
    ''' </summary>
    <Theory>
    <InlineData(False, 0, "txtStaffCode=boss", -1)>
    <InlineData(False, 1, "txtStaffCode=boss", 2)>
    <InlineData(False, 2, "txtPassword=b2", 2)>
    <InlineData(False, 9, "txtStaffCode=boss", -1)>
    <InlineData(True, 0, "txtStaffCode=boss", -1)>
    <InlineData(True, 1, "txtStaffCode=boss", 2)>
    <InlineData(True, 2, "txtPassword=b2", 2)>
    <InlineData(True, 9, "txtStaffCode=boss", -1)>
    Public Sub Property55ChoosesTheLoginFields(ByVal byFunction As Boolean, ByVal fields As Integer, ByVal login As String, ByVal staffID As Integer)
        SetProperty(55, fields)
        Answer({login, "btnOK"}, {"btnCancel"})
        If byFunction Then
            Assert.Equal(staffID, POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, 3, "VoidBill", "", "", False, False, False, 1).AuthorizeStaffID)
        Else
            Assert.Equal(staffID, POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, "VoidBill", False, False, 1).AuthorizeStaffID)
        End If
    End Sub

    <Fact>
    Public Sub ARequiredReasonIsAskedUntilGivenAndCancelRefuses()
        ' A cancelled required reason refuses. Pressing OK with no reason brings a warning and
        ' then the reason form again, until "late" is given. When the reason is not required,
        ' cancelling the reason form still passes with empty reason fields.
        Dim dialogs As Dialogs = Answer(BossLogin, {"btnCancel"}, BossLogin, {"btnOK"}, {"btnOK"}, {"txtReason=late", "btnOK"}, BossLogin, {"btnCancel"})
        Assert.Equal(-1, POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, "VoidBill", True, True, 1).AuthorizeStaffID)
        Assert.Equal("2 boss Bob Boss 0|late||late", Describe(POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, 3, "VoidBill", "", "", False, True, True, 1)))
        Assert.Equal("2 boss Bob Boss 0|||", Describe(POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, "VoidBill", True, False, 1)))
        Assert.Equal({"FormUserPwd", "FormReasonGroup", "FormUserPwd", "FormReasonGroup", "FormFrontMsgDlg: กรุณาใส่เหตุผลก่อน", "FormReasonGroup", "FormUserPwd", "FormReasonGroup"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub AllReasonTextJoinsTheTextsOfTheTickedReasonsInTheirOrder()
        ' Group 1 lists Wrong item, Void, then the row with NULL text, in that order. Ticking the
        ' first two gives "Wrong item, Void". Text of only spaces is left out, leaving "Void". The
        ' NULL-text reason adds nothing after "late".
        Answer({"lstReason=0", "lstReason=1", "btnOK"}, {"txtReason=  ", "lstReason=1", "btnOK"}, {"txtReason=late", "lstReason=2", "btnOK"})
        Assert.Equal("Wrong item, Void", POSFrontAuthorizeAndMessage.AuthorizeReason(dbUtil, conn, 1).AllReasonText)
        Assert.Equal("Void", POSFrontAuthorizeAndMessage.AuthorizeReason(dbUtil, conn, 1).AllReasonText)
        Assert.Equal("late", POSFrontAuthorizeAndMessage.AuthorizeReason(dbUtil, conn, 1).AllReasonText)
    End Sub

End Class
