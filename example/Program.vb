' The host program's part in short: it opens the database, fills clsUtilData from the settings, runs the
' job of POSFrontAuthorizeAndMessage that its first argument names with the inputs that follow, and
' prints what comes back. See the README for the settings and a line for each job.
Module Program

    ''' <summary>
    ''' Gives the named environment variable when it is set, otherwise the default given here; every
    ''' setting below goes through it.
    ''' </summary>
    Function Setting(ByVal name As String, ByVal defaultValue As String) As String
        Return If(Environment.GetEnvironmentVariable(name), defaultValue)
    End Function

    ''' <summary>
    ''' The database connection and clsUtilData are filled before the job is picked, so the chosen
    ''' job finds them ready; a name that matches no Case runs nothing but still opens and closes
    ''' the connection. Each job reads its inputs by fixed position, so a missing argument throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim dbUtil As New POSMySQL.POSControl.CDBUtil
        ' Open throws here if the server cannot be reached, before any setting is read.
        Dim conn As New MySqlConnection(Setting("POS_DB_CONNECTION", "Server=localhost;Database=pos;Uid=pos;Pwd=pos"))
        conn.Open()

        clsUtilData.POSShopID = CInt(Setting("POS_SHOP_ID", "1"))
        clsUtilData.POSComputerID = CInt(Setting("POS_COMPUTER_ID", "1"))
        ' Each of the properties 55, 58 and 90 comes from POS_PROPERTY_ plus its ID, with 0 when
        ' unset; POS_PROPERTY_90=1, for example, puts the pair 90 to 1 into the list.
        For Each propertyID As Integer In {55, 58, 90}
            clsUtilData.POSProgramPropertyList(propertyID) = CInt(Setting("POS_PROPERTY_" & propertyID, "0"))
        Next
        ' Milliseconds; 0 turns the limit off, as CheckLockKeyInputMemberTime's test shows.
        clsUtilData.POSLockInputMember = CInt(Setting("POS_LOCK_INPUT_MEMBER", "0"))
        clsUtilData.POSMagneticReaderProperty = Setting("POS_MAGNETIC_READER", ";?")
        ' Rows(0) throws IndexOutOfRangeException when no staff has that ID.
        Dim loggedIn As DataRow = dbUtil.List("SELECT StaffID, StaffCode, StaffFirstName, StaffLastName, StaffRoleID FROM Staffs WHERE StaffID = @staffID",
            conn, New MySqlParameter("@staffID", CInt(Setting("POS_STAFF_ID", "1")))).Rows(0)
        ' The row's Object values are converted into the typed fields, so a NULL name column would
        ' throw InvalidCastException.
        clsUtilData.POSStaffData = New StaffInfo With {.iStaffID = loggedIn("StaffID"), .szStaffCode = loggedIn("StaffCode"),
            .szStaffFirstName = loggedIn("StaffFirstName"), .szStaffLastName = loggedIn("StaffLastName"), .iStaffRoleID = loggedIn("StaffRoleID")}

        Select Case args(0)
            Case "SetAuthorizeStaffData"
                Dim authorized As New Data_POSAuthorize
                SetAuthorizeStaffData(dbUtil, conn, CInt(args(1)), authorized)
                Print(authorized)
            Case "StaffAutorizeThisFunction"
                Print(StaffAutorizeThisFunction(dbUtil, conn, CInt(args(1)), args(2), "Permission", "No permission", CBool(args(3)), CBool(args(4)), CBool(args(5)), CInt(args(6))))
            Case "AuthorizeStaffPermission"
                ' A sixth argument means the overload that takes a staff ID first. For example,
                ' "AuthorizeStaffPermission 2 VoidBill True False 1" has six elements, while
                ' "AuthorizeStaffPermission VoidBill False False 1" has five and goes to the other
                ' overload.
                If args.Length > 5 Then
                    Print(AuthorizeStaffPermission(dbUtil, conn, CInt(args(1)), args(2), CBool(args(3)), CBool(args(4)), CInt(args(5))))
                Else
                    Print(AuthorizeStaffPermission(dbUtil, conn, args(1), CBool(args(2)), CBool(args(3)), CInt(args(4))))
                End If
            Case "StaffHasThisPermission"
                Console.WriteLine(StaffHasThisPermission(dbUtil, conn, CInt(args(1)), args(2), "Permission", "No permission", CBool(args(3))))
            Case "AuthorizeReason"
                Print(AuthorizeReason(dbUtil, conn, CInt(args(1))))
            Case "ConfirmDialog"
                ' Prints the name of the pressed button's result, such as OK or Cancel.
                Console.WriteLine(ConfirmDialog(args(1), args(2)).ToString())
            Case "MessageDialog"
                ' Enum.Parse needs a MessageBoxIcon member name such as Information; an unknown
                ' name throws ArgumentException.
                Console.WriteLine(MessageDialog(args(1), args(2), [Enum].Parse(GetType(MessageBoxIcon), args(3))))
            Case "ReadTextFromMagneticCardReader"
                Console.WriteLine(ReadTextFromMagneticCardReader(args(1)))
            Case "CheckLockKeyInputMemberTime"
                ' The argument is how many milliseconds ago typing began. For example, "2000"
                ' passes Now minus two seconds, which the test expects to be refused under a 500
                ' ms limit.
                Console.WriteLine(CheckLockKeyInputMemberTime(Now.AddMilliseconds(-CInt(args(1)))))
            ' IDs come comma separated: "late 1,2" gives the text late and the IDs {1, 2}. A piece
            ' that is not a number, such as the empty one in "1,,2", makes Integer.Parse throw.
            Case "ReturnReasonData"
                ' No text or no IDs given are handed on as Nothing.
                Print(ReturnReasonData(If(args.Length > 1, args(1), Nothing),
                    If(args.Length > 2, Array.ConvertAll(args(2).Split(","c), AddressOf Integer.Parse), Nothing)))
        End Select
        conn.Close()
    End Sub

    ''' <summary>
    ''' Writes each field of the result on its own line, in declaration order.
    ''' </summary>
    Sub Print(ByVal authorized As Data_POSAuthorize)
        Console.WriteLine("AuthorizeStaffID: " & authorized.AuthorizeStaffID)
        Console.WriteLine("AuthorizeStaffCode: " & authorized.AuthorizeStaffCode)
        Console.WriteLine("AuthorizeStaffFirstName: " & authorized.AuthorizeStaffFirstName)
        Console.WriteLine("AuthorizeStaffLastName: " & authorized.AuthorizeStaffLastName)
        Console.WriteLine("AuthorizeStaffRoleID: " & authorized.AuthorizeStaffRoleID)
        Console.WriteLine("ReasonText: " & authorized.ReasonText)
        ' Joins the IDs with commas: {1, 2} prints as "1,2", and an empty array leaves nothing
        ' after the colon.
        Console.WriteLine("ReasonID: " & String.Join(",", authorized.ReasonID))
        Console.WriteLine("AllReasonText: " & authorized.AllReasonText)
    End Sub

End Module
