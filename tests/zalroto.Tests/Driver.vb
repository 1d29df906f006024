Imports System.Reflection

''' <summary>
''' Reaches the forms' own members (handlers, fields and controls are private, as the designer
''' and the code declare them) so that a test can do what a user does through them.
''' </summary>
Public Module Driver
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase

    Public Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim type As Type = target.GetType()
        Do While type IsNot Nothing
            Dim info As FieldInfo = type.GetField(name, Flags)
            If info IsNot Nothing Then Return info.GetValue(target)
            type = type.BaseType
        Loop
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
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    ''' <summary>Calls a handler the way its control raises it.</summary>
    Public Sub Click(ByVal target As Object, ByVal handler As String)
        Invoke(target, handler, target, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Answers the next modal windows the code opens (a file dialog, a message box, a form) with
    ''' the given result, as a user closing them would; the list names what it answered.
    ''' </summary>
    Private _answering As Timer

    Public Function AnswerDialogs(ByVal result As DialogResult, Optional ByVal count As Integer = 1, Optional ByVal fill As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        ' An earlier test's answers that found no window must not answer this test's windows.
        If _answering IsNot Nothing Then _answering.Dispose()
        Dim timer As New Timer With {.Interval = 300}
        _answering = timer
        ' The timer is off while a window is answered, so a fill may let the window's own timers run (Settle, PumpUntil).
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If open.Modal Then
                                           seen.Add(open.GetType().Name)
                                           ' Mono's file dialog makes thumbnails on a thread that waits for this one: let it finish first.
                                           If open.GetType().Name = "DialogForm" Then Settle(1500)
                                           If fill IsNot Nothing Then fill(open)
                                           Dim button As Button = FindButton(open, If(result = DialogResult.OK Or result = DialogResult.Yes, {"Open", "Save", "OK", "Yes"}, {"Cancel", "No"}))
                                           If button IsNot Nothing Then button.PerformClick() Else open.DialogResult = result
                                           Exit For
                                       End If
                                   Next
                                   If seen.Count < count And _answering Is timer Then timer.Start()
                               End Sub
        timer.Start()
        Return seen
    End Function

    Private Function FindButton(ByVal parent As Control, ByVal captions As String()) As Button
        Dim form As Form = TryCast(parent, Form)
        If form IsNot Nothing AndAlso captions.Contains("OK") AndAlso TypeOf form.AcceptButton Is Button Then Return CType(form.AcceptButton, Button)
        If form IsNot Nothing AndAlso captions.Contains("Cancel") AndAlso TypeOf form.CancelButton Is Button Then Return CType(form.CancelButton, Button)
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso captions.Contains(child.Text.Replace("&", "")) Then Return CType(child, Button)
            Dim found As Button = FindButton(child, captions)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Types a file name into an open file dialog's name box, as a user would.</summary>
    Public Sub TypeFileName(ByVal dialog As FileDialog, ByVal fileName As String)
        CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = fileName
    End Sub

    ''' <summary>Lets the window's timers and queued messages run, as the program's message loop would.</summary>
    Public Sub Settle(Optional ByVal milliseconds As Integer = 600)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        Do While DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "zalroto-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder & "/"
    End Function
End Module
