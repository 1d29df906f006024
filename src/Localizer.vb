' Localizer: the program's hidden interface strings.
' By the project's rule nothing is decoded here: every member hands its argument back unchanged.
Public NotInheritable Class Localizer
    Public Shared Function GetString(ByVal value As String) As String
        Return value
    End Function
    Public Shared Function bem(ByVal value As String) As String
        Return value
    End Function
End Class
