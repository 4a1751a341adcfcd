' Stand-in for the maker's pRoMiSeUtil library: the text helpers that the module calls.
Namespace pRoMiSeUtil

    Public Class pRoMiSeUtil

        ' The text made safe inside a quoted MySQL string literal.
        Public Shared Function ReplaceSuitableStringForSQL(ByVal text As String) As String
            Return text.Replace("\", "\\").Replace("'", "''")
        End Function

        ' The card text between the start and end sentinels that the reader property gives
        ' (its first and last character, e.g. ";?" for track 2); "" and an error text otherwise.
        Public Shared Function ExtractTextFromMagneticFormat(ByVal text As String, ByVal readerProperty As String, ByRef errorMsg As String) As String
            Dim startAt As Integer = text.IndexOf(readerProperty(0))
            Dim endAt As Integer = If(startAt < 0, -1, text.IndexOf(readerProperty(readerProperty.Length - 1), startAt + 1))
            If endAt < 0 Then
                errorMsg = "The card swipe has no text between " & readerProperty(0) & " and " & readerProperty(readerProperty.Length - 1)
                Return ""
            End If
            Return text.Substring(startAt + 1, endAt - startAt - 1)
        End Function

    End Class

End Namespace
