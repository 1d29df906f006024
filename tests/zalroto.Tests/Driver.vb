Imports System.Reflection

''' <summary>
''' Reaches the forms' own members (handlers, fields and controls are private, as the designer
''' and the code declare them) so that a test can do what a user does through them.
''' </summary>
Public Module Driver
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase

    Public Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim info As FieldInfo = target.GetType().GetField(name, Flags)
        If info IsNot Nothing Then Return info.GetValue(target)
        Return target.GetType().GetProperty(name, Flags).GetValue(target, Nothing)
    End Function

    Public Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        Dim info As FieldInfo = target.GetType().GetField(name, Flags)
        info.SetValue(target, Convert.ChangeType(value, info.FieldType))
    End Sub

    Public Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Dim method As MethodInfo = target.GetType().GetMethods(Flags).First(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase) AndAlso m.GetParameters().Length = args.Length)
        Try
            Return method.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Calls a handler the way its control raises it.</summary>
    Public Sub Click(ByVal target As Object, ByVal handler As String)
        Invoke(target, handler, target, EventArgs.Empty)
    End Sub

    Public Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "zalroto-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder & "/"
    End Function
End Module
