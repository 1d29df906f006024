Imports System.Drawing.Imaging

''' <summary>
''' Adds border pattern images. Each chosen picture (its first frame, cut down to at most
''' 64 x 32, the largest pattern the readers take) is written as the next free pattern number
''' under Application.StartupPath, where RenderPanelBitmap reads the pattern named in
''' ThemeComboBox. The list shows the pattern numbers already there.
''' </summary>
Public Class ImagePickerDialog
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents PatternListBox As System.Windows.Forms.ListBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents PatternFileDialog As System.Windows.Forms.OpenFileDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Function PatternPath(ByVal number As Integer) As String
        Return Application.StartupPath & SettingKeys.Decode(ChrW(16) & "]PM[ZM" & ChrW(16)) & number & SettingKeys.Decode(ChrW(17) & "]RO")
    End Function

    Private Sub ListPatterns(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        PatternListBox.Items.Clear()
        For number As Integer = 1 To 1000
            If IO.File.Exists(PatternPath(number)) Then PatternListBox.Items.Add(number)
        Next
    End Sub

    Private Sub AddPatterns(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        If PatternFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim number As Integer = 1
            For Each fileName As String In PatternFileDialog.FileNames
                Do While IO.File.Exists(PatternPath(number))
                    number += 1
                Loop
                MediaFrames.ReadFrames(fileName, 64, 32, False)(0).Save(PatternPath(number), ImageFormat.Png)
            Next
            ListPatterns(sender, e)
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PatternListBox = New System.Windows.Forms.ListBox
        Me.AddButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.PatternFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'PatternListBox
        '
        Me.PatternListBox.Location = New System.Drawing.Point(12, 12)
        Me.PatternListBox.Name = "PatternListBox"
        Me.PatternListBox.Size = New System.Drawing.Size(160, 160)
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(182, 12)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(90, 23)
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.Location = New System.Drawing.Point(182, 149)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(90, 23)
        Me.CloseButton.Text = "OK"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'PatternFileDialog
        '
        Me.PatternFileDialog.Multiselect = True
        '
        'ImagePickerDialog
        '
        Me.AcceptButton = Me.CloseButton
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(284, 184)
        Me.Controls.Add(Me.PatternListBox)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.CloseButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImagePickerDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ImagePickerDialog"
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
