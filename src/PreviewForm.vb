''' <summary>
''' Imports the media file in Settings1.FileName as a new item of the selected text area.
''' Its frames are scaled to Settings1.AnimationWidth x AnimationHeight and played here;
''' OK writes them with ItemFiles.SaveItemFrames, where the caller's ScanSavedFiles finds them.
''' Cancel writes nothing. A file that cannot be read throws from New, inside the caller's Try.
''' </summary>
Public Class PreviewForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents FramePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FrameTimer As System.Windows.Forms.Timer
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button

    Protected _frames As List(Of Bitmap)
    Protected _frameIndex As Integer

    Public Sub New()
        InitializeComponent()
        With WindowsApplication1.Settings1.Default
            _frames = MediaFrames.ReadFrames(.FileName, .AnimationWidth, .AnimationHeight, True)
        End With
        FramePictureBox.Image = _frames(0)
        FrameTimer.Enabled = True
    End Sub

    ''' <summary>The same window for a form that reads its frames later (ImportForm).</summary>
    Protected Sub New(ByVal readLater As Boolean)
        InitializeComponent()
    End Sub

    Private Sub ShowNextFrame(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrameTimer.Tick
        _frameIndex = (_frameIndex + 1) Mod _frames.Count
        FramePictureBox.Image = _frames(_frameIndex)
    End Sub

    Private Sub SaveClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        FrameTimer.Enabled = False
        SaveFrames()
    End Sub

    Protected Overridable Sub SaveFrames()
        ItemFiles.SaveItemFrames(_frames, IO.Path.GetFileNameWithoutExtension(WindowsApplication1.Settings1.Default.FileName))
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
        'PreviewForm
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
        Me.Name = "PreviewForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PreviewForm"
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
