''' <summary>
''' Default form instances in the style of My.Forms, grouped the way the callers reach them
''' (DialogHost.Forms.ImportForm, DialogHost.Main.ImagePickerDialog, ...). A property hands back
''' the same instance until that form is disposed, and then a new one.
''' </summary>
Public NotInheritable Class DialogHost

    Public NotInheritable Class Forms
        Private Shared _importForm As Global.___zalroto.ImportForm
        Private Shared _infoForm As Global.___zalroto.InfoForm

        Public Shared ReadOnly Property ImportForm() As Global.___zalroto.ImportForm
            Get
                If _importForm Is Nothing OrElse _importForm.IsDisposed Then _importForm = New Global.___zalroto.ImportForm
                Return _importForm
            End Get
        End Property

        Public Shared ReadOnly Property InfoForm() As Global.___zalroto.InfoForm
            Get
                If _infoForm Is Nothing OrElse _infoForm.IsDisposed Then _infoForm = New Global.___zalroto.InfoForm
                Return _infoForm
            End Get
        End Property
    End Class

    Public NotInheritable Class Main
        Private Shared _imagePickerDialog As Global.___zalroto.ImagePickerDialog

        Public Shared ReadOnly Property ImagePickerDialog() As Global.___zalroto.ImagePickerDialog
            Get
                If _imagePickerDialog Is Nothing OrElse _imagePickerDialog.IsDisposed Then _imagePickerDialog = New Global.___zalroto.ImagePickerDialog
                Return _imagePickerDialog
            End Get
        End Property
    End Class

    Public NotInheritable Class occ
        Private Shared _refr As Global.___zalroto.refr

        Public Shared ReadOnly Property refr() As Global.___zalroto.refr
            Get
                If _refr Is Nothing OrElse _refr.IsDisposed Then _refr = New Global.___zalroto.refr
                Return _refr
            End Get
        End Property
    End Class
End Class
