' SettingKeys: the program hides its own strings and names behind these calls.
' By the project's rule nothing is decoded here: every member hands its argument back unchanged.
Public NotInheritable Class SettingKeys
    Public Shared Function bem(ByVal value As String) As String
        Return value
    End Function
    Public Shared Function Decode(ByVal value As String) As String
        Return value
    End Function
    Public Shared Function DecodeString(ByVal value As String) As String
        Return value
    End Function
    Public Shared Function GetText(ByVal value As String) As String
        Return value
    End Function
    Public Shared Function GetValue(ByVal value As String) As String
        Return value
    End Function
    Public Shared Function Lookup(ByVal value As String) As String
        Return value
    End Function
End Class
