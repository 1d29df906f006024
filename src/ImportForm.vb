Imports System.Drawing.Imaging

''' <summary>
''' Imports the picture file in Settings1.FileName as a background animation set. Its frames
''' (cut down to at most 512 x 128, the largest frame the readers take) are played here in
''' PreviewForm's window; OK writes them as frames 1..N of the next free set number, where
''' MainForm.LoadAndScaleImage and the background lists look for them. Cancel writes nothing.
''' The form is a default instance (DialogHost.Forms.ImportForm), so the file is read each
''' time it is shown.
''' </summary>
Public Class ImportForm
    Inherits PreviewForm

    Public Sub New()
        MyBase.New(True)
    End Sub

    Private Sub LoadFrames(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Visible Then
            _frames = MediaFrames.ReadFrames(WindowsApplication1.Settings1.Default.FileName, 512, 128, False)
            _frameIndex = 0
            FramePictureBox.Image = _frames(0)
        End If
        FrameTimer.Enabled = Visible
    End Sub

    Protected Overrides Sub SaveFrames()
        Dim folder As String = Application.StartupPath & SettingKeys.Lookup(ChrW(16) & "^QVR^KVPQ" & ChrW(16))
        Dim number As Integer = 1
        Do While IO.File.Exists(folder & number & SettingKeys.Lookup(ChrW(16)) & 1 & SettingKeys.Lookup(ChrW(17) & "]RO"))
            number += 1
        Loop
        For frame As Integer = 1 To _frames.Count
            _frames(frame - 1).Save(folder & number & SettingKeys.Lookup(ChrW(16)) & frame & SettingKeys.Lookup(ChrW(17) & "]RO"), ImageFormat.Png)
        Next
    End Sub
End Class
