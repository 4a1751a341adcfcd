' Stand-in for the maker's FrontUtil library: the front program's settings, set by the host program, and its texts.
Namespace FrontUtil

    Public Class clsUtilData
        Public Shared POSStaffData As New POSTypeClass.StaffInfo
        Public Shared POSShopID As Integer
        Public Shared POSComputerID As Integer
        Public Shared POSProgramPropertyList As New Dictionary(Of Integer, Integer)
        ' The magnetic reader's start and end sentinels.
        Public Shared POSMagneticReaderProperty As String = ";?"
        ' Milliseconds that typing a member may take; 0 turns the limit off.
        Public Shared POSLockInputMember As Integer
    End Class

    Public Class POSLanguageFunction

        ' One language only, so the default text.
        Public Shared Function GetLanguageText(ByVal pageID As Integer, ByVal textID As Integer, ByVal defaultText As String) As String
            Return defaultText
        End Function

    End Class

End Namespace
