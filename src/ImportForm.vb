Imports System.Drawing.Imaging

''' <summary>
''' Imports the picture file in Settings1.FileName as a background animation set. Its frames
''' (cut down to at most 512 x 128, the largest frame the readers take) are played here; OK
''' writes them as frames 1..N of the next free set number, where MainForm.LoadAndScaleImage
''' and the background lists look for them. Cancel writes nothing. The form is a default
''' instance (DialogHost.Forms.ImportForm), so the file is read each time it is shown.
''' </summary>
Public Class ImportForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents FramePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FrameTimer As System.Windows.Forms.Timer
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button

    Private _frames As List(Of Bitmap)
    Private _frameIndex As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub LoadFrames(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Visible Then
            _frames = MediaFrames.ReadFrames(WindowsApplication1.Settings1.Default.FileName, 512, 128, False)
            _frameIndex = 0
            FramePictureBox.Image = _frames(0)
        End If
        FrameTimer.Enabled = Visible
    End Sub

    Private Sub ShowNextFrame(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrameTimer.Tick
        _frameIndex = (_frameIndex + 1) Mod _frames.Count
        FramePictureBox.Image = _frames(_frameIndex)
    End Sub

    Private Sub SaveSet(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim folder As String = Application.StartupPath & SettingKeys.Lookup(ChrW(16) & "^QVR^KVPQ" & ChrW(16))
        Dim number As Integer = 1
        Do While IO.File.Exists(folder & number & SettingKeys.Lookup(ChrW(16)) & 1 & SettingKeys.Lookup(ChrW(17) & "]RO"))
            number += 1
        Loop
        For frame As Integer = 1 To _frames.Count
            _frames(frame - 1).Save(folder & number & SettingKeys.Lookup(ChrW(16)) & frame & SettingKeys.Lookup(ChrW(17) & "]RO"), ImageFormat.Png)
        Next
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.FramePictureBox = New System.Windows.Forms.PictureBox
        Me.FrameTimer = New System.Windows.Forms.Timer(Me.components)
        Me.OkButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        CType(Me.FramePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FramePictureBox
        '
        Me.FramePictureBox.BackColor = System.Drawing.Color.Black
        Me.FramePictureBox.Location = New System.Drawing.Point(12, 12)
        Me.FramePictureBox.Name = "FramePictureBox"
        Me.FramePictureBox.Size = New System.Drawing.Size(384, 192)
        Me.FramePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'FrameTimer
        '
        Me.FrameTimer.Interval = 100
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(210, 214)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(90, 23)
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(306, 214)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(90, 23)
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ImportForm
        '
        Me.AcceptButton = Me.OkButton
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(408, 249)
        Me.Controls.Add(Me.FramePictureBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CloseButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ImportForm"
        CType(Me.FramePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
