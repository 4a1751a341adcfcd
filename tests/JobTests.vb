' One short test for each job of POSFrontAuthorizeAndMessage, called as a host program calls it.
Public Class JobTests
    Inherits HostTest

    ''' <summary>
    ''' For staff 2 the result is expected to match the Staffs row. For staff 3, who is the
    ''' logged-in staff set by HostTest, the renamed first name "Kept" shows up, so for that ID the
    ''' values are taken from clsUtilData.POSStaffData.
    ''' </summary>
    <Fact>
    Public Sub SetAuthorizeStaffDataTakesTheLoggedInStaffFromMemoryAndOthersFromStaffs()
        Dim staff As New Data_POSAuthorize
        POSFrontAuthorizeAndMessage.SetAuthorizeStaffData(dbUtil, conn, 2, staff)
        Assert.Equal("2 boss Bob Boss 2|||", Describe(staff))
        FrontUtil.clsUtilData.POSStaffData.szStaffFirstName = "Kept"
        POSFrontAuthorizeAndMessage.SetAuthorizeStaffData(dbUtil, conn, 3, staff)
        Assert.Equal("3 cash Kept Cash 3|||", Describe(staff))
    End Sub

    <Fact>
    Public Sub StaffAutorizeThisFunctionTakesTheDefaultStaffElseTheLogin()
        ' Staff 3's role holds Discount, so the first call is expected to open no dialog and fill
        ' only the ID, leaving role 0. VoidBill needs the boss login, then the reason form. In
        ' group 1, ordered by Ordering, index 1 is Void (ReasonID 1), so AllReasonText becomes the
        ' typed text, then ", " and the ticked text.
        Dim dialogs As Dialogs = Answer({"txtStaffCode=boss", "txtPassword=b2", "btnOK"}, {"txtReason=late", "lstReason=1", "btnOK"})
        Dim staff As Data_POSAuthorize = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, 3, "Discount", "", "", False, True, False, 1)
        Assert.Equal("3    0|||", Describe(staff))
        staff = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, 3, "VoidBill", "", "", False, True, False, 1)
        Assert.Equal("2 boss Bob Boss 0|late|1|late, Void", Describe(staff))
        Assert.Equal({"FormUserPwd", "FormReasonGroup"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub AuthorizeStaffPermissionAsksForASupervisorLogin()
        ' The overload without a staff ID goes straight to the login form. The logged-in staff
        ' comes back with role 0.
        Dim dialogs As Dialogs = Answer({"txtStaffCode=boss", "txtPassword=b2", "btnOK"})
        Dim staff As Data_POSAuthorize = POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(dbUtil, conn, "VoidBill", False, False, 1)
        Assert.Equal("2 boss Bob Boss 0|||", Describe(staff))
        Assert.Equal({"FormUserPwd"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub StaffHasThisPermissionChecksTheRoleAndWarnsWhenAsked()
        ' Only one answer is queued because only the third call is expected to warn. The first
        ' call passes, and the second refuses without a dialog because its last argument is False.
        Dim dialogs As Dialogs = Answer({"btnOK"})
        Assert.True(POSFrontAuthorizeAndMessage.StaffHasThisPermission(dbUtil, conn, 3, "Discount", "No", "No discount", True))
        Assert.False(POSFrontAuthorizeAndMessage.StaffHasThisPermission(dbUtil, conn, 3, "VoidBill", "No", "No void", False))
        Assert.False(POSFrontAuthorizeAndMessage.StaffHasThisPermission(dbUtil, conn, 3, "VoidBill", "No", "No void", True))
        Assert.Equal({"FormFrontMsgDlg: No void"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub AuthorizeReasonGivesTheTextAndTickedReasonsAndNothingOnCancel()
        ' The second answer types text and then cancels, and the whole result is expected to stay
        ' empty: the typed text is taken only when OK is pressed.
        Dim dialogs As Dialogs = Answer({"txtReason=late", "lstReason=1", "btnOK"}, {"txtReason=late", "btnCancel"})
        Assert.Equal("0    0|late|1|late, Void", Describe(POSFrontAuthorizeAndMessage.AuthorizeReason(dbUtil, conn, 1)))
        Assert.Equal("0    0|||", Describe(POSFrontAuthorizeAndMessage.AuthorizeReason(dbUtil, conn, 1)))
    End Sub

    <Fact>
    Public Sub ConfirmDialogGivesTheButtonPressed()
        ' Each call returns the result of the button pressed in its dialog, OK first and Cancel
        ' second.
        Dim dialogs As Dialogs = Answer({"btnOK"}, {"btnCancel"})
        Assert.Equal(DialogResult.OK, POSFrontAuthorizeAndMessage.ConfirmDialog("Void the bill?", "Void"))
        Assert.Equal(DialogResult.Cancel, POSFrontAuthorizeAndMessage.ConfirmDialog("Void the bill?", "Void"))
        Assert.Equal({"FormConfirmMsgDlg: Void the bill?", "FormConfirmMsgDlg: Void the bill?"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub MessageDialogShowsTheMessageWithItsIcon()
        ' Information is expected to show an image in picIcon and None no image, while the second
        ' argument becomes the form's title.
        Dim dialogs As Dialogs = Answer({"btnOK"}, {"btnOK"})
        POSFrontAuthorizeAndMessage.MessageDialog("Saved", "Done", MessageBoxIcon.Information)
        POSFrontAuthorizeAndMessage.MessageDialog("Plain", "Done", MessageBoxIcon.None)
        Assert.Equal({"FormFrontMsgDlg: Saved", "FormFrontMsgDlg: Plain"}, dialogs.Seen())
        Assert.Equal("Done", dialogs.Forms(0).Text)
        Assert.NotNull(dialogs.Icons(0))
        Assert.Null(dialogs.Icons(1))
    End Sub

    <Fact>
    Public Sub ReadTextFromMagneticCardReaderGivesTheCardTextOrWarns()
        ' With ";?" the text runs from the first ';' to the next '?' after it, so "%B6001?" is
        ' skipped and "6001234=2512" is returned. The second swipe has no ';', so it gives "" and
        ' opens one warning with that exact title.
        Dim dialogs As Dialogs = Answer({"btnOK"})
        Assert.Equal("6001234=2512", POSFrontAuthorizeAndMessage.ReadTextFromMagneticCardReader("%B6001?;6001234=2512?"))
        Assert.Equal("", POSFrontAuthorizeAndMessage.ReadTextFromMagneticCardReader("6001234"))
        Assert.Equal("Magentic Reading Failed", Assert.Single(dialogs.Forms).Text)
    End Sub

    <Fact>
    Public Sub CheckLockKeyInputMemberTimeRefusesSlowTypingUnlessTheLimitIsOff()
        ' Under a 500 ms limit, typing that began now passes and typing from two seconds ago is
        ' refused with one warning. With the limit at 0, the same two-second typing passes.
        Dim dialogs As Dialogs = Answer({"btnOK"})
        FrontUtil.clsUtilData.POSLockInputMember = 500
        Assert.True(POSFrontAuthorizeAndMessage.CheckLockKeyInputMemberTime(Now))
        Assert.False(POSFrontAuthorizeAndMessage.CheckLockKeyInputMemberTime(Now.AddSeconds(-2)))
        FrontUtil.clsUtilData.POSLockInputMember = 0
        Assert.True(POSFrontAuthorizeAndMessage.CheckLockKeyInputMemberTime(Now.AddSeconds(-2)))
        Assert.Equal({"FormFrontMsgDlg: โปรแกรมไม่อนุญาตให้คีย์ โปรดรูดบัตรสมาชิก"}, dialogs.Seen())
    End Sub

    <Fact>
    Public Sub ReturnReasonDataPacksTheReasonAndMakesNothingEmpty()
        ' The text and IDs are packed as given while AllReasonText stays empty; Nothing for either
        ' becomes "" or an empty array.
        Assert.Equal("0    0|late|1,2|", Describe(POSFrontAuthorizeAndMessage.ReturnReasonData("late", {1, 2})))
        Dim empty As Data_POSAuthorize = POSFrontAuthorizeAndMessage.ReturnReasonData(Nothing, Nothing)
        Assert.Equal("", empty.ReasonText)
        Assert.Empty(empty.ReasonID)
    End Sub

End Class
