Partial Class AnimationForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ActionButton01 As System.Windows.Forms.Button
    Friend WithEvents ActionButton02 As System.Windows.Forms.Button
    Friend WithEvents ActionButton03 As System.Windows.Forms.Button
    Friend WithEvents ActionButton04 As System.Windows.Forms.Button
    Friend WithEvents ActionButton05 As System.Windows.Forms.Button
    Friend WithEvents ActionButton06 As System.Windows.Forms.Button
    Friend WithEvents ActionButton07 As System.Windows.Forms.Button
    Friend WithEvents ActionButton08 As System.Windows.Forms.Button
    Friend WithEvents ActionButton09 As System.Windows.Forms.Button
    Friend WithEvents ActionButton10 As System.Windows.Forms.Button
    Friend WithEvents ActionButton11 As System.Windows.Forms.Button
    Friend WithEvents ActionButton12 As System.Windows.Forms.Button
    Friend WithEvents ActionButton13 As System.Windows.Forms.Button
    Friend WithEvents ActionButton14 As System.Windows.Forms.Button
    Friend WithEvents ActionButton15 As System.Windows.Forms.Button
    Friend WithEvents ActionButton16 As System.Windows.Forms.Button
    Friend WithEvents ActionButton17 As System.Windows.Forms.Button
    Friend WithEvents SectionGroup01 As System.Windows.Forms.GroupBox
    Friend WithEvents PreviewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents ActionButton18 As System.Windows.Forms.Button
    Friend WithEvents ActionButton19 As System.Windows.Forms.Button
    Friend WithEvents ActionButton20 As System.Windows.Forms.Button
    Friend WithEvents ActionButton21 As System.Windows.Forms.Button
    Friend WithEvents ActionButton22 As System.Windows.Forms.Button
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SectionGroup02 As System.Windows.Forms.GroupBox
    Friend WithEvents ActionButton23 As System.Windows.Forms.Button
    Friend WithEvents ActionButton24 As System.Windows.Forms.Button
    Friend WithEvents ActionButton25 As System.Windows.Forms.Button
    Friend WithEvents SectionGroup03 As System.Windows.Forms.GroupBox
    Friend WithEvents ActionButton26 As System.Windows.Forms.Button
    Friend WithEvents ActionButton27 As System.Windows.Forms.Button
    Friend WithEvents ActionButton28 As System.Windows.Forms.Button
    Friend WithEvents ActionButton29 As System.Windows.Forms.Button
    Friend WithEvents ActionButton30 As System.Windows.Forms.Button
    Friend WithEvents ActionButton31 As System.Windows.Forms.Button
    Friend WithEvents SectionGroup04 As System.Windows.Forms.GroupBox
    Friend WithEvents ActionButton32 As System.Windows.Forms.Button
    Friend WithEvents SectionGroup05 As System.Windows.Forms.GroupBox
    Friend WithEvents ActionButton33 As System.Windows.Forms.Button
    Friend WithEvents ActionButton34 As System.Windows.Forms.Button
    Friend WithEvents ActionButton35 As System.Windows.Forms.Button
    Friend WithEvents ActionButton36 As System.Windows.Forms.Button
    Friend WithEvents ActionButton37 As System.Windows.Forms.Button
    Friend WithEvents SectionGroup06 As System.Windows.Forms.GroupBox
    Friend WithEvents ActionButton38 As System.Windows.Forms.Button
    Friend WithEvents ActionButton39 As System.Windows.Forms.Button
    Friend WithEvents ActionButton40 As System.Windows.Forms.Button
    Friend WithEvents ActionButton41 As System.Windows.Forms.Button
    Friend WithEvents ActionButton42 As System.Windows.Forms.Button
    Friend WithEvents ActionButton43 As System.Windows.Forms.Button
    Friend WithEvents ActionButton44 As System.Windows.Forms.Button
    Friend WithEvents ColorPicker3 As System.Windows.Forms.ColorDialog
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents ValueSpinner01 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ProgressIndicator As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusLabel01 As System.Windows.Forms.Label
    Friend WithEvents StatusLabel02 As System.Windows.Forms.Label
    Friend WithEvents OptionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StatusLabel03 As System.Windows.Forms.Label
    Friend WithEvents SelectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ValueSpinner02 As System.Windows.Forms.NumericUpDown

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.PreviewPicture = New System.Windows.Forms.PictureBox
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox
        Me.SearchTextBox = New System.Windows.Forms.TextBox
        Me.EnableCheckBox = New System.Windows.Forms.CheckBox
        Me.OptionCheckBox = New System.Windows.Forms.CheckBox
        Me.LanguageComboBox = New System.Windows.Forms.ComboBox
        Me.ZoomOutButton = New System.Windows.Forms.Button
        Me.ZoomInButton = New System.Windows.Forms.Button
        Me.PrintButton = New System.Windows.Forms.Button
        Me.PreviousButton = New System.Windows.Forms.Button
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.ActionButton38 = New System.Windows.Forms.Button
        Me.ActionButton39 = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.ValueSpinner02 = New System.Windows.Forms.NumericUpDown
        Me.ValueSpinner01 = New System.Windows.Forms.NumericUpDown
        Me.ThresholdInput = New System.Windows.Forms.NumericUpDown
        Me.WidthInput = New System.Windows.Forms.NumericUpDown
        Me.OffsetInput = New System.Windows.Forms.NumericUpDown
        Me.LimitInput = New System.Windows.Forms.NumericUpDown
        Me.HeightInput = New System.Windows.Forms.NumericUpDown
        Me.SelectionComboBox = New System.Windows.Forms.ComboBox
        Me.SortComboBox = New System.Windows.Forms.ComboBox
        Me.CategoryComboBox = New System.Windows.Forms.ComboBox
        Me.ThemeComboBox = New System.Windows.Forms.ComboBox
        Me.FilterComboBox = New System.Windows.Forms.ComboBox
        Me.SectionGroup01 = New System.Windows.Forms.GroupBox
        Me.StopButton = New System.Windows.Forms.Button
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.StatusLabel02 = New System.Windows.Forms.Label
        Me.SaveButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.ActionButton01 = New System.Windows.Forms.Button
        Me.ActionButton02 = New System.Windows.Forms.Button
        Me.ActionButton03 = New System.Windows.Forms.Button
        Me.ActionButton04 = New System.Windows.Forms.Button
        Me.ActionButton05 = New System.Windows.Forms.Button
        Me.ActionButton06 = New System.Windows.Forms.Button
        Me.ActionButton07 = New System.Windows.Forms.Button
        Me.ActionButton08 = New System.Windows.Forms.Button
        Me.ActionButton09 = New System.Windows.Forms.Button
        Me.ActionButton10 = New System.Windows.Forms.Button
        Me.ActionButton11 = New System.Windows.Forms.Button
        Me.ActionButton12 = New System.Windows.Forms.Button
        Me.ActionButton13 = New System.Windows.Forms.Button
        Me.ActionButton14 = New System.Windows.Forms.Button
        Me.ActionButton15 = New System.Windows.Forms.Button
        Me.ActionButton16 = New System.Windows.Forms.Button
        Me.ActionButton17 = New System.Windows.Forms.Button
        Me.ActionButton18 = New System.Windows.Forms.Button
        Me.ActionButton19 = New System.Windows.Forms.Button
        Me.ActionButton20 = New System.Windows.Forms.Button
        Me.ActionButton21 = New System.Windows.Forms.Button
        Me.ActionButton22 = New System.Windows.Forms.Button
        Me.ActionButton23 = New System.Windows.Forms.Button
        Me.ActionButton24 = New System.Windows.Forms.Button
        Me.ActionButton25 = New System.Windows.Forms.Button
        Me.ActionButton26 = New System.Windows.Forms.Button
        Me.ActionButton27 = New System.Windows.Forms.Button
        Me.ActionButton28 = New System.Windows.Forms.Button
        Me.ActionButton29 = New System.Windows.Forms.Button
        Me.ActionButton30 = New System.Windows.Forms.Button
        Me.ActionButton31 = New System.Windows.Forms.Button
        Me.ActionButton32 = New System.Windows.Forms.Button
        Me.ActionButton33 = New System.Windows.Forms.Button
        Me.ActionButton34 = New System.Windows.Forms.Button
        Me.ActionButton35 = New System.Windows.Forms.Button
        Me.ActionButton36 = New System.Windows.Forms.Button
        Me.ActionButton37 = New System.Windows.Forms.Button
        Me.ActionButton40 = New System.Windows.Forms.Button
        Me.ActionButton41 = New System.Windows.Forms.Button
        Me.ActionButton42 = New System.Windows.Forms.Button
        Me.ActionButton43 = New System.Windows.Forms.Button
        Me.ActionButton44 = New System.Windows.Forms.Button
        Me.NextButton = New System.Windows.Forms.Button
        Me.FirstButton = New System.Windows.Forms.Button
        Me.LastButton = New System.Windows.Forms.Button
        Me.SelectAllButton = New System.Windows.Forms.Button
        Me.DeselectButton = New System.Windows.Forms.Button
        Me.StartButton2 = New System.Windows.Forms.Button
        Me.StopButton2 = New System.Windows.Forms.Button
        Me.PauseButton = New System.Windows.Forms.Button
        Me.LeftButton = New System.Windows.Forms.Button
        Me.RightButton = New System.Windows.Forms.Button
        Me.StartButton = New System.Windows.Forms.Button
        Me.ColorPicker = New System.Windows.Forms.ColorDialog
        Me.ColorPicker3 = New System.Windows.Forms.ColorDialog
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RefreshTimer3 = New System.Windows.Forms.Timer(Me.components)
        Me.AutoSaveTimer = New System.Windows.Forms.Timer(Me.components)
        Me.OptionsGroup.SuspendLayout()
        Me.SectionGroup01.SuspendLayout()
        Me.SuspendLayout()
        '
        'PreviewPicture
        '
        Me.PreviewPicture.Location = New System.Drawing.Point(134, 125)
        Me.PreviewPicture.Size = New System.Drawing.Size(128, 32)
        Me.PreviewPicture.BackColor = System.Drawing.Color.Black
        Me.PreviewPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Location = New System.Drawing.Point(8, 290)
        Me.SearchTextBox.Size = New System.Drawing.Size(260, 20)
        Me.SearchTextBox.Text = _displayText
        '
        'EnableCheckBox
        '
        Me.EnableCheckBox.Location = New System.Drawing.Point(276, 290)
        Me.EnableCheckBox.Size = New System.Drawing.Size(20, 20)
        Me.EnableCheckBox.Text = Localizer.GetString("")
        '
        'OptionCheckBox
        '
        Me.OptionCheckBox.Location = New System.Drawing.Point(300, 290)
        Me.OptionCheckBox.Size = New System.Drawing.Size(20, 20)
        Me.OptionCheckBox.Text = Localizer.GetString("")
        '
        'LanguageComboBox
        '
        Me.LanguageComboBox.Location = New System.Drawing.Point(328, 290)
        Me.LanguageComboBox.Size = New System.Drawing.Size(180, 21)
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.Location = New System.Drawing.Point(516, 289)
        Me.ZoomOutButton.Size = New System.Drawing.Size(26, 24)
        Me.ZoomOutButton.Text = Localizer.GetString("")
        '
        'ZoomInButton
        '
        Me.ZoomInButton.Location = New System.Drawing.Point(544, 289)
        Me.ZoomInButton.Size = New System.Drawing.Size(26, 24)
        Me.ZoomInButton.Text = Localizer.GetString("")
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(572, 289)
        Me.PrintButton.Size = New System.Drawing.Size(26, 24)
        Me.PrintButton.Text = Localizer.GetString("")
        '
        'PreviousButton
        '
        Me.PreviousButton.Location = New System.Drawing.Point(600, 289)
        Me.PreviousButton.Size = New System.Drawing.Size(26, 24)
        Me.PreviousButton.Text = Localizer.GetString("")
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Location = New System.Drawing.Point(636, 289)
        Me.PreviewPictureBox.Size = New System.Drawing.Size(192, 24)
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(836, 289)
        Me.ApplyButton.Size = New System.Drawing.Size(44, 24)
        Me.ApplyButton.Text = Localizer.GetString("")
        '
        'ActionButton38
        '
        Me.ActionButton38.Location = New System.Drawing.Point(884, 289)
        Me.ActionButton38.Size = New System.Drawing.Size(44, 24)
        Me.ActionButton38.Text = Localizer.GetString("")
        '
        'ActionButton39
        '
        Me.ActionButton39.Location = New System.Drawing.Point(932, 289)
        Me.ActionButton39.Size = New System.Drawing.Size(44, 24)
        Me.ActionButton39.Text = Localizer.GetString("")
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(980, 289)
        Me.CloseButton.Size = New System.Drawing.Size(44, 24)
        Me.CloseButton.Text = Localizer.GetString("")
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Location = New System.Drawing.Point(8, 320)
        Me.OptionsGroup.Size = New System.Drawing.Size(1016, 52)
        Me.OptionsGroup.Text = Localizer.GetString("")
        '
        'ValueSpinner02
        '
        Me.ValueSpinner02.Location = New System.Drawing.Point(8, 20)
        Me.ValueSpinner02.Size = New System.Drawing.Size(60, 20)
        Me.ValueSpinner02.Minimum = New Decimal(-500)
        Me.ValueSpinner02.Maximum = New Decimal(500)
        Me.ValueSpinner02.Value = New Decimal(10)
        '
        'ValueSpinner01
        '
        Me.ValueSpinner01.Location = New System.Drawing.Point(74, 20)
        Me.ValueSpinner01.Size = New System.Drawing.Size(60, 20)
        Me.ValueSpinner01.Minimum = New Decimal(-500)
        Me.ValueSpinner01.Maximum = New Decimal(500)
        Me.ValueSpinner01.Value = New Decimal(10)
        '
        'ThresholdInput
        '
        Me.ThresholdInput.Location = New System.Drawing.Point(140, 20)
        Me.ThresholdInput.Size = New System.Drawing.Size(60, 20)
        Me.ThresholdInput.Maximum = New Decimal(100)
        Me.ThresholdInput.Value = New Decimal(1)
        '
        'WidthInput
        '
        Me.WidthInput.Location = New System.Drawing.Point(206, 20)
        Me.WidthInput.Size = New System.Drawing.Size(60, 20)
        Me.WidthInput.Minimum = New Decimal(-500)
        Me.WidthInput.Maximum = New Decimal(500)
        '
        'OffsetInput
        '
        Me.OffsetInput.Location = New System.Drawing.Point(272, 20)
        Me.OffsetInput.Size = New System.Drawing.Size(60, 20)
        Me.OffsetInput.Minimum = New Decimal(-500)
        Me.OffsetInput.Maximum = New Decimal(500)
        '
        'LimitInput
        '
        Me.LimitInput.Location = New System.Drawing.Point(338, 20)
        Me.LimitInput.Size = New System.Drawing.Size(60, 20)
        Me.LimitInput.DecimalPlaces = 2
        Me.LimitInput.Increment = New Decimal(0.1)
        Me.LimitInput.Maximum = New Decimal(100)
        Me.LimitInput.Value = New Decimal(1)
        '
        'HeightInput
        '
        Me.HeightInput.Location = New System.Drawing.Point(404, 20)
        Me.HeightInput.Size = New System.Drawing.Size(60, 20)
        Me.HeightInput.Minimum = New Decimal(-500)
        Me.HeightInput.Maximum = New Decimal(500)
        '
        'SelectionComboBox
        '
        Me.SelectionComboBox.Location = New System.Drawing.Point(470, 20)
        Me.SelectionComboBox.Size = New System.Drawing.Size(50, 21)
        Me.SelectionComboBox.Items.AddRange(New Object() {"1", "2", "3", "4"})
        '
        'SortComboBox
        '
        Me.SortComboBox.Location = New System.Drawing.Point(528, 20)
        Me.SortComboBox.Size = New System.Drawing.Size(80, 21)
        '
        'CategoryComboBox
        '
        Me.CategoryComboBox.Location = New System.Drawing.Point(614, 20)
        Me.CategoryComboBox.Size = New System.Drawing.Size(80, 21)
        '
        'ThemeComboBox
        '
        Me.ThemeComboBox.Location = New System.Drawing.Point(700, 20)
        Me.ThemeComboBox.Size = New System.Drawing.Size(60, 21)
        '
        'FilterComboBox
        '
        Me.FilterComboBox.Location = New System.Drawing.Point(766, 20)
        Me.FilterComboBox.Size = New System.Drawing.Size(80, 21)
        '
        'SectionGroup01
        '
        Me.SectionGroup01.Location = New System.Drawing.Point(8, 378)
        Me.SectionGroup01.Size = New System.Drawing.Size(1016, 108)
        Me.SectionGroup01.Text = Localizer.GetString("")
        Dim effectButtons() As System.Windows.Forms.Button = {Me.ActionButton01, Me.ActionButton02, Me.ActionButton03, Me.ActionButton04, Me.ActionButton05, Me.ActionButton06, Me.ActionButton07, Me.ActionButton08, Me.ActionButton09, Me.ActionButton10, Me.ActionButton11, Me.ActionButton12, Me.ActionButton13, Me.ActionButton14, Me.ActionButton15, Me.ActionButton16, Me.ActionButton17, Me.ActionButton18, Me.ActionButton19, Me.ActionButton20, Me.ActionButton21, Me.ActionButton22, Me.ActionButton23, Me.ActionButton24, Me.ActionButton25, Me.ActionButton26, Me.ActionButton27, Me.ActionButton28, Me.ActionButton29, Me.ActionButton30, Me.ActionButton31, Me.ActionButton32, Me.ActionButton33, Me.ActionButton34, Me.ActionButton35, Me.ActionButton36, Me.ActionButton37, Me.ActionButton40, Me.ActionButton41, Me.ActionButton42, Me.ActionButton43, Me.ActionButton44, Me.NextButton, Me.FirstButton, Me.LastButton, Me.SelectAllButton, Me.DeselectButton, Me.StartButton2, Me.StopButton2, Me.PauseButton, Me.LeftButton, Me.RightButton, Me.StartButton}
        Dim effectTexts() As String = {"8", "9", "10", "11", "14", "21", "22", "23", "24", "25", "26", "28", "29", "30", "31", "32", "33", "34", "35", "36", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51", "65", "66", "67", "68", "69", "100", "103", "200", "201", "205", "206", "220", "221", "222", "300", Localizer.GetString(""), Localizer.GetString(""), Localizer.GetString(""), Localizer.GetString(""), Localizer.GetString(""), "101"}
        For index As Integer = 0 To effectButtons.Length - 1
            effectButtons(index).Location = New System.Drawing.Point(6 + (index Mod 18) * 56, 18 + (index \ 18) * 28)
            effectButtons(index).Size = New System.Drawing.Size(54, 26)
            effectButtons(index).Text = effectTexts(index)
            Me.SectionGroup01.Controls.Add(effectButtons(index))
        Next
        '
        'StopButton
        '
        Me.StopButton.Location = New System.Drawing.Point(8, 494)
        Me.StopButton.Size = New System.Drawing.Size(75, 26)
        Me.StopButton.Text = Localizer.GetString("")
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(90, 494)
        Me.BrowseButton.Size = New System.Drawing.Size(75, 26)
        Me.BrowseButton.Text = Localizer.GetString("")
        '
        'StatusLabel02
        '
        Me.StatusLabel02.Location = New System.Drawing.Point(176, 500)
        Me.StatusLabel02.Size = New System.Drawing.Size(200, 20)
        Me.StatusLabel02.Text = Localizer.GetString("")
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(868, 494)
        Me.SaveButton.Size = New System.Drawing.Size(75, 26)
        Me.SaveButton.Text = Localizer.GetString("")
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(949, 494)
        Me.CancelButton.Size = New System.Drawing.Size(75, 26)
        Me.CancelButton.Text = Localizer.GetString("")
        '
        'RefreshTimer, RefreshTimer3, AutoSaveTimer
        '
        Me.RefreshTimer.Interval = 100
        Me.RefreshTimer3.Interval = 100
        Me.AutoSaveTimer.Interval = 30
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.ValueSpinner02)
        Me.OptionsGroup.Controls.Add(Me.ValueSpinner01)
        Me.OptionsGroup.Controls.Add(Me.ThresholdInput)
        Me.OptionsGroup.Controls.Add(Me.WidthInput)
        Me.OptionsGroup.Controls.Add(Me.OffsetInput)
        Me.OptionsGroup.Controls.Add(Me.LimitInput)
        Me.OptionsGroup.Controls.Add(Me.HeightInput)
        Me.OptionsGroup.Controls.Add(Me.SelectionComboBox)
        Me.OptionsGroup.Controls.Add(Me.SortComboBox)
        Me.OptionsGroup.Controls.Add(Me.CategoryComboBox)
        Me.OptionsGroup.Controls.Add(Me.ThemeComboBox)
        Me.OptionsGroup.Controls.Add(Me.FilterComboBox)
        '
        'AnimationForm
        '
        Me.ClientSize = New System.Drawing.Size(1032, 528)
        Me.Controls.Add(Me.PreviewPicture)
        Me.Controls.Add(Me.PreviewPictureBox)
        Me.Controls.Add(Me.SearchTextBox)
        Me.Controls.Add(Me.EnableCheckBox)
        Me.Controls.Add(Me.OptionCheckBox)
        Me.Controls.Add(Me.LanguageComboBox)
        Me.Controls.Add(Me.ZoomOutButton)
        Me.Controls.Add(Me.ZoomInButton)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.PreviousButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ActionButton38)
        Me.Controls.Add(Me.ActionButton39)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.SectionGroup01)
        Me.Controls.Add(Me.StopButton)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.StatusLabel02)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Text = Localizer.GetString("")
        Me.OptionsGroup.ResumeLayout(False)
        Me.SectionGroup01.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
