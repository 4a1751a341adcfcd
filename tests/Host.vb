' What a host program does before it calls the module: it opens the connection, makes the CDBUtil and
' fills clsUtilData. The test's own rows are loaded once; the dialogs are answered by Dialogs.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class HostTest
    Implements IDisposable

    Private Shared rowsLoaded As Boolean
    Protected ReadOnly dbUtil As New POSMySQL.POSControl.CDBUtil
    Protected ReadOnly conn As New MySqlConnection(If(Environment.GetEnvironmentVariable("POS_DB_CONNECTION"), "Server=localhost;Database=pos;Uid=pos;Pwd=pos"))
    Private dialogs As Dialogs

    Protected Sub New()
        conn.Open()
        If Not rowsLoaded Then
            Using cmd As New MySqlCommand(Rows, conn)
                cmd.ExecuteNonQuery()
            End Using
            rowsLoaded = True
        End If
        FrontUtil.clsUtilData.POSStaffData = New StaffInfo With {.iStaffID = 3, .szStaffCode = "cash", .szStaffFirstName = "Cat", .szStaffLastName = "Cash", .iStaffRoleID = 3}
        FrontUtil.clsUtilData.POSShopID = 1
        FrontUtil.clsUtilData.POSProgramPropertyList = New Dictionary(Of Integer, Integer)
        FrontUtil.clsUtilData.POSMagneticReaderProperty = ";?"
        FrontUtil.clsUtilData.POSLockInputMember = 0
    End Sub

    ' Roles 1 admin, 2 manager (VoidBill, Discount), 3 cashier (Discount); staff 4 is deleted.
    ' Shop 1 by role for roles 2 and 3; by staff, staff 2 in shop 1 and staff 3 in shop 2.
    Private Const Rows As String = "
        DELETE FROM Staffs; DELETE FROM StaffRole; DELETE FROM PermissionItem; DELETE FROM StaffPermission;
        DELETE FROM StaffAccess; DELETE FROM StaffShopData; DELETE FROM ReasonText;
        INSERT INTO StaffRole VALUES (1, 'Admin'), (2, 'Manager'), (3, 'Cashier');
        INSERT INTO Staffs (StaffID, StaffRoleID, StaffCode, StaffPassword, StaffFirstName, StaffLastName, Deleted) VALUES
            (1, 1, 'admin', 'a1', 'Ada', 'Admin', 0), (2, 2, 'boss', 'b2', 'Bob', 'Boss', 0),
            (3, 3, 'cash', 'c3', 'Cat', 'Cash', 0), (4, 2, 'gone', 'g4', 'Gil', 'Gone', 1);
        INSERT INTO PermissionItem VALUES (10, 'VoidBill'), (11, 'Discount');
        INSERT INTO StaffPermission VALUES (2, 10), (2, 11), (3, 11);
        INSERT INTO StaffAccess VALUES (2, 1), (3, 1);
        INSERT INTO StaffShopData VALUES (2, 1), (3, 2);
        INSERT INTO ReasonText VALUES (1, 1, 'Void', 2), (2, 1, 'Wrong item', 1), (3, 1, NULL, 3), (4, 2, 'Other', 1);"

    Protected Shared Sub SetProperty(ByVal propertyID As Integer, ByVal value As Integer)
        FrontUtil.clsUtilData.POSProgramPropertyList(propertyID) = value
    End Sub

    ' Answers the dialogs that open from now on; call it before the job, on the test's thread.
    Protected Function Answer(ParamArray steps As String()()) As Dialogs
        dialogs = New Dialogs(steps)
        Return dialogs
    End Function

    ' ID, code, names and role, then reason text, reason IDs and all reason text.
    Protected Shared Function Describe(ByVal staff As Data_POSAuthorize) As String
        Return String.Join(" ", staff.AuthorizeStaffID, staff.AuthorizeStaffCode, staff.AuthorizeStaffFirstName, staff.AuthorizeStaffLastName, staff.AuthorizeStaffRoleID) &
            "|" & staff.ReasonText & "|" & String.Join(",", staff.ReasonID) & "|" & staff.AllReasonText
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        dialogs?.Stop()
        conn.Close()
    End Sub

End Class

' Answers each dialog that opens in turn as a user would, with one step each: "box=text" fills a
' box (a CheckedListBox ticks that index), a name alone presses that button. A dialog with no step
' left is closed. The module disposes its dialogs, so what they show is taken when they first open:
' Seen gives each dialog's type and message, Icons its picIcon image.
Public Class Dialogs
    Public ReadOnly Forms As New List(Of Form)
    Public ReadOnly Icons As New List(Of Drawing.Image)
    Private ReadOnly shown As New List(Of String)
    Private ReadOnly steps As Queue(Of String())
    Private WithEvents ticker As New Timer With {.Interval = 100}

    Public Sub New(ByVal steps As String()())
        Me.steps = New Queue(Of String())(steps)
        ticker.Start()
    End Sub

    Private Sub AnswerDialog(ByVal sender As Object, ByVal e As EventArgs) Handles ticker.Tick
        Dim form As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If form Is Nothing Then Return
        If Not Forms.Contains(form) Then
            Forms.Add(form)
            shown.Add(form.GetType().Name & String.Concat(form.Controls.Find("lblMessage", True).Select(Function(l) If(l.Text = "", "", ": " & l.Text))))
            Icons.Add(form.Controls.OfType(Of PictureBox)().Select(Function(p) p.Image).FirstOrDefault())
        End If
        If steps.Count = 0 Then
            form.Close()
            Return
        End If
        For Each part As String In steps.Dequeue()
            Dim nameAndValue() As String = part.Split("="c)
            Dim ctl As Control = form.Controls.Find(nameAndValue(0), True)(0)
            If nameAndValue.Length = 1 Then
                CType(ctl, Button).PerformClick()
            ElseIf TypeOf ctl Is CheckedListBox Then
                CType(ctl, CheckedListBox).SetItemChecked(CInt(nameAndValue(1)), True)
            Else
                ctl.Text = nameAndValue(1)
            End If
        Next
    End Sub

    Public Function Seen() As String()
        Return shown.ToArray()
    End Function

    Public Sub [Stop]()
        ticker.Dispose()
    End Sub

End Class
