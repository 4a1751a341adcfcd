' Stand-in for the maker's pRoMiSeProgramProperty library: reading one program property.
Namespace pRoMiSeProgramProperty

    Public Class ProgramPropertyFunction

        ' That property's value in the list (property ID to value), else the default.
        Public Shared Function GetProgramPropertyValue(ByVal list As Dictionary(Of Integer, Integer), ByVal propertyID As Integer, ByVal defaultValue As Integer) As Integer
            Dim value As Integer
            If list IsNot Nothing AndAlso list.TryGetValue(propertyID, value) Then Return value
            Return defaultValue
        End Function

    End Class

End Namespace
