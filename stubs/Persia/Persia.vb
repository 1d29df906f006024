' Stand-in for the Persia library, which no registry here serves: only the member the
' program calls, Persia.Number.ConvertToPersian, which writes the digits 0-9 as Persian digits.
Namespace Global.Persia
    Public NotInheritable Class Number
        Public Shared Function ConvertToPersian(ByVal value As String) As String
            If value Is Nothing Then Return value
            Dim result As New System.Text.StringBuilder(value.Length)
            For Each ch As Char In value
                If ch >= "0"c AndAlso ch <= "9"c Then
                    result.Append(ChrW(&H6F0 + AscW(ch) - AscW("0"c)))
                Else
                    result.Append(ch)
                End If
            Next
            Return result.ToString()
        End Function
    End Class
End Namespace
