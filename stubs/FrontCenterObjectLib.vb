' Stand-in for the maker's FrontCenterObjectLib library: the front program's dialogs, as plain Windows Forms.
Namespace FrontCenterObjectLib

    Public Enum eIcon
        iNone
        iError
        iQuestion
        iInformation
        iWarning
    End Enum

    ' Laying out the dialogs below: a fixed dialog, labels, boxes and a row of buttons at its foot.
    Friend Module DialogLayout

        Friend Sub SetUp(ByVal form As Form, ByVal title As String, ByVal height As Integer)
            form.Text = title
            form.FormBorderStyle = FormBorderStyle.FixedDialog
            form.StartPosition = FormStartPosition.CenterScreen
            form.ClientSize = New Size(380, height)
        End Sub

        Friend Function AddControl(Of T As {Control, New})(ByVal form As Form, ByVal name As String, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer) As T
            Dim ctl As New T With {.Name = name, .Text = text, .Location = New Point(x, y), .Width = width}
            form.Controls.Add(ctl)
            Return ctl
        End Function

        ' OK and Cancel buttons answer the Enter and Escape keys.
        Friend Function AddButton(ByVal form As Form, ByVal name As String, ByVal text As String, ByVal result As DialogResult, ByVal x As Integer) As Button
            Dim btn As Button = AddControl(Of Button)(form, name, text, x, form.ClientSize.Height - 35, 90)
            btn.DialogResult = result
            If result = DialogResult.Cancel Then form.CancelButton = btn Else form.AcceptButton = btn
            Return btn
        End Function

        Friend Function AddMessage(ByVal form As Form, ByVal message As String, ByVal x As Integer) As Label
            Dim lbl As Label = AddControl(Of Label)(form, "lblMessage", message, x, 15, 360 - x)
            lbl.Height = form.ClientSize.Height - 60
            Return lbl
        End Function

    End Module

    ' The supervisor login: the staff who logs in by the fields shown, holding the permission unless it is -1.
    Public Class FormUserPwd
        Inherits Form

        Public xOutStaffInfo As New POSTypeClass.StaffInfo
        Private ReadOnly conn As MySqlConnection
        Private ReadOnly dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly permissionID As Integer
        Private ReadOnly showStaffCode, showPassword As Boolean
        Private ReadOnly txtStaffCode, txtPassword As TextBox
        Private ReadOnly lblMessage As Label

        ' The shop, the computer and the flag before the permission are the host's; the login does not use them.
        Public Sub New(ByVal conn As MySqlConnection, ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal shopID As Integer, ByVal computerID As Integer, ByVal isAuthorize As Boolean, ByVal permissionID As Integer, ByVal showStaffCode As Boolean, ByVal showPassword As Boolean)
            Me.conn = conn
            Me.dbUtil = dbUtil
            Me.permissionID = permissionID
            Me.showStaffCode = showStaffCode
            Me.showPassword = showPassword
            SetUp(Me, "Login", 150)
            AddControl(Of Label)(Me, "lblStaffCode", "Staff code", 15, 15, 100).Visible = showStaffCode
            txtStaffCode = AddControl(Of TextBox)(Me, "txtStaffCode", "", 120, 15, 240)
            txtStaffCode.Visible = showStaffCode
            AddControl(Of Label)(Me, "lblPassword", "Password", 15, 45, 100).Visible = showPassword
            txtPassword = AddControl(Of TextBox)(Me, "txtPassword", "", 120, 45, 240)
            txtPassword.Visible = showPassword
            txtPassword.UseSystemPasswordChar = True
            lblMessage = AddControl(Of Label)(Me, "lblMessage", "", 15, 80, 350)
            AddHandler AddButton(Me, "btnOK", "OK", DialogResult.None, 170).Click, AddressOf LogIn
            AddButton(Me, "btnCancel", "Cancel", DialogResult.Cancel, 270)
        End Sub

        Private Sub LogIn(ByVal sender As Object, ByVal e As EventArgs)
            Dim query As String = "SELECT StaffID, StaffCode, StaffFirstName, StaffLastName, StaffRoleID FROM Staffs sf " &
                "WHERE Deleted = 0 AND Activated = 1" &
                If(showStaffCode, " AND StaffCode = @code", "") & If(showPassword, " AND StaffPassword = @password", "") &
                If(permissionID = -1, "", " AND (StaffID = 1 OR EXISTS (SELECT 1 FROM StaffPermission sp " &
                   "WHERE sp.StaffRoleID = sf.StaffRoleID AND sp.PermissionItemID = @permission))") & " ORDER BY StaffID"
            Dim dtb As DataTable = dbUtil.List(query, conn, New MySqlParameter("@code", txtStaffCode.Text),
                New MySqlParameter("@password", txtPassword.Text), New MySqlParameter("@permission", permissionID))
            If dtb.Rows.Count = 0 Then
                lblMessage.Text = "No staff with this login may do this."
                Return
            End If
            xOutStaffInfo.iStaffID = dtb.Rows(0).Item("StaffID")
            xOutStaffInfo.szStaffCode = dtb.Rows(0).Item("StaffCode")
            xOutStaffInfo.szStaffFirstName = dtb.Rows(0).Item("StaffFirstName")
            xOutStaffInfo.szStaffLastName = dtb.Rows(0).Item("StaffLastName")
            xOutStaffInfo.iStaffRoleID = dtb.Rows(0).Item("StaffRoleID")
            DialogResult = DialogResult.OK
        End Sub

    End Class

    ' The reasons of one group to tick, in their order, and a box for free text.
    Public Class FormReasonGroup
        Inherits Form

        Public szOutTextReason As String = ""
        Public iOutAryReasonID() As Integer = New Integer() {}
        Private ReadOnly reasons As DataTable
        Private ReadOnly lstReason As CheckedListBox
        Private ReadOnly txtReason As TextBox

        Public Sub New(ByVal conn As MySqlConnection, ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal reasonTextGroupID As Integer)
            SetUp(Me, "Reason", 250)
            reasons = dbUtil.List("SELECT ReasonID, ReasonText FROM ReasonText WHERE ReasonTextGroupID = @group ORDER BY Ordering",
                conn, New MySqlParameter("@group", reasonTextGroupID))
            lstReason = AddControl(Of CheckedListBox)(Me, "lstReason", "", 15, 15, 350)
            lstReason.CheckOnClick = True
            For Each row As DataRow In reasons.Rows
                lstReason.Items.Add(row.Item("ReasonText"))
            Next
            txtReason = AddControl(Of TextBox)(Me, "txtReason", "", 15, 180, 350)
            AddHandler AddButton(Me, "btnOK", "OK", DialogResult.OK, 170).Click, AddressOf TakeReason
            AddButton(Me, "btnCancel", "Cancel", DialogResult.Cancel, 270)
        End Sub

        Private Sub TakeReason(ByVal sender As Object, ByVal e As EventArgs)
            szOutTextReason = txtReason.Text
            Dim ids As New List(Of Integer)
            For Each index As Integer In lstReason.CheckedIndices
                ids.Add(reasons.Rows(index).Item("ReasonID"))
            Next
            iOutAryReasonID = ids.ToArray()
        End Sub

    End Class

    Public Class FormConfirmMsgDlg
        Inherits Form

        Public Sub New(ByVal title As String, ByVal message As String)
            SetUp(Me, title, 140)
            AddMessage(Me, message, 15)
            AddButton(Me, "btnOK", "OK", DialogResult.OK, 170)
            AddButton(Me, "btnCancel", "Cancel", DialogResult.Cancel, 270)
        End Sub

    End Class

    Public Class FormFrontMsgDlg
        Inherits Form

        Public Sub New(ByVal title As String, ByVal message As String, ByVal icon As eIcon)
            SetUp(Me, title, 140)
            Dim picture As PictureBox = AddControl(Of PictureBox)(Me, "picIcon", "", 15, 15, 32)
            Select Case icon
                Case eIcon.iError
                    picture.Image = SystemIcons.Error.ToBitmap()
                Case eIcon.iQuestion
                    picture.Image = SystemIcons.Question.ToBitmap()
                Case eIcon.iInformation
                    picture.Image = SystemIcons.Information.ToBitmap()
                Case eIcon.iWarning
                    picture.Image = SystemIcons.Warning.ToBitmap()
            End Select
            AddMessage(Me, message, 60)
            AddButton(Me, "btnOK", "OK", DialogResult.OK, 270)
        End Sub

    End Class

End Namespace
