Partial Class SettingsDialog
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents WidthLabel As System.Windows.Forms.Label
    Friend WithEvents WidthNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents HeightLabel As System.Windows.Forms.Label
    Friend WithEvents HeightNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents ColortLabel As System.Windows.Forms.Label
    Friend WithEvents ColortNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents MajoxLabel As System.Windows.Forms.Label
    Friend WithEvents MajoxNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents MajoyLabel As System.Windows.Forms.Label
    Friend WithEvents MajoyNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents CardLabel As System.Windows.Forms.Label
    Friend WithEvents CardComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MajazCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CodeCountLabel As System.Windows.Forms.Label
    Friend WithEvents CodeCountNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents SpeedLabel As System.Windows.Forms.Label
    Friend WithEvents SpeedNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents ShowHintsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents InfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BorderXLabel As System.Windows.Forms.Label
    Friend WithEvents BorderXNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents BorderYLabel As System.Windows.Forms.Label
    Friend WithEvents BorderYNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents BackxLabel As System.Windows.Forms.Label
    Friend WithEvents BackxNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents BackyLabel As System.Windows.Forms.Label
    Friend WithEvents BackyNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents HubLabel As System.Windows.Forms.Label
    Friend WithEvents HubComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CheedLabel As System.Windows.Forms.Label
    Friend WithEvents CheedNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents UseSrgbCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToleranceLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents OpenEndedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DatapCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WidthLabel = New System.Windows.Forms.Label
        Me.WidthNumeric = New System.Windows.Forms.NumericUpDown
        Me.HeightLabel = New System.Windows.Forms.Label
        Me.HeightNumeric = New System.Windows.Forms.NumericUpDown
        Me.ColortLabel = New System.Windows.Forms.Label
        Me.ColortNumeric = New System.Windows.Forms.NumericUpDown
        Me.MajoxLabel = New System.Windows.Forms.Label
        Me.MajoxNumeric = New System.Windows.Forms.NumericUpDown
        Me.MajoyLabel = New System.Windows.Forms.Label
        Me.MajoyNumeric = New System.Windows.Forms.NumericUpDown
        Me.CardLabel = New System.Windows.Forms.Label
        Me.CardComboBox = New System.Windows.Forms.ComboBox
        Me.MajazCheckBox = New System.Windows.Forms.CheckBox
        Me.CodeCountLabel = New System.Windows.Forms.Label
        Me.CodeCountNumeric = New System.Windows.Forms.NumericUpDown
        Me.SpeedLabel = New System.Windows.Forms.Label
        Me.SpeedNumeric = New System.Windows.Forms.NumericUpDown
        Me.ShowHintsCheckBox = New System.Windows.Forms.CheckBox
        Me.InfoLabel = New System.Windows.Forms.Label
        Me.InfoTextBox = New System.Windows.Forms.TextBox
        Me.BorderXLabel = New System.Windows.Forms.Label
        Me.BorderXNumeric = New System.Windows.Forms.NumericUpDown
        Me.BorderYLabel = New System.Windows.Forms.Label
        Me.BorderYNumeric = New System.Windows.Forms.NumericUpDown
        Me.BackxLabel = New System.Windows.Forms.Label
        Me.BackxNumeric = New System.Windows.Forms.NumericUpDown
        Me.BackyLabel = New System.Windows.Forms.Label
        Me.BackyNumeric = New System.Windows.Forms.NumericUpDown
        Me.HubLabel = New System.Windows.Forms.Label
        Me.HubComboBox = New System.Windows.Forms.ComboBox
        Me.CheedLabel = New System.Windows.Forms.Label
        Me.CheedNumeric = New System.Windows.Forms.NumericUpDown
        Me.UseSrgbCheckBox = New System.Windows.Forms.CheckBox
        Me.ToleranceLabel = New System.Windows.Forms.Label
        Me.ToleranceNumeric = New System.Windows.Forms.NumericUpDown
        Me.OpenEndedCheckBox = New System.Windows.Forms.CheckBox
        Me.DatapCheckBox = New System.Windows.Forms.CheckBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        CType(Me.WidthNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeightNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColortNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MajoxNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MajoyNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CodeCountNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpeedNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BorderXNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BorderYNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackxNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackyNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheedNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToleranceNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WidthLabel
        '
        Me.WidthLabel.AutoSize = True
        Me.WidthLabel.Location = New System.Drawing.Point(12, 15)
        Me.WidthLabel.Name = "WidthLabel"
        Me.WidthLabel.Text = "Width"
        '
        'WidthNumeric
        '
        Me.WidthNumeric.Location = New System.Drawing.Point(112, 12)
        Me.WidthNumeric.Name = "WidthNumeric"
        Me.WidthNumeric.Size = New System.Drawing.Size(120, 20)
        Me.WidthNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WidthNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.Location = New System.Drawing.Point(12, 42)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Text = "Height"
        '
        'HeightNumeric
        '
        Me.HeightNumeric.Location = New System.Drawing.Point(112, 39)
        Me.HeightNumeric.Name = "HeightNumeric"
        Me.HeightNumeric.Size = New System.Drawing.Size(120, 20)
        Me.HeightNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HeightNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'ColortLabel
        '
        Me.ColortLabel.AutoSize = True
        Me.ColortLabel.Location = New System.Drawing.Point(12, 69)
        Me.ColortLabel.Name = "ColortLabel"
        Me.ColortLabel.Text = "colort"
        '
        'ColortNumeric
        '
        Me.ColortNumeric.Location = New System.Drawing.Point(112, 66)
        Me.ColortNumeric.Name = "ColortNumeric"
        Me.ColortNumeric.Size = New System.Drawing.Size(120, 20)
        Me.ColortNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ColortNumeric.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'MajoxLabel
        '
        Me.MajoxLabel.AutoSize = True
        Me.MajoxLabel.Location = New System.Drawing.Point(12, 96)
        Me.MajoxLabel.Name = "MajoxLabel"
        Me.MajoxLabel.Text = "majox"
        '
        'MajoxNumeric
        '
        Me.MajoxNumeric.Location = New System.Drawing.Point(112, 93)
        Me.MajoxNumeric.Name = "MajoxNumeric"
        Me.MajoxNumeric.Size = New System.Drawing.Size(120, 20)
        Me.MajoxNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MajoxNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'MajoyLabel
        '
        Me.MajoyLabel.AutoSize = True
        Me.MajoyLabel.Location = New System.Drawing.Point(12, 123)
        Me.MajoyLabel.Name = "MajoyLabel"
        Me.MajoyLabel.Text = "majoy"
        '
        'MajoyNumeric
        '
        Me.MajoyNumeric.Location = New System.Drawing.Point(112, 120)
        Me.MajoyNumeric.Name = "MajoyNumeric"
        Me.MajoyNumeric.Size = New System.Drawing.Size(120, 20)
        Me.MajoyNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MajoyNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'CardLabel
        '
        Me.CardLabel.AutoSize = True
        Me.CardLabel.Location = New System.Drawing.Point(12, 150)
        Me.CardLabel.Name = "CardLabel"
        Me.CardLabel.Text = "CARD"
        '
        'CardComboBox
        '
        Me.CardComboBox.Location = New System.Drawing.Point(112, 147)
        Me.CardComboBox.Name = "CardComboBox"
        Me.CardComboBox.Size = New System.Drawing.Size(120, 20)
        Me.CardComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CardComboBox.Items.AddRange(New Object() {SettingKeys.Decode(""), SettingKeys.Decode("l" & ChrW(12)), SettingKeys.Decode("lk"), SettingKeys.Decode("|l" & ChrW(11)), SettingKeys.Decode("sl" & ChrW(11)), SettingKeys.Decode("sl" & ChrW(7))})
        '
        'MajazCheckBox
        '
        Me.MajazCheckBox.AutoSize = True
        Me.MajazCheckBox.Location = New System.Drawing.Point(112, 176)
        Me.MajazCheckBox.Name = "MajazCheckBox"
        Me.MajazCheckBox.Text = "majaz"
        '
        'CodeCountLabel
        '
        Me.CodeCountLabel.AutoSize = True
        Me.CodeCountLabel.Location = New System.Drawing.Point(12, 204)
        Me.CodeCountLabel.Name = "CodeCountLabel"
        Me.CodeCountLabel.Text = "CodeCount"
        '
        'CodeCountNumeric
        '
        Me.CodeCountNumeric.Location = New System.Drawing.Point(112, 201)
        Me.CodeCountNumeric.Name = "CodeCountNumeric"
        Me.CodeCountNumeric.Size = New System.Drawing.Size(120, 20)
        Me.CodeCountNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.CodeCountNumeric.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        '
        'SpeedLabel
        '
        Me.SpeedLabel.AutoSize = True
        Me.SpeedLabel.Location = New System.Drawing.Point(12, 231)
        Me.SpeedLabel.Name = "SpeedLabel"
        Me.SpeedLabel.Text = "speed"
        '
        'SpeedNumeric
        '
        Me.SpeedNumeric.Location = New System.Drawing.Point(112, 228)
        Me.SpeedNumeric.Name = "SpeedNumeric"
        Me.SpeedNumeric.Size = New System.Drawing.Size(120, 20)
        Me.SpeedNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpeedNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'ShowHintsCheckBox
        '
        Me.ShowHintsCheckBox.AutoSize = True
        Me.ShowHintsCheckBox.Location = New System.Drawing.Point(112, 257)
        Me.ShowHintsCheckBox.Name = "ShowHintsCheckBox"
        Me.ShowHintsCheckBox.Text = "ShowHints"
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.Location = New System.Drawing.Point(12, 285)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Text = "InfoText"
        '
        'InfoTextBox
        '
        Me.InfoTextBox.Location = New System.Drawing.Point(112, 282)
        Me.InfoTextBox.Name = "InfoTextBox"
        Me.InfoTextBox.Size = New System.Drawing.Size(120, 20)
        '
        'BorderXLabel
        '
        Me.BorderXLabel.AutoSize = True
        Me.BorderXLabel.Location = New System.Drawing.Point(262, 15)
        Me.BorderXLabel.Name = "BorderXLabel"
        Me.BorderXLabel.Text = "BorderX"
        '
        'BorderXNumeric
        '
        Me.BorderXNumeric.Location = New System.Drawing.Point(362, 12)
        Me.BorderXNumeric.Name = "BorderXNumeric"
        Me.BorderXNumeric.Size = New System.Drawing.Size(120, 20)
        Me.BorderXNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.BorderXNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'BorderYLabel
        '
        Me.BorderYLabel.AutoSize = True
        Me.BorderYLabel.Location = New System.Drawing.Point(262, 42)
        Me.BorderYLabel.Name = "BorderYLabel"
        Me.BorderYLabel.Text = "BorderY"
        '
        'BorderYNumeric
        '
        Me.BorderYNumeric.Location = New System.Drawing.Point(362, 39)
        Me.BorderYNumeric.Name = "BorderYNumeric"
        Me.BorderYNumeric.Size = New System.Drawing.Size(120, 20)
        Me.BorderYNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.BorderYNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'BackxLabel
        '
        Me.BackxLabel.AutoSize = True
        Me.BackxLabel.Location = New System.Drawing.Point(262, 69)
        Me.BackxLabel.Name = "BackxLabel"
        Me.BackxLabel.Text = "backx"
        '
        'BackxNumeric
        '
        Me.BackxNumeric.Location = New System.Drawing.Point(362, 66)
        Me.BackxNumeric.Name = "BackxNumeric"
        Me.BackxNumeric.Size = New System.Drawing.Size(120, 20)
        Me.BackxNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.BackxNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'BackyLabel
        '
        Me.BackyLabel.AutoSize = True
        Me.BackyLabel.Location = New System.Drawing.Point(262, 96)
        Me.BackyLabel.Name = "BackyLabel"
        Me.BackyLabel.Text = "backy"
        '
        'BackyNumeric
        '
        Me.BackyNumeric.Location = New System.Drawing.Point(362, 93)
        Me.BackyNumeric.Name = "BackyNumeric"
        Me.BackyNumeric.Size = New System.Drawing.Size(120, 20)
        Me.BackyNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.BackyNumeric.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'HubLabel
        '
        Me.HubLabel.AutoSize = True
        Me.HubLabel.Location = New System.Drawing.Point(262, 123)
        Me.HubLabel.Name = "HubLabel"
        Me.HubLabel.Text = "HubModel"
        '
        'HubComboBox
        '
        Me.HubComboBox.Location = New System.Drawing.Point(362, 120)
        Me.HubComboBox.Name = "HubComboBox"
        Me.HubComboBox.Size = New System.Drawing.Size(120, 20)
        Me.HubComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HubComboBox.Items.AddRange(New Object() {SettingKeys.Decode("wj}" & ChrW(14) & ChrW(13)), SettingKeys.Decode(""), SettingKeys.Decode("wj}" & ChrW(8) & ChrW(10))})
        '
        'CheedLabel
        '
        Me.CheedLabel.AutoSize = True
        Me.CheedLabel.Location = New System.Drawing.Point(262, 150)
        Me.CheedLabel.Name = "CheedLabel"
        Me.CheedLabel.Text = "cheed"
        '
        'CheedNumeric
        '
        Me.CheedNumeric.Location = New System.Drawing.Point(362, 147)
        Me.CheedNumeric.Name = "CheedNumeric"
        Me.CheedNumeric.Size = New System.Drawing.Size(120, 20)
        Me.CheedNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.CheedNumeric.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'UseSrgbCheckBox
        '
        Me.UseSrgbCheckBox.AutoSize = True
        Me.UseSrgbCheckBox.Location = New System.Drawing.Point(362, 176)
        Me.UseSrgbCheckBox.Name = "UseSrgbCheckBox"
        Me.UseSrgbCheckBox.Text = "UseSrgb"
        '
        'ToleranceLabel
        '
        Me.ToleranceLabel.AutoSize = True
        Me.ToleranceLabel.Location = New System.Drawing.Point(262, 204)
        Me.ToleranceLabel.Name = "ToleranceLabel"
        Me.ToleranceLabel.Text = "Tolerance"
        '
        'ToleranceNumeric
        '
        Me.ToleranceNumeric.Location = New System.Drawing.Point(362, 201)
        Me.ToleranceNumeric.Name = "ToleranceNumeric"
        Me.ToleranceNumeric.Size = New System.Drawing.Size(120, 20)
        Me.ToleranceNumeric.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ToleranceNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'OpenEndedCheckBox
        '
        Me.OpenEndedCheckBox.AutoSize = True
        Me.OpenEndedCheckBox.Location = New System.Drawing.Point(362, 230)
        Me.OpenEndedCheckBox.Name = "OpenEndedCheckBox"
        Me.OpenEndedCheckBox.Text = "OpenEnded"
        '
        'DatapCheckBox
        '
        Me.DatapCheckBox.AutoSize = True
        Me.DatapCheckBox.Location = New System.Drawing.Point(362, 257)
        Me.DatapCheckBox.Name = "DatapCheckBox"
        Me.DatapCheckBox.Text = "datap"
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(292, 317)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(90, 23)
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(392, 317)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(90, 23)
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'SettingsDialog
        '
        Me.AcceptButton = Me.OkButton
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(494, 352)
        Me.Controls.Add(Me.WidthLabel)
        Me.Controls.Add(Me.WidthNumeric)
        Me.Controls.Add(Me.HeightLabel)
        Me.Controls.Add(Me.HeightNumeric)
        Me.Controls.Add(Me.ColortLabel)
        Me.Controls.Add(Me.ColortNumeric)
        Me.Controls.Add(Me.MajoxLabel)
        Me.Controls.Add(Me.MajoxNumeric)
        Me.Controls.Add(Me.MajoyLabel)
        Me.Controls.Add(Me.MajoyNumeric)
        Me.Controls.Add(Me.CardLabel)
        Me.Controls.Add(Me.CardComboBox)
        Me.Controls.Add(Me.MajazCheckBox)
        Me.Controls.Add(Me.CodeCountLabel)
        Me.Controls.Add(Me.CodeCountNumeric)
        Me.Controls.Add(Me.SpeedLabel)
        Me.Controls.Add(Me.SpeedNumeric)
        Me.Controls.Add(Me.ShowHintsCheckBox)
        Me.Controls.Add(Me.InfoLabel)
        Me.Controls.Add(Me.InfoTextBox)
        Me.Controls.Add(Me.BorderXLabel)
        Me.Controls.Add(Me.BorderXNumeric)
        Me.Controls.Add(Me.BorderYLabel)
        Me.Controls.Add(Me.BorderYNumeric)
        Me.Controls.Add(Me.BackxLabel)
        Me.Controls.Add(Me.BackxNumeric)
        Me.Controls.Add(Me.BackyLabel)
        Me.Controls.Add(Me.BackyNumeric)
        Me.Controls.Add(Me.HubLabel)
        Me.Controls.Add(Me.HubComboBox)
        Me.Controls.Add(Me.CheedLabel)
        Me.Controls.Add(Me.CheedNumeric)
        Me.Controls.Add(Me.UseSrgbCheckBox)
        Me.Controls.Add(Me.ToleranceLabel)
        Me.Controls.Add(Me.ToleranceNumeric)
        Me.Controls.Add(Me.OpenEndedCheckBox)
        Me.Controls.Add(Me.DatapCheckBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CloseButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SettingsDialog"
        CType(Me.WidthNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeightNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColortNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MajoxNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MajoyNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CodeCountNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpeedNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BorderXNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BorderYNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackxNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackyNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheedNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToleranceNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
